''' <summary>
''' Runs a one-minute click game on a form: clicking a chicken lays an egg and moves the chicken,
''' clicking an egg collects it, and clicking the drawn sleeping figure or letting the countdown
''' reach zero ends the round. All state lives in fields shared by the handlers. Score and time
''' changes go through UpdateDisplay, which refreshes the labels, may move the figure, and
''' invalidates the panel so that GamePanel_Paint redraws it. The constructor's order matters
''' because each step reads what the one before it created, and the restart button tears down the
''' chickens and eggs before building a new round.
''' </summary>
Public Class Form1
    ' Game variables
    Private WithEvents timer As Timer
    Private score As Integer = 0
    Private timeLeft As Integer = 60
    Private chickenCount As Integer = 5
    Private mrsJansenX As Integer = 0
    Private mrsJansenY As Integer = 0

    ' Controls
    Private scoreLabel As Label
    Private timeLabel As Label
    Private gamePanel As Panel
    Private restartButton As Button
    Private instructionLabel As Label

    ' Game objects
    Private chickens As New List(Of PictureBox)
    Private eggs As New List(Of PictureBox)
    Private chickenImage As Bitmap
    Private mrsJansenImage As Bitmap
    Private eggImage As Bitmap
    Private coopImage As Bitmap

    ''' <summary>
    ''' The order is required: the bitmaps must exist before SetupForm assigns the coop background,
    ''' the panel must exist before CreateControls sizes positions from it, and the labels must
    ''' exist before StartGame calls UpdateDisplay.
    ''' </summary>
    Public Sub New()
        InitializeGame()
        SetupForm()
        CreateControls()
        StartGame()
    End Sub

    Private Sub InitializeGame()
        Me.Text = "Mrs. Jansen Sleeps in the Chicken Coop"
        Me.Size = New Size(800, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = System.Drawing.Color.LightBlue

        ' Initialize timer
        timer = New Timer()
        ' A one-second interval makes each tick one unit of timeLeft, so a round of 60 lasts about
        ' a minute.
        timer.Interval = 1000
        timer.Enabled = False

        ' Create images
        chickenImage = CreateChickenImage()
        mrsJansenImage = CreateMrsJansenImage()
        eggImage = CreateEggImage()
        coopImage = CreateCoopImage()
    End Sub

    Private Sub SetupForm()
        ' Create game panel
        gamePanel = New Panel()
        gamePanel.Size = New Size(600, 400)
        gamePanel.Location = New Point(100, 100)
        gamePanel.BackColor = System.Drawing.Color.LightGreen
        gamePanel.BorderStyle = BorderStyle.FixedSingle
        ' The coop bitmap is 600x400, the same size as the panel, so the stretch layout draws it
        ' without scaling.
        gamePanel.BackgroundImage = coopImage
        gamePanel.BackgroundImageLayout = ImageLayout.Stretch
        AddHandler gamePanel.Paint, AddressOf GamePanel_Paint
        AddHandler gamePanel.MouseClick, AddressOf GamePanel_MouseClick
        Me.Controls.Add(gamePanel)
    End Sub

    Private Sub CreateControls()
        ' Score label
        scoreLabel = New Label()
        scoreLabel.Text = "Score: 0"
        scoreLabel.Font = New System.Drawing.Font("Arial", 14, FontStyle.Bold)
        scoreLabel.ForeColor = System.Drawing.Color.DarkBlue
        scoreLabel.AutoSize = True
        scoreLabel.Location = New Point(20, 20)
        Me.Controls.Add(scoreLabel)

        ' Time label
        timeLabel = New Label()
        timeLabel.Text = "Time: 60"
        timeLabel.Font = New System.Drawing.Font("Arial", 14, FontStyle.Bold)
        timeLabel.ForeColor = System.Drawing.Color.DarkRed
        timeLabel.AutoSize = True
        timeLabel.Location = New Point(20, 50)
        Me.Controls.Add(timeLabel)

        ' Instruction label
        instructionLabel = New Label()
        instructionLabel.Text = "Click on chickens to collect eggs! Keep Mrs. Jansen asleep!"
        instructionLabel.Font = New System.Drawing.Font("Arial", 10, FontStyle.Italic)
        instructionLabel.ForeColor = System.Drawing.Color.DarkGreen
        instructionLabel.AutoSize = True
        instructionLabel.Location = New Point(100, 70)
        Me.Controls.Add(instructionLabel)

        ' Restart button
        restartButton = New Button()
        restartButton.Text = "Restart Game"
        restartButton.Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
        restartButton.Size = New Size(120, 40)
        restartButton.Location = New Point(650, 20)
        restartButton.BackColor = System.Drawing.Color.LightYellow
        AddHandler restartButton.Click, AddressOf RestartButton_Click
        Me.Controls.Add(restartButton)

        ' Create chickens
        CreateChickens()

        ' Place Mrs. Jansen sleeping
        Randomize()
        ' Subtracting the figure's 50-pixel size keeps it inside the panel; on the 600x400 panel X
        ' falls in 0 to 549 and Y in 0 to 349. Math.Floor returns a Double, which is then
        ' converted to the Integer field.
        mrsJansenX = Math.Floor(Rnd() * (gamePanel.Width - 50))
        mrsJansenY = Math.Floor(Rnd() * (gamePanel.Height - 50))

    End Sub

    ''' <summary>
    ''' Clearing first lets a restart call this again without keeping references to the chickens it
    ''' has already disposed.
    ''' </summary>
    Private Sub CreateChickens()
        chickens.Clear()
        Randomize()

        For i As Integer = 0 To chickenCount - 1
            Dim chicken As New PictureBox()
            chicken.Size = New Size(40, 40)
            chicken.Image = chickenImage
            chicken.SizeMode = PictureBoxSizeMode.StretchImage
            chicken.Tag = "chicken"
            chicken.BackColor = System.Drawing.Color.Transparent

            ' Random position in the game panel
            Dim x As Integer = Math.Floor(Rnd() * (gamePanel.Width - chicken.Width))
            Dim y As Integer = Math.Floor(Rnd() * (gamePanel.Height - chicken.Height))
            ' Each 40x40 chicken gets a corner from 0 to 559 across and 0 to 359 down, so it stays
            ' fully inside the panel. Chickens may overlap one another or the sleeping figure.
            chicken.Location = New Point(x, y)

            AddHandler chicken.Click, AddressOf Chicken_Click
            chickens.Add(chicken)
            gamePanel.Controls.Add(chicken)
        Next
    End Sub

    Private Sub Chicken_Click(sender As Object, e As EventArgs)
        Dim clickedChicken As PictureBox = CType(sender, PictureBox)

        ' Create egg at chicken's position
        CreateEgg(clickedChicken.Left, clickedChicken.Top)

        ' Move chicken to new random position
        Dim rnd As System.Random = New System.Random()
        ' Random.Next(n) returns 0 through n-1. This puts the new corner between 0 and 559 and
        ' between 0 and 359, so the chicken stays fully inside the panel.
        clickedChicken.Left = rnd.Next(gamePanel.Width - clickedChicken.Width)
        clickedChicken.Top = rnd.Next(gamePanel.Height - clickedChicken.Height)

        ' Each chicken click is worth 10. Collecting the egg it laid adds 20 more in Egg_Click.
        score += 10
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The timer is started but not reset, so any tick already underway counts against the fresh
    ''' 60.
    ''' </summary>
    Private Sub StartGame()
        score = 0
        timeLeft = 60
        UpdateDisplay()
        timer.Enabled = True
        timer.Start()
    End Sub

    Private Sub UpdateDisplay()
        scoreLabel.Text = "Score: " & score.ToString()
        timeLabel.Text = "Time: " & timeLeft.ToString()

        ' Move Mrs. Jansen periodically
        If timeLeft Mod 7 = 0 Then
            ' This runs on every UpdateDisplay, including those from clicks, not just on ticks.
            ' While timeLeft is a multiple of 7 (56, 49, …, 7, 0), each click moves the figure
            ' again, using the same 0 to 549 and 0 to 349 ranges as at setup.
            Randomize()
            mrsJansenX = Math.Floor(Rnd() * (gamePanel.Width - 50))
            mrsJansenY = Math.Floor(Rnd() * (gamePanel.Height - 50))
        End If

        gamePanel.Invalidate()
    End Sub

    Private Sub GamePanel_Paint(sender As Object, e As PaintEventArgs)
        ' Draw Mrs. Jansen
        e.Graphics.DrawImage(mrsJansenImage, mrsJansenX, mrsJansenY, 50, 50)

        ' Draw eggs
        For Each egg As PictureBox In eggs
            ' The panel paints before its child controls, so these egg drawings sit underneath the
            ' egg PictureBoxes at the same spots.
            e.Graphics.DrawImage(eggImage, egg.Left, egg.Top, egg.Width, egg.Height)
        Next
    End Sub

    ''' <summary>
    ''' A click inside the 50x50 sleeping figure wakes Mrs. Jansen and ends the round as the
    ''' countdown does. Chickens and eggs are controls of their own, so their clicks never get here.
    ''' </summary>
    Private Sub GamePanel_MouseClick(sender As Object, e As MouseEventArgs)
        ' The hit box matches the 50x50 drawing at its current corner. It moves whenever
        ' UpdateDisplay repositions the figure.
        If New Rectangle(mrsJansenX, mrsJansenY, 50, 50).Contains(e.Location) Then
            timer.Stop()
            timer.Enabled = False
            MessageBox.Show("Game Over! Final Score: " & score.ToString(), "Mrs. Jansen Woke Up!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub CreateEgg(x As Integer, y As Integer)
        Dim egg As New PictureBox()
        egg.Size = New Size(20, 25)
        ' The 10-pixel offset places the 20x25 egg inside the clicked chicken's old 40x40 area,
        ' which the chicken has just left.
        egg.Location = New Point(x + 10, y + 10)
        egg.Image = eggImage
        egg.SizeMode = PictureBoxSizeMode.StretchImage
        egg.Tag = "egg"
        egg.BackColor = System.Drawing.Color.Transparent

        AddHandler egg.Click, AddressOf Egg_Click
        eggs.Add(egg)
        gamePanel.Controls.Add(egg)
    End Sub

    Private Sub Egg_Click(sender As Object, e As EventArgs)
        Dim collectedEgg As PictureBox = CType(sender, PictureBox)
        ' The egg is taken out of both the panel and the list before it is disposed, so neither
        ' Paint nor a restart touches a disposed control.
        gamePanel.Controls.Remove(collectedEgg)
        eggs.Remove(collectedEgg)
        score += 20
        UpdateDisplay()
        collectedEgg.Dispose()
    End Sub

    ''' <summary>
    ''' Handles works here because the timer field is declared WithEvents. Assigning it a new Timer
    ''' in InitializeGame hooks this handler up.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        timeLeft -= 1
        UpdateDisplay()

        ' From 60, this is reached after the sixtieth tick. Stopping the timer before the modal
        ' message box keeps further ticks from counting below zero while the box is open.
        If timeLeft <= 0 Then
            timer.Stop()
            timer.Enabled = False
            MessageBox.Show("Game Over! Final Score: " & score.ToString(), "Mrs. Jansen Woke Up!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The chicken list is not cleared here. CreateChickens clears it when it rebuilds the flock.
    ''' </summary>
    Private Sub RestartButton_Click(sender As Object, e As EventArgs)
        ' Remove all eggs
        For Each egg As PictureBox In eggs
            gamePanel.Controls.Remove(egg)
            egg.Dispose()
        Next
        eggs.Clear()

        ' Remove all chickens
        For Each chicken As PictureBox In chickens
            gamePanel.Controls.Remove(chicken)
            chicken.Dispose()
        Next

        ' StartGame runs before the new chickens exist. Its UpdateDisplay only touches the labels
        ' and the panel, so the order does not matter to it.
        StartGame()
        CreateChickens()
    End Sub

    ''' <summary>
    ''' The 40x40 canvas matches the chicken PictureBox size. Clearing to transparent lets the panel
    ''' show around the round body.
    ''' </summary>
    Private Function CreateChickenImage() As Bitmap
        Dim bmp As New Bitmap(40, 40)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.Transparent)

            ' Body
            g.FillEllipse(Brushes.Yellow, 5, 5, 30, 30)

            ' Beak
            g.FillPolygon(Brushes.Orange, New Point() {
                New Point(35, 20), New Point(40, 20), New Point(35, 15)
            })

            ' Eye
            g.FillEllipse(Brushes.Black, 25, 10, 5, 5)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Drawn at 50x50 to match the size used by the paint handler and the click hit box.
    ''' </summary>
    Private Function CreateMrsJansenImage() As Bitmap
        Dim bmp As New Bitmap(50, 50)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.Transparent)

            ' Body
            g.FillRectangle(Brushes.LightBlue, 0, 10, 50, 40)

            ' Head (sleeping)
            g.FillEllipse(Brushes.PeachPuff, 15, 0, 20, 20)

            ' Night cap
            g.FillEllipse(Brushes.LightGray, 30, 0, 20, 10)

            ' Z's indicating sleep
            g.DrawString("Z", New System.Drawing.Font("Arial", 8), Brushes.Black, 5, 25)
            g.DrawString("Z", New System.Drawing.Font("Arial", 8), Brushes.Black, 40, 30)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' The 20x25 canvas matches the egg PictureBox size. The grey outline keeps the white egg
    ''' visible on light ground.
    ''' </summary>
    Private Function CreateEggImage() As Bitmap
        Dim bmp As New Bitmap(20, 25)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.Transparent)
            g.FillEllipse(Brushes.White, 0, 0, 20, 25)
            g.DrawEllipse(Pens.LightGray, 0, 0, 20, 25)
        End Using
        Return bmp

    End Function

    Private Function CreateCoopImage() As Bitmap
        Dim bmp As New Bitmap(600, 400)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.SandyBrown)

            ' Ground pattern
            For i As Integer = 0 To 10
                ' Eleven lines from y = 0 to y = 400, 40 pixels apart, cover the full 400-pixel
                ' height.
                g.DrawLine(Pens.SaddleBrown, 0, i * 40, 600, i * 40)
            Next

            ' Nests
            g.FillRectangle(Brushes.Wheat, 100, 300, 400, 100)
            g.FillEllipse(Brushes.Tan, 200, 250, 200, 80)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' The four shared bitmaps are disposed before the base handler runs. Each one is checked for
    ''' Nothing first, so closing works even if one was never created.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Clean up resources
        If chickenImage IsNot Nothing Then chickenImage.Dispose()
        If mrsJansenImage IsNot Nothing Then mrsJansenImage.Dispose()
        If eggImage IsNot Nothing Then eggImage.Dispose()
        If coopImage IsNot Nothing Then coopImage.Dispose()
        MyBase.OnFormClosing(e)
    End Sub
    ''' <summary>
    ''' Entry point: sets up visual styles and GDI+ text rendering, then runs the message loop until
    ''' the form closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Class
