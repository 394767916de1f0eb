''' <summary>
''' Runs a Snake game on a 20 by 20 grid inside a Windows Forms window, where the snake must reach
''' one lettered cell that steps through the alphabet. A timer raises GameTimer_Tick, which moves
''' the snake one cell, checks the walls, the body and the target, and then invalidates the form so
''' OnPaint redraws everything from the shared fields. Key handlers only write nextDirection or
''' toggle the pause, and the tick copies nextDirection into direction, so at most one turn takes
''' effect per tick. The target cell is kept in the form's Tag, written by GenerateTargetLetter and
''' read by both OnPaint and the tick. The constructor must build the controls before InitializeGame
''' runs, because that method writes to the labels and the pause button.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Cells per side of the square board; the tick's wall check allows 0 to GRID_SIZE - 1 on both
    ''' axes, and OnPaint also subtracts it as a pixel margin when sizing cells.
    ''' </summary>
    Private Const GRID_SIZE As Integer = 20
    Private Const CELL_SIZE As Integer = 40

    Private ReadOnly ALPHABET As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private snake As New List(Of Point)()
    ''' <summary>
    ''' Unit step applied on each tick, such as (1, 0) for moving right; only GameTimer_Tick changes
    ''' it, by copying nextDirection.
    ''' </summary>
    Private direction As New Point(1, 0)
    ''' <summary>
    ''' Turn requested by the keyboard and held until the next tick. OnKeyDown checks reversals
    ''' against direction, not this field, so each of two presses within one tick is judged against
    ''' the step last applied.
    ''' </summary>
    Private nextDirection As New Point(1, 0)
    ''' <summary>
    ''' Position in ALPHABET of the letter now sought; it wraps to 0 after the last letter.
    ''' </summary>
    Private targetLetterIndex As Integer = 0
    Private targetLetter As Char = "A"c
    ''' <summary>
    ''' Starting timer interval in milliseconds. Each collected letter lowers the live interval, and
    ''' InitializeGame sets it back to this value.
    ''' </summary>
    Private gameSpeed As Integer = 152
    Private score As Integer = 0
    Private isGameOver As Boolean = False
    Private isPaused As Boolean = False
    Private WithEvents gameTimer As New Timer()
    Private scoreLabel As Label
    Private targetLabel As Label
    Private gameOverPanel As Panel
    Private restartButton As Button
    Private pauseButton As Button

    ''' <summary>
    ''' InitializeGame sets text on scoreLabel, targetLabel and pauseButton, so
    ''' InitializeRuntimeControls has to run before it.
    ''' </summary>
    Public Sub New()
        InitializeForm()
        InitializeRuntimeControls()
        InitializeGame()
    End Sub

    Private Sub InitializeForm()
        Me.Text = "ABC Snake Game"
        Me.Size = New Size(800, 600)
        Me.BackColor = Color.Black
        Me.DoubleBuffered = True
        ' KeyPreview lets the form's OnKeyDown see key presses even while a child button has
        ' focus.
        Me.KeyPreview = True
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
    End Sub

    Private Sub InitializeRuntimeControls()
        ' Create score label
        scoreLabel = New Label With {
            .Text = "Score: 0",
            .Font = New Font("Arial", 14, FontStyle.Bold),
            .ForeColor = Color.Lime,
            .BackColor = Color.Transparent,
            .AutoSize = True,
            .Location = New Point(10, 10)
        }
        Me.Controls.Add(scoreLabel)

        ' Create target letter label
        targetLabel = New Label With {
            .Text = "Target: A",
            .Font = New Font("Arial", 14, FontStyle.Bold),
            .ForeColor = Color.Cyan,
            .BackColor = Color.Transparent,
            .AutoSize = True,
            .Location = New Point(10, 40)
        }
        Me.Controls.Add(targetLabel)

        ' Create pause button
        pauseButton = New Button With {
            .Text = "Pause",
            .Font = New Font("Arial", 10),
            .Size = New Size(80, 30),
            .Location = New Point(Me.ClientSize.Width - 90, 10),
            .BackColor = Color.DarkBlue,
            .ForeColor = Color.White
        }
        AddHandler pauseButton.Click, AddressOf PauseButton_Click
        Me.Controls.Add(pauseButton)

        ' Create game over panel
        gameOverPanel = New Panel With {
            .Size = New Size(300, 150),
            .BackColor = Color.FromArgb(200, 0, 0, 0),
            .Visible = False,
            .Location = New Point((Me.ClientSize.Width - 300) \ 2, (Me.ClientSize.Height - 150) \ 2)
        }

        Dim gameOverLabel As New Label With {
            .Text = "GAME OVER",
            .Font = New Font("Arial", 24, FontStyle.Bold),
            .ForeColor = Color.Red,
            .AutoSize = True,
            .Location = New Point(50, 20)
        }
        gameOverPanel.Controls.Add(gameOverLabel)

        ' GameOver finds this label through the panel's Controls collection by its Name, since no
        ' field holds it, so renaming it breaks that lookup.
        Dim finalScoreLabel As New Label With {
            .Name = "finalScoreLabel",
            .Text = "Final Score: 0",
            .Font = New Font("Arial", 14),
            .ForeColor = Color.Yellow,
            .AutoSize = True,
            .Location = New Point(50, 70)
        }
        gameOverPanel.Controls.Add(finalScoreLabel)

        restartButton = New Button With {
            .Text = "Restart Game",
            .Font = New Font("Arial", 10),
            .Size = New Size(120, 35),
            .Location = New Point(90, 110),
            .BackColor = Color.Green,
            .ForeColor = Color.White
        }
        AddHandler restartButton.Click, AddressOf RestartButton_Click
        gameOverPanel.Controls.Add(restartButton)

        ' The panel starts hidden; GameOver shows it and brings it in front of the other controls.
        Me.Controls.Add(gameOverPanel)

        ' Set up game timer
        gameTimer.Interval = gameSpeed
        ' The tick handler is attached once here; restarts only stop and start the timer, so the
        ' handler is never attached twice.
        AddHandler gameTimer.Tick, AddressOf GameTimer_Tick
    End Sub

    Private Sub InitializeGame()
        ' Clear the snake and start with 3 segments
        snake.Clear()
        ' Index 0 is the head, and the body trails to the left because the starting direction is
        ' (1, 0).
        snake.Add(New Point(5, 10))
        snake.Add(New Point(4, 10))
        snake.Add(New Point(3, 10))

        ' Reset game state
        direction = New Point(1, 0)
        nextDirection = New Point(1, 0)
        targetLetterIndex = 0
        targetLetter = ALPHABET(targetLetterIndex)
        score = 0
        isGameOver = False
        isPaused = False

        ' Update UI
        scoreLabel.Text = "Score: 0"
        targetLabel.Text = "Target: " & targetLetter
        pauseButton.Text = "Pause"
        Me.Text = "ABC Snake Game"

        ' Start the game
        gameTimer.Interval = gameSpeed
        ' Setting the interval from gameSpeed first drops any speed gained from letters in an
        ' earlier game.
        gameTimer.Start()

        ' Generate initial target letter
        GenerateTargetLetter()
    End Sub

    ''' <summary>
    ''' Draws random cells until one misses every snake segment, then stores it as the target and
    ''' requests a repaint.
    ''' </summary>
    Private Sub GenerateTargetLetter()
        Dim rand As New Random()
        Dim newPos As Point

        Do
            newPos = New Point(rand.Next(0, GRID_SIZE), rand.Next(0, GRID_SIZE))
        Loop While snake.Contains(newPos)

        ' Tag holds the target as a boxed Point; OnPaint and GameTimer_Tick unbox it with CType.
        Me.Tag = newPos ' Store the target position in Tag
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Once the game is over the board is not drawn, so only the game over panel shows.
        If isGameOver Then Return

        Dim g As Graphics = e.Graphics
        Dim availableWidth As Integer = Me.ClientSize.Width - GRID_SIZE
        Dim availableHeight As Integer = Me.ClientSize.Height - 80
        ' For a client area of 784 by 561, availableWidth is 764 and availableHeight 481, giving
        ' 38 and 24, so cellSize is 24, the board is 480 pixels square and startX is (784 - 480) \
        ' 2 = 152.
        Dim cellSize As Integer = Math.Min(availableWidth \ GRID_SIZE, availableHeight \ GRID_SIZE)
        Dim startX As Integer = (Me.ClientSize.Width - (GRID_SIZE * cellSize)) \ 2
        Dim startY As Integer = 70 ' Below score and target labels

        ' Draw grid
        For i As Integer = 0 To GRID_SIZE
            ' The loop runs GRID_SIZE + 1 times, because 20 cells need 21 lines on each axis.
            g.DrawLine(Pens.DarkGray, startX + i * cellSize, startY, startX + i * cellSize, startY + GRID_SIZE * cellSize)
            g.DrawLine(Pens.DarkGray, startX, startY + i * cellSize, startX + GRID_SIZE * cellSize, startY + i * cellSize)
        Next

        ' Draw snake
        For i As Integer = 0 To snake.Count - 1
            Dim segment As Point = snake(i)
            Dim segmentColor As Color = If(i = 0, Color.Lime, Color.Green)

            ' Fill segment
            Using brush As New SolidBrush(segmentColor)
                ' The 1-pixel inset and the size reduced by 2 keep the grid lines visible between
                ' segments.
                g.FillRectangle(brush, startX + segment.X * cellSize + 1, startY + segment.Y * cellSize + 1, cellSize - 2, cellSize - 2)
            End Using

            ' Draw eyes on head
            If i = 0 Then
                Using eyeBrush As New SolidBrush(Color.Black)
                    ' Each eye is a sixth of a cell wide, a quarter of a cell down, at a third and
                    ' at a half across; they do not turn with the direction.
                    g.FillEllipse(eyeBrush, startX + segment.X * cellSize + cellSize \ 3, startY + segment.Y * cellSize + cellSize \ 4, cellSize \ 6, cellSize \ 6)
                    g.FillEllipse(eyeBrush, startX + segment.X * cellSize + cellSize \ 2, startY + segment.Y * cellSize + cellSize \ 4, cellSize \ 6, cellSize \ 6)
                End Using
            End If
        Next

        ' Draw target letter
        If Me.Tag IsNot Nothing Then
            Dim targetPos As Point = CType(Me.Tag, Point)

            ' Draw letter background
            Using bgBrush As New SolidBrush(Color.Red)
                g.FillRectangle(bgBrush, startX + targetPos.X * cellSize + 1, startY + targetPos.Y * cellSize + 1, cellSize - 2, cellSize - 2)
            End Using

            ' Draw letter
            Using font As New Font("Arial", cellSize \ 2, FontStyle.Bold)
                Using brush As New SolidBrush(Color.White)
                    Dim sf As New StringFormat With {
                        .Alignment = StringAlignment.Center,
                        .LineAlignment = StringAlignment.Center
                    }
                    ' Centering inside a rectangle the size of the cell keeps the letter in the
                    ' middle for any cellSize.
                    g.DrawString(targetLetter.ToString(), font, brush,
                               New RectangleF(startX + targetPos.X * cellSize, startY + targetPos.Y * cellSize,
                                              cellSize, cellSize), sf)
                End Using
            End Using
        End If

        ' Draw grid border
        Using pen As New Pen(Color.White, 2)
            g.DrawRectangle(pen, startX, startY, GRID_SIZE * cellSize, GRID_SIZE * cellSize)
        End Using
    End Sub

    ''' <summary>
    ''' The order of one step is turn, wall check, body check, add the head, then either eat or drop
    ''' the tail, so a move without food leaves the length unchanged.
    ''' </summary>
    Private Sub GameTimer_Tick(sender As Object, e As EventArgs)
        If isPaused OrElse isGameOver Then Return

        ' Update direction
        direction = nextDirection

        ' Move snake
        Dim newHead As New Point(snake(0).X + direction.X, snake(0).Y + direction.Y)

        ' Check boundaries
        If newHead.X < 0 OrElse newHead.X >= GRID_SIZE OrElse newHead.Y < 0 OrElse newHead.Y >= GRID_SIZE Then
            GameOver()
            Return
        End If

        ' Check self collision
        If snake.Contains(newHead) Then
            ' The snake still holds its current tail at this point, so moving into the cell the
            ' tail is leaving counts as a collision.
            GameOver()
            Return
        End If

        ' Add new head
        snake.Insert(0, newHead)

        ' Check target letter collision
        If Me.Tag IsNot Nothing Then
            ' Eating keeps both the new head and the old tail, so the snake grows by one segment.
            If newHead.Equals(CType(Me.Tag, Point)) Then
                ' Correct letter collected
                If targetLetter = ALPHABET(targetLetterIndex) Then
                    ' Each letter gives 10 points and finishing the alphabet adds 50, so one full
                    ' pass is worth 26 × 10 + 50 = 310.
                    score += 10
                    scoreLabel.Text = "Score: " & score

                    ' Move to next letter
                    targetLetterIndex += 1
                    If targetLetterIndex >= ALPHABET.Length Then
                        ' Completed alphabet - bonus points and reset
                        score += 50
                        scoreLabel.Text = "Score: " & score
                        ' The alphabet starts again from A, and the faster speed is kept.
                        targetLetterIndex = 0
                    End If

                    targetLetter = ALPHABET(targetLetterIndex)
                    targetLabel.Text = "Target: " & targetLetter

                    ' Generate new target
                    GenerateTargetLetter()

                    ' Increase speed slightly
                    If gameTimer.Interval > 50 Then
                        ' The interval only drops while it is above 50: from 152 it goes 147, 142
                        ' and so on to 52, then to 47, and it stops there after 21 letters.
                        gameTimer.Interval -= 5
                    End If
                Else
                    ' Wrong letter - game over
                    GameOver()
                    Return
                End If
            Else
                ' Remove tail (no food collected)
                snake.RemoveAt(snake.Count - 1)
            End If
        End If

        ' Invalidate only queues a repaint; OnPaint then draws the new positions.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Stopping the timer means no further ticks run, and the panel reports the final score.
    ''' </summary>
    Private Sub GameOver()
        isGameOver = True
        gameTimer.Stop()

        ' Update final score label in the game over panel
        Dim finalScoreLabel As Label = CType(gameOverPanel.Controls("finalScoreLabel"), Label)
        finalScoreLabel.Text = "Final Score: " & score

        gameOverPanel.Visible = True
        gameOverPanel.BringToFront()
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)

        ' After game over no key has any effect, Ctrl+R included, so the panel's Restart button is
        ' the only way back.
        If isGameOver Then Return

        Select Case e.KeyCode
            Case Keys.Up
                ' A reversal is refused against the applied direction, so Up while moving down is
                ' ignored.
                If direction.Y <> 1 Then nextDirection = New Point(0, -1)
            Case Keys.Down
                If direction.Y <> -1 Then nextDirection = New Point(0, 1)
            Case Keys.Left
                If direction.X <> 1 Then nextDirection = New Point(-1, 0)
            Case Keys.Right
                If direction.X <> -1 Then nextDirection = New Point(1, 0)
            Case Keys.Space
                TogglePause()
            Case Keys.R
                ' Only Ctrl+R restarts; a plain R does nothing.
                If e.Control Then
                    RestartGame()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The focused Pause button would take the arrow keys to move focus, so they never reached
    ''' OnKeyDown. They are handed to it here and go no further.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                OnKeyDown(New KeyEventArgs(keyData))
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Space already toggled the pause on key down. Marking its release handled keeps the focused
    ''' Pause button from clicking and toggling it straight back.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.Space Then e.Handled = True
    End Sub

    Private Sub TogglePause()
        ' The timer is stopped while paused, and the tick also checks isPaused, so both guard
        ' against a step during a pause.
        isPaused = Not isPaused
        If isPaused Then
            gameTimer.Stop()
            pauseButton.Text = "Resume"
            Me.Text = "ABC Snake Game - PAUSED"
        Else
            gameTimer.Start()
            pauseButton.Text = "Pause"
            Me.Text = "ABC Snake Game"
        End If
        Me.Invalidate()
    End Sub

    Private Sub PauseButton_Click(sender As Object, e As EventArgs)
        TogglePause()
    End Sub

    Private Sub RestartButton_Click(sender As Object, e As EventArgs)
        RestartGame()
    End Sub

    Private Sub RestartGame()
        ' The panel is hidden first, and once InitializeGame clears isGameOver, OnPaint draws the
        ' board again.
        gameOverPanel.Visible = False
        InitializeGame()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)

        ' Reposition controls when form is resized
        If gameOverPanel IsNot Nothing Then
            gameOverPanel.Location = New Point((Me.ClientSize.Width - gameOverPanel.Width) \ 2,
                                              (Me.ClientSize.Height - gameOverPanel.Height) \ 2)
        End If

        ' The null checks matter because setting Size in InitializeForm raises a resize before
        ' these controls exist.
        If pauseButton IsNot Nothing Then
            pauseButton.Location = New Point(Me.ClientSize.Width - pauseButton.Width - 10, 10)
        End If

        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' The timer is stopped before the base closing logic runs.
        gameTimer.Stop()
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Entry point: it runs the form on a single-threaded apartment thread, which Windows Forms
    ''' requires.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub

End Class
