''' <summary>
''' Game form whose controls are built in code; each round adds a fresh grid of tiles to
''' pnlGameArea.
''' </summary>
Public Class Form1
    ' Game constants
    Private Const BUTTON_HEIGHT As Integer = 40
    Private Const NUMBER_BUTTONS As Integer = 16
    Private buttons As New List(Of Button)
    Private currentNumber As Integer = 1
    Private score As Integer = 0
    Private gameStarted As Boolean = False
    Private startTime As DateTime
    Private gameTime As TimeSpan
    Private randomGenerator As New Random()

    ''' <summary>
    ''' CreateControls must run before SetupLayout, which positions the controls it creates.
    ''' </summary>
    Public Sub New()
        ' Set up the form properties
        Me.InitializeForm()

        ' Create and position controls
        Me.CreateControls()

        ' Set up the layout
        Me.SetupLayout()
    End Sub

    Private Sub InitializeForm()
        Me.Text = "One, Two, Hop Game"
        Me.Size = New Size(600, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.LightGray
    End Sub

    Private Sub CreateControls()
        ' Create game area panel
        pnlGameArea = New Panel()
        pnlGameArea.BackColor = Color.White
        pnlGameArea.BorderStyle = BorderStyle.Fixed3D
        Me.Controls.Add(pnlGameArea)

        ' Create start button
        btnStart = New Button()
        btnStart.Text = "Start Game"
        btnStart.BackColor = Color.LightGreen
        btnStart.Font = New Font("Arial", 12, FontStyle.Bold)
        btnStart.Size = New Size(120, BUTTON_HEIGHT)
        Me.Controls.Add(btnStart)

        ' Create reset button
        btnReset = New Button()
        btnReset.Text = "Reset"
        btnReset.BackColor = Color.LightCoral
        btnReset.Font = New Font("Arial", 12, FontStyle.Bold)
        btnReset.Size = New Size(120, BUTTON_HEIGHT)
        ' Stays off until a round exists to reset.
        btnReset.Enabled = False
        Me.Controls.Add(btnReset)

        ' Create score label
        lblScore = New Label()
        lblScore.Text = "Score: 0"
        lblScore.Font = New Font("Arial", 14, FontStyle.Bold)
        lblScore.ForeColor = Color.DarkBlue
        lblScore.AutoSize = True
        Me.Controls.Add(lblScore)

        ' Create time label
        lblTime = New Label()
        lblTime.Text = "Time: 00:00"
        lblTime.Font = New Font("Arial", 14, FontStyle.Bold)
        lblTime.ForeColor = Color.DarkGreen
        lblTime.AutoSize = True
        Me.Controls.Add(lblTime)

        ' Create status label
        lblStatus = New Label()
        lblStatus.Text = "Click Start to begin!"
        lblStatus.Font = New Font("Arial", 12, FontStyle.Regular)
        lblStatus.ForeColor = Color.DarkRed
        lblStatus.AutoSize = True
        Me.Controls.Add(lblStatus)
    End Sub

    Private Sub SetupLayout()
        ' Position controls
        pnlGameArea.Location = New Point(20, 80)
        ' The grid needs 5 * 100 + 10 = 510 pixels, so 540 leaves spare room.
        pnlGameArea.Size = New Size(540, 540) ' 4x5 grid with margins

        btnStart.Location = New Point(20, 20)
        btnReset.Location = New Point(150, 20)
        lblScore.Location = New Point(280, 20)
        lblTime.Location = New Point(280, 50)
        lblStatus.Location = New Point(20, 630)
    End Sub

    ' Event handler for Start button
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        StartGame()
    End Sub

    ' Event handler for Reset button
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ResetGame()
    End Sub

    ' Start the game
    Private Sub StartGame()
        ' Clear any existing buttons
        ClearGameButtons()

        ' Reset game state
        currentNumber = 1
        score = 0
        lblScore.Text = "Score: 0"
        gameStarted = True
        startTime = DateTime.Now

        ' Enable/disable buttons
        btnStart.Enabled = False
        btnReset.Enabled = True

        ' Update status
        lblStatus.Text = "Game Started! Click buttons 1 through 16 in order."
        lblStatus.ForeColor = Color.DarkGreen

        ' Create the game buttons
        CreateGameButtons()

        ' Start the timer
        Timer1.Enabled = True
    End Sub

    ' Clear all game buttons
    Private Sub ClearGameButtons()
        For Each btn As Button In buttons
            pnlGameArea.Controls.Remove(btn)
            ' Tiles are created per round and never reused, so each is disposed. The list is
            ' cleared after the loop because it can't change during For Each.
            btn.Dispose()
        Next
        buttons.Clear()
    End Sub

    ' Create buttons for the game
    Private Sub CreateGameButtons()
        ' Create a list of numbers 1-16 and 4 "hop" numbers
        Dim numbers As New List(Of Integer)

        ' Add numbers 1-16
        For i As Integer = 1 To NUMBER_BUTTONS
            numbers.Add(i)
        Next

        ' Add 4 "hop" numbers (represented as -1)
        Dim hopCount As Integer = 4
        For i As Integer = 1 To hopCount
            numbers.Add(-1)
        Next

        ' Shuffle the numbers
        numbers = numbers.OrderBy(Function(x) randomGenerator.Next()).ToList()

        ' Calculate button size and position
        Dim buttonSize As Integer = 90
        Dim buttonMargin As Integer = 10

        ' Create buttons
        Dim index As Integer = 0
        For row As Integer = 0 To 4
            For col As Integer = 0 To 3
                ' The list holds 20 entries and the grid has 20 slots, so every entry is placed.
                If index < numbers.Count Then
                    Dim btn As New Button()
                    btn.Size = New Size(buttonSize, buttonSize)
                    ' Each step is 100 pixels. For example, col 3 gives x = 3 * 100 + 10 = 310, so
                    ' the right edge is at 400.
                    btn.Location = New Point(col * (buttonSize + buttonMargin) + buttonMargin, row * (buttonSize + buttonMargin) + buttonMargin)
                    btn.Font = New Font("Arial", 16, FontStyle.Bold)
                    ' The Tag holds the tile's number, or -1 for a HOP tile. NumberButton_Click
                    ' reads it back with CInt.
                    btn.Tag = numbers(index)

                    ' Set button appearance based on number (including "HOP" buttons)
                    If numbers(index) = -1 Then
                        ' Special "hop" number
                        btn.Text = "HOP"
                        btn.BackColor = Color.Red
                        btn.ForeColor = Color.White
                        AddHandler btn.Click, AddressOf HopButton_Click
                    Else
                        ' Regular number
                        btn.Text = numbers(index).ToString()
                        btn.BackColor = Color.LightBlue
                        btn.ForeColor = Color.Black
                        AddHandler btn.Click, AddressOf NumberButton_Click
                    End If

                    buttons.Add(btn)
                    pnlGameArea.Controls.Add(btn)
                    index += 1
                End If
            Next
        Next
    End Sub

    ' Handle regular number button click
    Private Sub NumberButton_Click(sender As Object, e As EventArgs)
        ' Ignores clicks that arrive after EndGame.
        If Not gameStarted Then Return

        Dim btn As Button = DirectCast(sender, Button)
        Dim clickedNumber As Integer = CInt(btn.Tag)

        ' Check if the clicked number is the expected one
        If clickedNumber = currentNumber Then
            ' Correct number
            score += 10
            ' Advanced before the status text so the message names the next number. The 16th
            ' correct click makes it 17, which ends the round.
            currentNumber += 1

            ' Mark button as clicked
            btn.BackColor = Color.LightGreen
            btn.Enabled = False

            ' Update UI
            lblScore.Text = "Score: " & score.ToString()
            lblStatus.Text = "Good! Next number is " & currentNumber.ToString()
            lblStatus.ForeColor = Color.DarkGreen

            ' Check if game is over
            If currentNumber > NUMBER_BUTTONS Then
                EndGame(True)
            End If
        Else
            ' Wrong number - game over
            lblStatus.Text = "Wrong button! Game Over."
            lblStatus.ForeColor = Color.Red
            ' EndGame(False) leaves this status text as it is.
            EndGame(False)
        End If
    End Sub


    ' Handle "HOP" button click
    Private Sub HopButton_Click(sender As Object, e As EventArgs)
        If Not gameStarted Then Return

        Dim btn As Button = DirectCast(sender, Button)

        ' Hop buttons are always incorrect
        ' Just highlight the button that was clicked
        btn.BackColor = Color.DarkRed

        ' Update status
        lblStatus.Text = "You clicked HOP! Game Over."
        lblStatus.ForeColor = Color.Red

        ' End game as a loss
        EndGame(False)
    End Sub

    ' End the game
    Private Sub EndGame(success As Boolean)
        ' Stop game
        gameStarted = False
        Timer1.Enabled = False

        ' Show time and score if success
        If success Then
            ' gameTime is only set by Timer1_Tick, so it can trail the finish by up to one
            ' interval. "mm" is the minutes component, so hours are not shown.
            lblStatus.Text = "Congratulations! You completed the game in " & gameTime.ToString("mm\:ss") & " with score: " & score.ToString()
            lblStatus.ForeColor = Color.DarkBlue
        End If

        ' Disable all buttons
        For Each btn As Button In buttons
            btn.Enabled = False
        Next

        ' Update control states
        btnStart.Enabled = True
        ' Both buttons work after a round ends: Start begins a new round and Reset clears the
        ' board.
        btnReset.Enabled = True
    End Sub

    ' Reset the game to initial state
    Private Sub ResetGame()
        ClearGameButtons()

        ' Reset game state
        currentNumber = 1
        score = 0
        gameStarted = False
        gameTime = TimeSpan.Zero

        ' Reset UI
        btnStart.Enabled = True
        btnReset.Enabled = False
        lblScore.Text = "Score: 0"
        lblTime.Text = "Time: 00:00"
        lblStatus.Text = "Click Start to begin!"
        lblStatus.ForeColor = Color.DarkRed

        ' Stop timer
        Timer1.Enabled = False
    End Sub

    ' Timer tick event - update the game time
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Ticks that are queued after the timer stops change nothing.
        If gameStarted Then
            ' Calculate elapsed time
            gameTime = DateTime.Now - startTime

            ' Update time label
            lblTime.Text = "Time: " & gameTime.ToString("mm\:ss")
        End If
    End Sub

    ' Add initial configuration for timer
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The 1000 ms interval gives the time label one-second resolution.
        Timer1.Interval = 1000 ' 1 second interval
        Timer1.Enabled = False
    End Sub

    ' Handle form closing
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        Timer1.Dispose()
        ClearGameButtons()
    End Sub
End Class
