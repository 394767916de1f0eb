Module Program
    Sub Main()
        ' Initialize and run the Form1
        Application.EnableVisualStyles()
        ' Must be called before any window is created, or it throws.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Module
