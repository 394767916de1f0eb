' Runs a two-player Four in a Row game in one Windows Forms window, with every control built in
' code. A column click starts a timer-driven drop animation. Only when the disc lands does the
' tick handler write it into gameBoard and call ProcessMoveResult, which checks for a win or a
' draw and otherwise switches currentPlayer. The Paint handler redraws the whole board from
' gameBoard, the last-move position and the animation fields, so each state change is followed by
' Invalidate. The constructor builds the controls before ResetGame, because the reset writes into
' the labels.
Imports System.Drawing.Drawing2D
Imports System.Media

Public Class Form1
    Private Const ROWS As Integer = 6
    Private Const COLS As Integer = 7
    ''' <summary>
    ''' CELL_SIZE is both the pixel pitch of a cell and the unit of drop distance: a disc landing in
    ''' row r travels r * CELL_SIZE pixels.
    ''' </summary>
    Private Const CELL_SIZE As Integer = 80
    Private Const ANIMATION_STEPS As Integer = 20
    ''' <summary>
    ''' DROP_SPEED has two roles: it is the timer interval in milliseconds and the number of pixels
    ''' the falling disc moves per tick.
    ''' </summary>
    Private Const DROP_SPEED As Integer = 10

    Private ReadOnly PLAYER1_COLOR As Color = Color.FromArgb(220, 0, 0)  ' Brighter red
    Private ReadOnly PLAYER2_COLOR As Color = Color.FromArgb(255, 255, 0) ' Yellow
    Private ReadOnly BOARD_COLOR As Color = Color.FromArgb(0, 0, 150)
    Private ReadOnly BOARD_BORDER_COLOR As Color = Color.FromArgb(0, 0, 100)
    Private ReadOnly EMPTY_CELL_COLOR As Color = Color.FromArgb(240, 240, 240) ' Lighter gray
    Private ReadOnly HIGHLIGHT_COLOR As Color = Color.FromArgb(100, 255, 100) ' Green highlight

    ''' <summary>
    ''' Each cell holds 0 for empty, or 1 or 2 for the player whose disc is there. Row 0 is the top,
    ''' so discs fill from row ROWS - 1 upward.
    ''' </summary>
    Private gameBoard(ROWS - 1, COLS - 1) As Integer
    ''' <summary>
    ''' currentPlayer still names the player who just moved while ProcessMoveResult checks for a
    ''' win, so the win message and score use it directly.
    ''' </summary>
    Private currentPlayer As Integer = 1
    Private gameOver As Boolean = False
    Private player1Wins As Integer = 0
    Private player2Wins As Integer = 0
    Private movesCount As Integer = 0
    ''' <summary>
    ''' -1 matches no cell index, so Paint draws no last-move ring before the first move or after a
    ''' reset.
    ''' </summary>
    Private lastMoveRow As Integer = -1
    Private lastMoveCol As Integer = -1

    ' Animation variables
    Private animatingDisc As Boolean = False
    ''' <summary>
    ''' animationRow is the landing row chosen by StartDiscDrop. The disc reaches gameBoard only
    ''' when the animation ends, so during the fall the animatingDisc flag, not the board, blocks
    ''' further moves.
    ''' </summary>
    Private animationRow As Integer = 0
    Private animationCol As Integer = 0
    Private animationStep As Integer = 0
    Private animationPlayer As Integer = 0
    ''' <summary>
    ''' This timer raises Tick on the UI thread, so its handler can change controls and the board
    ''' without locking.
    ''' </summary>
    Private animationTimer As New Timer()

    ' Sound players

    Private dropSound As SoundPlayer
    ''' <summary>
    ''' Each sound player is Nothing when its file failed to load, and PlaySound checks for that
    ''' before playing.
    ''' </summary>
    Private winSound As SoundPlayer
    Private drawSound As SoundPlayer

    ' UI Controls
    Private boardPanel As Panel
    ''' <summary>
    ''' Button i drops into board column i, and the same index is stored in its Tag for the click
    ''' handler.
    ''' </summary>
    Private columnButtons(COLS - 1) As Button
    Private statusLabel As Label
    Private restartButton As Button
    Private newGameButton As Button
    Private scoreLabel As Label
    Private movesLabel As Label
    Private player1Label As Label
    Private player2Label As Label

    Public Sub New()
        ' Initialize form properties
        Me.Text = "Four in a Row - Enhanced"
        ' CreateControls reads Me.Width to centre its controls, so this size must be set before
        ' CreateControls runs.
        Me.Size = New Size(750, 800)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.FromArgb(240, 240, 245)
        Me.DoubleBuffered = True ' Reduce flickering

        ' Initialize sound players from the silent placeholder waves beside the program. Load reads
        ' each file now, so a missing one leaves its player Nothing instead of failing on a drop.
        Try
            ' BaseDirectory is the folder the program runs from, so the wave files are found
            ' regardless of the current directory.
            dropSound = New SoundPlayer(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "drop.wav"))
            dropSound.Load()
        Catch
            dropSound = Nothing
        End Try

        Try
            winSound = New SoundPlayer(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "win.wav"))
            winSound.Load()
        Catch
            winSound = Nothing
        End Try

        Try
            drawSound = New SoundPlayer(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "draw.wav"))
            drawSound.Load()
        Catch
            drawSound = Nothing
        End Try

        ' Initialize animation timer
        animationTimer.Interval = DROP_SPEED
        AddHandler animationTimer.Tick, AddressOf AnimationTimer_Tick

        ' CreateControls must come before ResetGame, which sets text and fonts on labels that
        ' CreateControls creates.
        InitializeGame()
        CreateControls()
        ResetGame()
    End Sub

    ''' <summary>
    ''' Clears only the board and the move tracking. currentPlayer, gameOver and the labels are
    ''' reset by ResetGame.
    ''' </summary>
    Private Sub InitializeGame()
        ' Initialize empty game board
        For i As Integer = 0 To ROWS - 1
            For j As Integer = 0 To COLS - 1
                gameBoard(i, j) = 0 ' 0 means empty
            Next
        Next
        movesCount = 0
        lastMoveRow = -1
        lastMoveCol = -1
    End Sub

    Private Sub CreateControls()
        ' Create game title
        Dim titleLabel As New Label()
        titleLabel.Text = "FOUR IN A ROW"
        titleLabel.Font = New Font("Arial", 24, FontStyle.Bold)
        titleLabel.ForeColor = Color.DarkBlue
        titleLabel.Size = New Size(400, 40)
        ' With a form width of 750, the 400-pixel title starts at 375 - 200 = 175, which centres
        ' it.
        titleLabel.Location = New Point(Me.Width \ 2 - 200, 10)
        titleLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(titleLabel)

        ' Create player labels
        player1Label = New Label()
        player1Label.Text = "PLAYER 1"
        player1Label.Font = New Font("Arial", 12, FontStyle.Bold)
        player1Label.ForeColor = PLAYER1_COLOR
        player1Label.Size = New Size(100, 30)
        player1Label.Location = New Point(50, 40)
        Me.Controls.Add(player1Label)

        player2Label = New Label()
        player2Label.Text = "PLAYER 2"
        player2Label.Font = New Font("Arial", 12, FontStyle.Bold)
        player2Label.ForeColor = PLAYER2_COLOR
        player2Label.Size = New Size(100, 30)
        player2Label.Location = New Point(Me.Width - 150, 40)
        Me.Controls.Add(player2Label)

        ' Create board panel
        boardPanel = New Panel()
        boardPanel.Size = New Size(CELL_SIZE * COLS + 10, CELL_SIZE * ROWS + 10)
        ' The panel is 7 * 80 + 10 = 570 by 6 * 80 + 10 = 490. With width 750 its Left is 375 -
        ' 285 = 90 and its Bottom is 120 + 490 = 610.
        boardPanel.Location = New Point(Me.Width \ 2 - boardPanel.Width \ 2, 120)
        boardPanel.BackColor = BOARD_BORDER_COLOR

        AddHandler boardPanel.Paint, AddressOf BoardPanel_Paint
        Me.Controls.Add(boardPanel)

        ' Create column buttons
        For i As Integer = 0 To COLS - 1
            columnButtons(i) = New Button()
            With columnButtons(i)
                .Text = "↓"
                .Size = New Size(70, 40)
                ' Button i sits above cell i, 5 pixels in from the cell edge: x = 90 + i * 80 + 5,
                ' and y = 120 - 50 = 70.
                .Location = New Point(boardPanel.Left + i * CELL_SIZE + 5, boardPanel.Top - 50)
                .Tag = i
                .Font = New Font("Arial", 16, FontStyle.Bold)
                .BackColor = Color.White
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderColor = Color.DarkGray
                .FlatAppearance.BorderSize = 2
                .FlatAppearance.MouseOverBackColor = Color.FromArgb(230, 230, 255)
                .FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 200, 255)
                AddHandler .Click, AddressOf ColumnButton_Click
                AddHandler .MouseEnter, AddressOf ColumnButton_MouseEnter
                AddHandler .MouseLeave, AddressOf ColumnButton_MouseLeave
            End With
            Me.Controls.Add(columnButtons(i))
        Next

        ' Create status label
        statusLabel = New Label()
        statusLabel.Size = New Size(600, 40)
        ' The remaining labels and buttons stack downward from the board's bottom edge, so moving
        ' the board moves them too.
        statusLabel.Location = New Point(Me.Width \ 2 - 300, boardPanel.Bottom)
        statusLabel.Font = New Font("Arial", 14, FontStyle.Bold)
        statusLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(statusLabel)

        ' Create score label
        scoreLabel = New Label()
        scoreLabel.Size = New Size(300, 30)
        scoreLabel.Location = New Point(Me.Width \ 2 - 150, statusLabel.Bottom)
        scoreLabel.Font = New Font("Arial", 11)
        scoreLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(scoreLabel)

        ' Create moves counter
        movesLabel = New Label()
        movesLabel.Size = New Size(300, 30)
        ' The -10 pulls the moves line up so it sits closer to the score line.
        movesLabel.Location = New Point(Me.Width \ 2 - 150, scoreLabel.Bottom - 10)
        movesLabel.Font = New Font("Arial", 10)
        movesLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(movesLabel)

        restartButton = New Button()
        restartButton.Text = "Restart Game"
        restartButton.Size = New Size(140, 40)
        restartButton.Location = New Point(Me.Width \ 2 - 150, movesLabel.Bottom)
        restartButton.Font = New Font("Arial", 10, FontStyle.Bold)
        restartButton.BackColor = Color.LightGray
        restartButton.FlatStyle = FlatStyle.Flat
        AddHandler restartButton.Click, AddressOf RestartButton_Click
        Me.Controls.Add(restartButton)

        newGameButton = New Button()
        newGameButton.Text = "New Game"
        newGameButton.Size = New Size(140, 40)
        newGameButton.Location = New Point(Me.Width \ 2 + 10, movesLabel.Bottom)
        newGameButton.Font = New Font("Arial", 10, FontStyle.Bold)
        newGameButton.BackColor = Color.LightGreen
        newGameButton.FlatStyle = FlatStyle.Flat
        AddHandler newGameButton.Click, AddressOf NewGameButton_Click
        Me.Controls.Add(newGameButton)

        ' This call is safe here because scoreLabel and movesLabel were created just above.
        UpdateScoreDisplay()
    End Sub
    ''' <summary>
    ''' Each member matches one SystemSounds entry in PlaySystemSound.
    ''' </summary>
    Private Enum SystemSoundType
        Drop
        Win
        Draw
    End Enum
    ''' <summary>
    ''' Redraws every cell from gameBoard each time, then draws the falling disc on top. No drawing
    ''' persists between paints.
    ''' </summary>
    Private Sub BoardPanel_Paint(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' Draw board background with gradient
        Using brush As New LinearGradientBrush(
            New Point(0, 0),
            New Point(boardPanel.Width, boardPanel.Height),
            BOARD_COLOR,
            Color.FromArgb(0, 0, 180))
            ' The 5-pixel offset leaves a border of the panel's darker BackColor visible around
            ' the gradient.
            g.FillRectangle(brush, 5, 5, CELL_SIZE * COLS, CELL_SIZE * ROWS)
        End Using

        ' Draw all cells and discs
        For row As Integer = 0 To ROWS - 1
            For col As Integer = 0 To COLS - 1
                Dim discColor As Color = EMPTY_CELL_COLOR
                Dim borderColor As Color = Color.Gray
                ' The last placed disc gets a green ring, which is also how a winning move is
                ' shown.
                Dim isHighlighted As Boolean = (row = lastMoveRow AndAlso col = lastMoveCol)

                ' Determine cell color
                Select Case gameBoard(row, col)
                    Case 1
                        discColor = PLAYER1_COLOR
                        borderColor = Color.DarkRed
                    Case 2
                        discColor = PLAYER2_COLOR
                        borderColor = Color.DarkGoldenrod
                End Select

                ' Each disc is a 60-pixel circle set 10 pixels inside its cell. For example,
                ' column 3, row 2 gives the rectangle (250, 170, 60, 60).
                Dim rect As New Rectangle(col * CELL_SIZE + 10, row * CELL_SIZE + 10, CELL_SIZE - 20, CELL_SIZE - 20)

                ' Draw disc shadow
                If gameBoard(row, col) <> 0 Then
                    Using shadowBrush As New SolidBrush(Color.FromArgb(50, 0, 0, 0))
                        ' The shadow is drawn first and offset 3 pixels, so the disc covers most
                        ' of it and only a lower-right crescent shows.
                        g.FillEllipse(shadowBrush, rect.X + 3, rect.Y + 3, rect.Width, rect.Height)
                    End Using
                End If

                ' Draw disc
                Using brush As New SolidBrush(discColor)
                    g.FillEllipse(brush, rect)
                End Using

                ' Draw disc border
                Using pen As New Pen(borderColor, 2)
                    g.DrawEllipse(pen, rect)
                End Using

                ' Draw highlight for last move
                If isHighlighted Then
                    Using pen As New Pen(HIGHLIGHT_COLOR, 3)
                        g.DrawEllipse(pen, rect)
                    End Using
                End If

                ' Draw "shine" effect on disc
                If gameBoard(row, col) <> 0 Then
                    ' The shine is half the disc's size and inset by a quarter: a 30-pixel circle
                    ' 15 pixels in from the disc's corner.
                    Dim shineRect As New Rectangle(rect.X + rect.Width \ 4, rect.Y + rect.Height \ 4, rect.Width \ 2, rect.Height \ 2)
                    Using shineBrush As New SolidBrush(Color.FromArgb(100, 255, 255, 255))
                        g.FillEllipse(shineBrush, shineRect)
                    End Using
                End If
            Next
        Next

        ' Draw falling disc for animation
        If animatingDisc Then
            ' The disc starts at the top-row position (y = 10). Row r's cell top, r * 80 + 10, is
            ' reached at step r * 8.
            Dim y As Integer = 10 + animationStep * DROP_SPEED
            Dim discColor As Color = If(animationPlayer = 1, PLAYER1_COLOR, PLAYER2_COLOR)
            Dim rect As New Rectangle(animationCol * CELL_SIZE + 10, y, CELL_SIZE - 20, CELL_SIZE - 20)

            Using brush As New SolidBrush(discColor)
                g.FillEllipse(brush, rect)
            End Using

            Using pen As New Pen(Color.Black, 2)
                g.DrawEllipse(pen, rect)
            End Using
        End If
    End Sub

    Private Sub ColumnButton_MouseEnter(sender As Object, e As EventArgs)
        ' Hover colours are skipped during a fall or after the game ends. MouseLeave has no guard,
        ' so it always restores white.
        If gameOver OrElse animatingDisc Then Return

        Dim btn As Button = CType(sender, Button)

        ' Change color based on current player
        btn.BackColor = If(currentPlayer = 1, Color.FromArgb(255, 200, 200), Color.FromArgb(255, 255, 200))
        btn.FlatAppearance.BorderColor = If(currentPlayer = 1, PLAYER1_COLOR, PLAYER2_COLOR)
    End Sub

    Private Sub ColumnButton_MouseLeave(sender As Object, e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        btn.BackColor = Color.White
        btn.FlatAppearance.BorderColor = Color.DarkGray
    End Sub

    Private Sub ColumnButton_Click(sender As Object, e As EventArgs)
        ' Buttons stay enabled after a game ends, so this gameOver check is what stops further
        ' moves.
        If gameOver OrElse animatingDisc Then Return

        Dim col As Integer = CInt(CType(sender, Button).Tag)
        StartDiscDrop(col)
    End Sub

    ''' <summary>
    ''' Scans upward from the bottom row. Because discs always stack, the first empty cell found is
    ''' the landing cell.
    ''' </summary>
    Private Sub StartDiscDrop(col As Integer)
        ' Find the lowest empty row in the selected column
        For row As Integer = ROWS - 1 To 0 Step -1
            If gameBoard(row, col) = 0 Then
                ' Found an empty cell, start animation
                animatingDisc = True
                animationRow = row
                animationCol = col
                animationPlayer = currentPlayer
                animationStep = 0
                ' The turn is not taken yet. Only the animation fields change here, and the board
                ' is updated when the timer finishes.
                animationTimer.Start()

                ' Disable column buttons during animation
                For Each btn As Button In columnButtons
                    btn.Enabled = False
                Next

                ' Play drop sound
                PlaySound(dropSound)

                Return
            End If
        Next

        ' Column is full, show error message
        MessageBox.Show("This column is full! Choose another column.", "Invalid Move", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub AnimationTimer_Tick(sender As Object, e As EventArgs)
        ' Each tick moves the disc DROP_SPEED pixels down and repaints.
        animationStep += 1

        ' For row 5 the fall ends at step 40 (40 * 10 >= 400). For row 0 it ends on the first
        ' tick, because 10 >= 0.
        If animationStep * DROP_SPEED >= animationRow * CELL_SIZE Then
            ' Animation finished
            animationTimer.Stop()
            animatingDisc = False

            ' Update game state
            gameBoard(animationRow, animationCol) = animationPlayer
            lastMoveRow = animationRow
            lastMoveCol = animationCol
            movesCount += 1

            ' Re-enable column buttons
            For Each btn As Button In columnButtons
                btn.Enabled = True
            Next

            ' Redraw board
            boardPanel.Invalidate()

            ' Check game state after move
            ProcessMoveResult()
        Else
            ' Redraw falling disc
            boardPanel.Invalidate()
        End If
    End Sub

    Private Sub ProcessMoveResult()
        ' The win test comes before the board-full test, so a disc that both fills the board and
        ' makes four counts as a win.
        If CheckWin(lastMoveRow, lastMoveCol) Then
            ' Current player wins
            gameOver = True
            statusLabel.Text = $"Player {currentPlayer} wins!"
            statusLabel.ForeColor = If(currentPlayer = 1, PLAYER1_COLOR, PLAYER2_COLOR)

            If currentPlayer = 1 Then
                player1Wins += 1
            Else
                player2Wins += 1
            End If

            ' Play win sound
            PlaySound(winSound)

            ' Highlight winning cells
            HighlightWinningCells()

        ElseIf IsBoardFull() Then
            ' Board is full - draw
            gameOver = True
            statusLabel.Text = "It's a draw!"
            statusLabel.ForeColor = Color.DarkGray
            PlaySound(drawSound)
        Else
            ' Switch player
            currentPlayer = If(currentPlayer = 1, 2, 1)
            statusLabel.Text = $"Player {currentPlayer}'s turn"
            statusLabel.ForeColor = If(currentPlayer = 1, PLAYER1_COLOR, PLAYER2_COLOR)
        End If

        UpdateScoreDisplay()

        ' Highlight current player's label
        If Not gameOver Then
            ' Bold marks whose turn it is. After a game ends the fonts stay as they were for the
            ' final move.
            player1Label.Font = New Font("Arial", 12, If(currentPlayer = 1, FontStyle.Bold, FontStyle.Regular))
            player2Label.Font = New Font("Arial", 12, If(currentPlayer = 2, FontStyle.Bold, FontStyle.Regular))
        End If
    End Sub

    ''' <summary>
    ''' Checks only lines through the given cell, which is enough because any new four must include
    ''' the disc just placed.
    ''' </summary>
    Private Function CheckWin(row As Integer, col As Integer) As Boolean
        Dim player As Integer = gameBoard(row, col)
        If player = 0 Then Return False

        ' Check horizontal
        If CheckDirection(row, col, 0, 1) OrElse
           CheckDirection(row, col, 1, 0) OrElse    ' Vertical
           CheckDirection(row, col, 1, 1) OrElse    ' Diagonal
           CheckDirection(row, col, 1, -1) Then     ' Anti-diagonal
            Return True
        End If
        Return False
    End Function

    Private Function CheckDirection(row As Integer, col As Integer, deltaRow As Integer, deltaCol As Integer) As Boolean
        Dim player As Integer = gameBoard(row, col)
        ' Example: a player has discs in columns 1, 2 and 3 and drops one in column 4 of the same
        ' row. The positive scan stops at once and the negative scan adds 3, giving 4.
        Dim count As Integer = 1  ' Start with the just placed disc

        ' Check in positive direction
        For i As Integer = 1 To 3
            Dim r As Integer = row + i * deltaRow
            Dim c As Integer = col + i * deltaCol
            If r >= 0 AndAlso r < ROWS AndAlso c >= 0 AndAlso c < COLS AndAlso gameBoard(r, c) = player Then
                count += 1
            Else
                Exit For
            End If
        Next

        ' Check in negative direction
        For i As Integer = 1 To 3
            Dim r As Integer = row - i * deltaRow
            Dim c As Integer = col - i * deltaCol
            If r >= 0 AndAlso r < ROWS AndAlso c >= 0 AndAlso c < COLS AndAlso gameBoard(r, c) = player Then
                count += 1
            Else
                Exit For
            End If
        Next

        ' The check uses >= rather than =, because joining two runs can give up to 7 in a line.
        Return count >= 4
    End Function

    ''' <summary>
    ''' The green last-move ring drawn by Paint is the only win highlight, so repainting is all this
    ''' needs to do.
    ''' </summary>
    Private Sub HighlightWinningCells()
        ' Refresh the board, which shows the last move highlight
        boardPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Only row 0 is checked: discs stack from the bottom, so a column is full exactly when its top
    ''' cell is filled.
    ''' </summary>
    Private Function IsBoardFull() As Boolean
        For col As Integer = 0 To COLS - 1
            If gameBoard(0, col) = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Play returns without waiting for the sound to finish. Any playback exception is swallowed so
    ''' that sound never interrupts a move.
    ''' </summary>
    Private Sub PlaySound(soundPlayer As SoundPlayer)
        If soundPlayer IsNot Nothing Then
            Try
                soundPlayer.Play()
            Catch
                ' Ignore sound errors
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Called after each move and each reset, so the score and move count always match the current
    ''' fields.
    ''' </summary>
    Private Sub UpdateScoreDisplay()
        scoreLabel.Text = $"Score: Player 1 - {player1Wins} | Player 2 - {player2Wins}"
        movesLabel.Text = $"Moves: {movesCount}"
    End Sub

    Private Sub ResetGame()
        ' A disc still falling is dropped with the old board, and the columns open again.
        animationTimer.Stop()
        animatingDisc = False
        For Each btn As Button In columnButtons
            btn.Enabled = True
        Next
        ' The board is cleared after the timer stops, so no late tick can write the old falling
        ' disc into the new board.
        InitializeGame()
        currentPlayer = 1
        gameOver = False
        statusLabel.Text = "Player 1's turn"
        statusLabel.ForeColor = PLAYER1_COLOR
        player1Label.Font = New Font("Arial", 12, FontStyle.Bold)
        player2Label.Font = New Font("Arial", 12, FontStyle.Regular)
        boardPanel.Invalidate()
        UpdateScoreDisplay()
    End Sub

    Private Sub RestartButton_Click(sender As Object, e As EventArgs)
        ResetGame()
    End Sub

    ''' <summary>
    ''' A new game also zeroes the running score, while Restart keeps it.
    ''' </summary>
    Private Sub NewGameButton_Click(sender As Object, e As EventArgs)
        player1Wins = 0
        player2Wins = 0
        ResetGame()
    End Sub

    ''' <summary>
    ''' Releases the sound players that loaded, and the timer, before the base class handles
    ''' closing.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If dropSound IsNot Nothing Then dropSound.Dispose()
        If winSound IsNot Nothing Then winSound.Dispose()
        If drawSound IsNot Nothing Then drawSound.Dispose()
        animationTimer.Dispose()
        MyBase.OnFormClosing(e)
    End Sub

    ' Fallback to system sounds if no custom sound files are available.
    Private Sub PlaySystemSound(soundType As SystemSoundType)
        ' Each case plays a built-in Windows sound, so no wave file is needed.
        Select Case soundType
            Case SystemSoundType.Drop
                System.Media.SystemSounds.Asterisk.Play()
            Case SystemSoundType.Win
                System.Media.SystemSounds.Exclamation.Play()
            Case SystemSoundType.Draw
                System.Media.SystemSounds.Beep.Play()
        End Select
    End Sub

End Class
