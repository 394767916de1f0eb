''' <summary>
''' Runs a snake game in which letters must be collected in alphabetical order, on a single form
''' whose controls are all built in code. A timer drives GameLoop. Each tick moves the snake one
''' 20-pixel cell, tests the head against the yellow letter buttons and the play bounds, then
''' invalidates the form so OnPaint redraws the segments. A letter counts when the head passes over
''' its button or when it is clicked, and each correct letter updates the word, score and target
''' labels. ProcessCmdKey turns arrow keys into the next direction, and RestartGame rebuilds the
''' buttons and resets state through InitializeGame.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Number of segments the snake keeps. MoveSnake trims the tail only while the list is longer
    ''' than this, so raising it by one makes the snake grow one cell on the next tick.
    ''' </summary>
    Dim snakeLength As Integer = 1
    ''' <summary>
    ''' Top-left corners of the segments, with the head at index 0. Each step inserts a new head and
    ''' drops the tail.
    ''' </summary>
    Dim snakePositions As New List(Of Point)
    ''' <summary>
    ''' Direction for the next step. Key handling sets it and MoveSnake reads it.
    ''' </summary>
    Dim snakeDirection As Direction = Direction.Right
    ' The direction of the last step taken, which a turn may not reverse.
    Dim lastMoveDirection As Direction = Direction.Right
    ''' <summary>
    ''' Timer interval in milliseconds. It drops by 20 at each multiple of 50 points and never goes
    ''' below 50.
    ''' </summary>
    Dim snakeSpeed As Integer = 200
    Dim gameTimer As New Windows.Forms.Timer()
    Dim currentWord As String = ""
    ''' <summary>
    ''' Letter that must be collected next. It advances from A to Z and then wraps back to A.
    ''' </summary>
    Dim targetLetter As Char = "A"c
    Dim score As Integer = 0
    ''' <summary>
    ''' Gates the tick loop, key handling, clicks and painting. Every game-over path sets it to
    ''' False.
    ''' </summary>
    Dim gameActive As Boolean = False
    Dim letters As New List(Of Char)
    ''' <summary>
    ''' Buttons currently on the form, kept so RestartGame can remove and dispose them.
    ''' </summary>
    Dim letterButtons As New List(Of Button)

    Private Enum Direction
        Up
        Down
        Left
        Right
    End Enum

    ''' <summary>
    ''' Order matters here: CreateControls adds the named labels that InitializeGame's display
    ''' updates look up, and it attaches the timer handler.
    ''' </summary>
    Public Sub New()
        CreateControls()
        InitializeGame()
        SetupLetters()
    End Sub

    ''' <summary>
    ''' The board spans x 200 to 600 and y 50 to 450. CheckGameOver treats the same box as the
    ''' walls, and SetupLetters scatters letters inside it.
    ''' </summary>
    Private Sub CreateControls()
        ' Initialize form and controls not in the Designer

        ' Form settings
        Me.Text = "Word Snake Game"
        Me.Size = New Size(850, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.LightGray
        ' KeyPreview lets the form see key events before the focused button does.
        Me.KeyPreview = True

        ' Add a start button
        Dim startButton As New Button()
        startButton.Text = "Start Game"
        startButton.Size = New Size(100, 40)
        startButton.Location = New Point(50, 250)
        startButton.BackColor = Color.LimeGreen
        startButton.ForeColor = Color.White
        AddHandler startButton.Click, AddressOf StartGame
        Me.Controls.Add(startButton)

        ' Add a restart button
        Dim restartButton As New Button()
        restartButton.Text = "Restart"
        restartButton.Size = New Size(100, 40)
        restartButton.Location = New Point(50, 300)
        restartButton.BackColor = Color.Orange
        restartButton.ForeColor = Color.White
        AddHandler restartButton.Click, AddressOf RestartGame
        Me.Controls.Add(restartButton)

        ' Add game board panel
        Dim gamePanel As New Panel()
        gamePanel.BackColor = Color.Black
        gamePanel.Size = New Size(400, 400)
        gamePanel.Location = New Point(200, 50)
        gamePanel.BorderStyle = BorderStyle.FixedSingle

        ' Add score display
        Dim lblScore As New Label()
        lblScore.Text = "Score: 0"
        lblScore.Font = New Font("Arial", 14, FontStyle.Bold)
        lblScore.ForeColor = Color.Blue
        lblScore.Size = New Size(150, 30)
        lblScore.Location = New Point(620, 50)
        Me.Controls.Add(lblScore)
        lblScore.Name = "lblScore"

        ' Add current word display
        Dim lblWord As New Label()
        lblWord.Text = "Word: "
        lblWord.Font = New Font("Arial", 12)
        lblWord.Size = New Size(300, 30)
        lblWord.Location = New Point(620, 100)
        Me.Controls.Add(lblWord)
        lblWord.Name = "lblWord"

        ' Add target letter display
        Dim lblTarget As New Label()
        lblTarget.Text = "Target: A"
        lblTarget.Font = New Font("Arial", 12, FontStyle.Bold)
        lblTarget.ForeColor = Color.Red
        lblTarget.Size = New Size(150, 30)
        lblTarget.Location = New Point(620, 150)
        Me.Controls.Add(lblTarget)
        lblTarget.Name = "lblTarget"

        ' Add instructions
        Dim lblInstructions As New Label()
        lblInstructions.Text = "Use Arrow Keys to control the snake." & vbCrLf &
                             "Collect letters in alphabetical order!" & vbCrLf &
                             "Press Space to pause/resume."
        lblInstructions.Font = New Font("Arial", 10)
        lblInstructions.Size = New Size(200, 100)
        lblInstructions.Location = New Point(620, 200)
        Me.Controls.Add(lblInstructions)

        ' Setup timer
        gameTimer.Interval = snakeSpeed
        ' The handler is attached only here, and the other methods only start and stop the timer,
        ' so GameLoop is subscribed once.
        AddHandler gameTimer.Tick, AddressOf GameLoop
    End Sub

    ''' <summary>
    ''' Resets the snake to a single segment at (400, 250), inside the wall box, and restores the
    ''' word, target, score and speed. The letter buttons are left as they are.
    ''' </summary>
    Private Sub InitializeGame()
        snakeLength = 1
        snakePositions.Clear()
        Dim startX As Integer = 400
        Dim startY As Integer = 250
        ' With snakeLength 1 this adds only the head. A longer start would put each segment 20
        ' pixels further left; for example, length 3 gives x values of 400, 380 and 360.
        For i As Integer = 0 To snakeLength - 1
            snakePositions.Add(New Point(startX - (i * 20), startY))
        Next

        ' A new snake heads right, away from its body, whatever way the last one went.
        snakeDirection = Direction.Right
        lastMoveDirection = Direction.Right
        currentWord = ""
        targetLetter = "A"c
        score = 0
        snakeSpeed = 200
        gameTimer.Interval = snakeSpeed
        UpdateScoreDisplay()
        UpdateWordDisplay()
        UpdateTargetDisplay()
    End Sub

    ''' <summary>
    ''' Builds the letters A to Z from character codes 65 to 90 and gives each one a button.
    ''' </summary>
    Private Sub SetupLetters()
        ' Create letter pool
        letters.Clear()
        For i As Integer = 0 To 25
            letters.Add(Chr(65 + i))
        Next

        ' Create letter buttons on the screen
        Dim random As New Random()
        For Each letter In letters
            Dim btn As New Button()
            btn.Text = letter.ToString()
            ' The Tag holds the Char that the collision and click handlers compare with
            ' targetLetter.
            btn.Tag = letter
            btn.Size = New Size(30, 30)
            btn.BackColor = Color.Yellow
            btn.ForeColor = Color.Black
            btn.Font = New Font("Arial", 10, FontStyle.Bold)

            ' Position randomly in the right part of the game area
            Dim x As Integer = random.Next(200, 600)
            Dim y As Integer = random.Next(50, 450)
            btn.Location = New Point(x, y)

            AddHandler btn.Click, AddressOf LetterClicked
            Me.Controls.Add(btn)
            letterButtons.Add(btn)
        Next
    End Sub

    ''' <summary>
    ''' Acts only when no game is running. It disables its own button and relabels it, and
    ''' RestartGame later finds the button by that text.
    ''' </summary>
    Private Sub StartGame(sender As Object, e As EventArgs)
        If Not gameActive Then
            gameActive = True
            gameTimer.Start()
            Me.Focus() ' Ensure form has focus for keydown events
            InitializeGame() ' Reset the game state
            CType(sender, Button).Enabled = False
            CType(sender, Button).Text = "Game Running"
        End If
    End Sub

    ''' <summary>
    ''' Stops play, replaces the letter buttons with a newly placed set and resets state.
    ''' </summary>
    Private Sub RestartGame(sender As Object, e As EventArgs)
        gameActive = False
        gameTimer.Stop()

        ' Remove existing letter buttons
        For Each btn In letterButtons
            Me.Controls.Remove(btn)
            ' SetupLetters gave each button its own Font, so the font is disposed along with the
            ' button.
            btn.Font.Dispose()
            btn.Dispose()
        Next
        letterButtons.Clear()

        ' Reinitialize game
        InitializeGame()

        ' Recreate letters
        SetupLetters()

        ' Re-enable start button
        For Each ctrl As Control In Me.Controls
            ' Matches the caption that StartGame sets, so that text and this check must stay
            ' identical.
            If TypeOf ctrl Is Button AndAlso ctrl.Text = "Game Running" Then
                ctrl.Text = "Start Game"
                ctrl.Enabled = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' One tick. The snake moves first so the collision checks see the new head, and the repaint
    ''' comes last.
    ''' </summary>
    Private Sub GameLoop(sender As Object, e As EventArgs)
        If Not gameActive Then Return

        MoveSnake()
        CheckLetterCollision()
        CheckGameOver()
        Me.Invalidate() ' Repaint the form
    End Sub

    Private Sub MoveSnake()
        ' Create new head based on direction
        Dim newHead As Point = snakePositions(0)

        Select Case snakeDirection
            Case Direction.Up
                newHead.Y -= 20
            Case Direction.Down
                newHead.Y += 20
            Case Direction.Left
                newHead.X -= 20
            Case Direction.Right
                newHead.X += 20
        End Select

        ' Add new head and remove tail
        snakePositions.Insert(0, newHead)
        ' Recorded after the step, so the turn checks in ProcessCmdKey compare against the move
        ' actually made rather than a key still pending.
        lastMoveDirection = snakeDirection

        ' The tail is removed only when the list exceeds snakeLength. After a letter raises the
        ' length, the tail is kept once, so a one-segment snake becomes two.
        If snakePositions.Count > snakeLength Then
            snakePositions.RemoveAt(snakePositions.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Tests the head's top-left point against each visible button's rectangle, edges included.
    ''' Only the first button hit in a tick is handled.
    ''' </summary>
    Private Sub CheckLetterCollision()
        Dim head As Point = snakePositions(0)

        For Each btn In letterButtons
            ' For example, with a button at (300, 120) and size 30, a head at (320, 140) or at
            ' (330, 150) counts as a hit.
            If btn.Visible AndAlso
               head.X >= btn.Location.X AndAlso head.X <= btn.Location.X + btn.Width AndAlso
               head.Y >= btn.Location.Y AndAlso head.Y <= btn.Location.Y + btn.Height Then

                ' The boxed Tag converts back to the Char stored in SetupLetters.
                Dim letter As Char = btn.Tag

                ' Check if this is the target letter
                If letter = targetLetter Then
                    ' Correct letter collected
                    currentWord &= letter
                    score += 10
                    snakeLength += 1

                    ' Move to next target letter
                    If targetLetter < "Z"c Then
                        targetLetter = Chr(Asc(targetLetter) + 1)
                    Else
                        targetLetter = "A"c
                    End If

                    ' Hide the collected letter
                    btn.Visible = False

                    ' Update displays
                    UpdateScoreDisplay()
                    UpdateWordDisplay()
                    UpdateTargetDisplay()

                    ' Increase speed occasionally
                    If score Mod 50 = 0 Then
                        snakeSpeed = Math.Max(50, snakeSpeed - 20)
                        gameTimer.Interval = snakeSpeed
                    End If

                Else
                    ' Wrong letter - game over
                    gameActive = False
                    gameTimer.Stop()
                    MessageBox.Show($"Game Over! Wrong letter: {letter}. Expected: {targetLetter}")
                End If

                ' Stopping at the first match means overlapping buttons under the head count only
                ' once.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tests the new head against the walls, then against the body. A head exactly at x 600 or y
    ''' 450 is still inside the walls.
    ''' </summary>
    Private Sub CheckGameOver()
        Dim head As Point = snakePositions(0)

        ' Check wall collision
        If head.X < 200 OrElse head.X > 600 OrElse
           head.Y < 50 OrElse head.Y > 450 Then
            gameActive = False
            gameTimer.Stop()
            MessageBox.Show("Game Over! Hit the wall!")
        End If

        ' Check self collision
        For i As Integer = 1 To snakePositions.Count - 1
            If head.Equals(snakePositions(i)) Then
                gameActive = False
                gameTimer.Stop()
                MessageBox.Show("Game Over! Snake collided with itself!")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicking a letter is the mouse alternative to steering. A correct click scores 5 and
    ''' advances the target but does not lengthen the snake, and a wrong click is ignored rather
    ''' than ending the game.
    ''' </summary>
    Private Sub LetterClicked(sender As Object, e As EventArgs)
        If Not gameActive Then Return

        Dim btn As Button = CType(sender, Button)
        Dim letter As Char = CType(btn.Tag, Char)

        ' Check if this is the target letter
        If letter = targetLetter Then
            ' Correct letter clicked
            currentWord &= letter
            score += 5

            ' Move to next target letter
            If targetLetter < "Z"c Then
                targetLetter = Chr(Asc(targetLetter) + 1)
            Else
                targetLetter = "A"c
            End If

            ' Hide the collected letter
            btn.Visible = False

            ' Update displays
            UpdateScoreDisplay()
            UpdateWordDisplay()
            UpdateTargetDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Walks the form's Controls looking for the named label. If no label has that name, the text
    ''' is simply not updated.
    ''' </summary>
    Private Sub UpdateScoreDisplay()
        For Each ctrl As Control In Me.Controls
            ' Labels are found by the Name set in CreateControls, so the two must match.
            If ctrl.Name = "lblScore" Then
                ctrl.Text = $"Score: {score}"
                Exit For
            End If
        Next
    End Sub

    Private Sub UpdateWordDisplay()
        For Each ctrl As Control In Me.Controls
            If ctrl.Name = "lblWord" Then
                ctrl.Text = $"Word: {currentWord}"
                Exit For
            End If
        Next
    End Sub

    Private Sub UpdateTargetDisplay()
        For Each ctrl As Control In Me.Controls
            If ctrl.Name = "lblTarget" Then
                ctrl.Text = $"Target: {targetLetter}"
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws on the form itself, with a 20-pixel circle at each segment's top-left point to match
    ''' the step size. Nothing is drawn once gameActive is False.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        If Not gameActive Then Return

        ' Draw the snake
        Dim snakeColor As New SolidBrush(Color.Lime)
        Dim headColor As New SolidBrush(Color.Red)

        For i As Integer = 0 To snakePositions.Count - 1
            Dim pos As Point = snakePositions(i)
            If i = 0 Then
                ' Head
                e.Graphics.FillEllipse(headColor, pos.X, pos.Y, 20, 20)
            Else
                ' Body
                e.Graphics.FillEllipse(snakeColor, pos.X, pos.Y, 20, 20)
            End If
        Next

        ' The brushes are created on each paint and released here.
        snakeColor.Dispose()
        headColor.Dispose()
    End Sub

    ''' <summary>
    ''' Catches the arrow keys and Space before controls such as the letter buttons can use them to
    ''' move focus. Returning True marks the key as handled.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If gameActive Then
            Select Case keyData
                Case Keys.Up
                    ' Reversing the last step straight into the body is refused, and the same
                    ' applies to each direction, however many keys come within one tick.
                    If lastMoveDirection <> Direction.Down Then snakeDirection = Direction.Up
                    Return True
                Case Keys.Down
                    If lastMoveDirection <> Direction.Up Then snakeDirection = Direction.Down
                    Return True
                Case Keys.Left
                    If lastMoveDirection <> Direction.Right Then snakeDirection = Direction.Left
                    Return True
                Case Keys.Right
                    If lastMoveDirection <> Direction.Left Then snakeDirection = Direction.Right
                    Return True
                Case Keys.Space
                    ' Toggle pause: only the timer stops, so the game stays active and the next
                    ' Space still reaches this handler to resume it.
                    gameTimer.Enabled = Not gameTimer.Enabled
                    Return True
            End Select
        End If

        ' Other keys, and every key while no game is active, fall through to normal processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Unlike ProcessCmdKey, this checks turns against the pending snakeDirection rather than the
    ''' last step taken, and it pauses by clearing gameActive.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)

        If Not gameActive Then Return

        Select Case e.KeyCode
            Case Keys.Up
                If snakeDirection <> Direction.Down Then snakeDirection = Direction.Up
            Case Keys.Down
                If snakeDirection <> Direction.Up Then snakeDirection = Direction.Down
            Case Keys.Left
                If snakeDirection <> Direction.Right Then snakeDirection = Direction.Left
            Case Keys.Right
                If snakeDirection <> Direction.Left Then snakeDirection = Direction.Right
            Case Keys.Space
                ' Toggle pause
                gameActive = Not gameActive
                If gameActive Then gameTimer.Start() Else gameTimer.Stop()
        End Select
    End Sub


    ''' <summary>
    ''' The timer is stopped and disposed before the form closes, so no tick runs against a closing
    ''' form.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        gameTimer.Stop()
        gameTimer.Dispose()
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Windows Forms needs the STA thread attribute. Main creates the form, and its constructor
    ''' does all of the setup.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub

End Class
