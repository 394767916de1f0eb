Imports System.Reflection
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives a game's real form shown under Xvfb: pumps its messages, closes the message boxes it opens
''' (keeping their texts) and reaches private members where no control leads to them.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Messages As New List(Of String)
    Private ReadOnly closer As New Windows.Forms.Timer With {.Interval = 20}
    Private ReadOnly forms As New List(Of Form)

    Protected Sub New()
        AddHandler closer.Tick, AddressOf CloseMessageBoxes
        closer.Start()
    End Sub

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Messages.Add(CStr(GetField(box, "msgbox_text")))
            box.Close()
        Next
    End Sub

    Protected Function Show(Of T As Form)(form As T) As T
        forms.Add(form)
        form.Show()
        Pump(50)
        Return form
    End Function

    ''' <summary>Runs the form's messages and timers for the given time.</summary>
    Protected Shared Sub Pump(milliseconds As Integer)
        Dim until = DateTime.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>Runs the form's messages and timers until the condition holds, ten seconds at most.</summary>
    Protected Shared Sub PumpUntil(condition As Func(Of Boolean))
        Dim until = DateTime.Now.AddSeconds(10)
        While Not condition() AndAlso DateTime.Now < until
            Pump(10)
        End While
    End Sub

    Protected Shared Function GetField(target As Object, name As String) As Object
        Return FindField(target.GetType(), name).GetValue(target)
    End Function

    Protected Shared Sub SetField(target As Object, name As String, value As Object)
        FindField(target.GetType(), name).SetValue(target, value)
    End Sub

    Private Shared Function FindField(type As Type, name As String) As FieldInfo
        Dim field As FieldInfo = Nothing
        While field Is Nothing
            field = type.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            type = type.BaseType
        End While
        Return field
    End Function

    Protected Shared Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim method = target.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).
            First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Return method.Invoke(target, args)
    End Function

    ''' <summary>All controls below the given one, depth first.</summary>
    Protected Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Protected Shared Function FindButton(parent As Control, text As String) As Button
        Return AllControls(parent).OfType(Of Button)().First(Function(b) b.Text = text)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        ' Timers that are fields of a form, not components, outlive it unless they are stopped.
        For Each form In forms
            For Each field In form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(Windows.Forms.Timer))
                CType(field.GetValue(form), Windows.Forms.Timer)?.Dispose()
            Next
            form.Dispose()
        Next
    End Sub
End Class
