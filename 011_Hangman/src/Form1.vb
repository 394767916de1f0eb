' A Windows Forms hangman game. The constructor picks a word, builds the drawing coordinates,
' creates the controls and fixes the window. Every guess, whether from a letter button, the Enter
' key in the text box or the Guess button, is routed through ProcessGuess. ProcessGuess updates
' the shared state (guessedLetters, incorrectGuesses and the gameWon/gameLost flags) and then
' refreshes the labels, buttons and drawing. The hangman panel's Paint handler reads
' incorrectGuesses to decide how many body parts to show, so it must be invalidated whenever that
' count changes. New Game resets the state, rebuilds the letter buttons and repaints.
Imports System.Drawing.Drawing2D

Public Class Form1

    ' Game variables
    Private secretWord As String = "PROGRAMMING"
    Private guessedLetters As New List(Of Char)()
    Private incorrectGuesses As Integer = 0
    ''' <summary>
    ''' Holds -1 until InitializeHangmanParts derives the real limit from the part count.
    ''' </summary>
    Private maxIncorrectGuesses As Integer = -1
    Private gameWon As Boolean = False
    Private gameLost As Boolean = False

    ' Hangman drawing parts
    Private hangmanParts As New List(Of Point())()
    Private wordLabel As Label
    Private statusLabel As Label
    Private guessTextBox As TextBox
    Private guessButton As Button
    Private newGameButton As Button
    Private lettersPanel As Panel
    Private hangmanPanel As Panel
    Private usedLettersLabel As Label

    Public Sub New()
        ' Initialize game components
        InitializeGame()
        ' Must run before CreateControls, because CreateControls ends with UpdateDisplay, which
        ' shows maxIncorrectGuesses; in the other order the status would read "/-1".
        InitializeHangmanParts()
        CreateControls()
        SetupLayout()

        ' Set form properties
        Me.Text = "Hangman Game"
        Me.Size = New Size(800, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub InitializeGame()
        ' A new word is drawn on every game, so the field initialiser value is replaced
        ' immediately.
        secretWord = GetRandomWord()
        guessedLetters.Clear()
        incorrectGuesses = 0
        gameWon = False
        gameLost = False
    End Sub

    Private Function GetRandomWord() As String
        Dim words As String() = {
            "PROGRAMMING", "VARIABLE", "FUNCTION", "ALGORITHM", "DATABASE",
            "INTERFACE", "COMPILER", "DEBUGGING", "SOFTWARE", "HARDWARE",
            "NETWORK", "SECURITY"
        }
        Dim random As New Random()
        ' Next's upper bound is exclusive, so the index ranges over 0 to 11 and covers every word.
        Return words(random.Next(0, words.Length))
    End Function

    Private Sub InitializeHangmanParts()
        hangmanParts.Clear()

        ' Gallows structure
        hangmanParts.Add(New Point() {New Point(50, 250), New Point(150, 250)}) ' Base
        hangmanParts.Add(New Point() {New Point(100, 250), New Point(100, 50)}) ' Vertical pole
        hangmanParts.Add(New Point() {New Point(100, 50), New Point(160, 50)}) ' Horizontal beam
        hangmanParts.Add(New Point() {New Point(160, 50), New Point(160, 80)}) ' Rope

        ' Hangman body parts
        hangmanParts.Add(New Point() {New Point(160, 80)}) ' Head (will draw as circle)
        hangmanParts.Add(New Point() {New Point(160, 110), New Point(160, 170)}) ' Body
        hangmanParts.Add(New Point() {New Point(160, 130), New Point(130, 150)}) ' Left arm
        hangmanParts.Add(New Point() {New Point(160, 130), New Point(190, 150)}) ' Right arm
        hangmanParts.Add(New Point() {New Point(160, 170), New Point(140, 210)}) ' Left leg
        hangmanParts.Add(New Point() {New Point(160, 170), New Point(180, 210)}) ' Right leg

        ' Ten parts minus the four gallows parts gives 6 misses allowed, one per body part.
        maxIncorrectGuesses = hangmanParts.Count - 4 ' Subtract gallows parts
    End Sub

    Private Sub CreateControls()
        ' Create main panel
        Dim mainPanel As New Panel() With {
            .Dock = DockStyle.Fill,
            .BackColor = Color.LightGray
        }

        ' Create hangman drawing panel
        hangmanPanel = New Panel() With {
            .Size = New Size(268, 284),
            .Location = New Point(20, 20),
            .BackColor = Color.White,
            .BorderStyle = BorderStyle.FixedSingle
        }
        ' Drawing happens only in this handler, so any state change that alters the figure needs
        ' hangmanPanel.Invalidate to show.
        AddHandler hangmanPanel.Paint, AddressOf HangmanPanel_Paint

        ' Create word label
        wordLabel = New Label() With {
            .Font = New Font("Courier New", 24, FontStyle.Bold),
            .AutoSize = False,
            .Size = New Size(448, 40),
            .Location = New Point(300, 30),
            .TextAlign = ContentAlignment.MiddleCenter
        }

        ' Create status label
        statusLabel = New Label() With {
            .Font = New Font("Arial", 12, FontStyle.Regular),
            .AutoSize = False,
            .Size = New Size(448, 30),
            .Location = New Point(300, 80),
            .TextAlign = ContentAlignment.MiddleCenter
        }

        ' Create used letters label
        usedLettersLabel = New Label() With {
            .Font = New Font("Arial", 11, FontStyle.Bold),
            .AutoSize = False,
            .Size = New Size(448, 30),
            .Location = New Point(300, 120),
            .TextAlign = ContentAlignment.MiddleCenter,
            .ForeColor = Color.DarkRed
        }

        ' Create letters panel
        lettersPanel = New Panel() With {
            .Size = New Size(448, 120),
            .Location = New Point(300, 160),
            .BackColor = Color.LightBlue
        }

        ' Create letter buttons
        CreateLetterButtons()

        ' Create guess textbox
        guessTextBox = New TextBox() With {
            .Size = New Size(100, 30),
            .Location = New Point(300, 290),
            .MaxLength = 1,
            .CharacterCasing = CharacterCasing.Upper
        }
        ' Lets Enter submit a guess without clicking the button.
        AddHandler guessTextBox.KeyPress, AddressOf GuessTextBox_KeyPress

        ' Create guess button
        guessButton = New Button() With {
            .Text = "Guess Letter",
            .Size = New Size(100, 30),
            .Location = New Point(410, 290)
        }
        AddHandler guessButton.Click, AddressOf GuessButton_Click

        ' Create new game button
        newGameButton = New Button() With {
            .Text = "New Game",
            .Size = New Size(100, 30),
            .Location = New Point(520, 290)
        }
        AddHandler newGameButton.Click, AddressOf NewGameButton_Click

        ' Add controls to main panel
        mainPanel.Controls.AddRange(New Control() {
            hangmanPanel, wordLabel, statusLabel, usedLettersLabel,
            lettersPanel, guessTextBox, guessButton, newGameButton
        })

        Me.Controls.Add(mainPanel)

        ' Safe here because every label and the letter buttons already exist, and
        ' maxIncorrectGuesses has been set.
        UpdateDisplay()
    End Sub

    Private Sub SetupLayout()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub

    Private Sub CreateLetterButtons()
        ' New Game calls this again, so the old buttons are removed first to avoid stacking a
        ' second set. They are disposed, so their handles are released.
        For Each btn As Control In lettersPanel.Controls.Cast(Of Control)().ToList()
            btn.Dispose()
        Next
        lettersPanel.Controls.Clear()

        ' Buttons advance 35 px each (30 wide plus 5 spacing) and wrap when the next one would
        ' pass the 448 px panel width. After 12 buttons x is 430, and 430+30 > 448, so the rows
        ' hold 12, 12 and 2 buttons at y 10, 45 and 80, which fits the 120 px panel.
        Dim letters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim buttonSize As New Size(30, 30)
        Dim spacing As Integer = 5
        Dim startX As Integer = 10
        Dim startY As Integer = 10

        Dim currentX As Integer = startX
        Dim currentY As Integer = startY

        For i As Integer = 0 To letters.Length - 1
            Dim letter As Char = letters(i)
            Dim button As New Button() With {
                .Text = letter.ToString(),
                .Size = buttonSize,
                .Location = New Point(currentX, currentY),
                .Tag = letter
            }

            ' The Char in Tag is what LetterButton_Click submits and what UpdateDisplay checks
            ' against guessedLetters.
            AddHandler button.Click, AddressOf LetterButton_Click
            lettersPanel.Controls.Add(button)

            currentX += buttonSize.Width + spacing

            If currentX + buttonSize.Width > lettersPanel.Width Then
                currentX = startX
                currentY += buttonSize.Height + spacing
            End If
        Next
    End Sub

    Private Sub HangmanPanel_Paint(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' Anti-aliasing smooths the diagonal limbs and the head circle.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Draw gallows
        For i As Integer = 0 To 3
            If hangmanParts.Count > i Then
                Dim points As Point() = hangmanParts(i)
                Using pen As New Pen(Color.Brown, 3)
                    If points.Length = 2 Then
                        g.DrawLine(pen, points(0), points(1))
                    End If
                End Using
            End If
        Next

        ' Draw hangman based on incorrect guesses
        For i As Integer = 4 To Math.Min(4 + incorrectGuesses - 1, hangmanParts.Count - 1)
            If hangmanParts.Count > i Then
                Dim points As Point() = hangmanParts(i)
                Using pen As New Pen(Color.Black, 3)
                    If points.Length = 1 Then
                        ' Draw head as circle
                        g.DrawEllipse(pen, points(0).X - 15, points(0).Y - 15, 30, 30)
                    ElseIf points.Length = 2 Then
                        ' Draw other parts as lines
                        g.DrawLine(pen, points(0), points(1))
                    End If
                End Using
            End If
        Next
    End Sub

    Private Sub GuessButton_Click(sender As Object, e As EventArgs)
        ProcessGuess()
    End Sub

    Private Sub LetterButton_Click(sender As Object, e As EventArgs)
        Dim button As Button = DirectCast(sender, Button)
        ' Copying the letter into the text box lets ProcessGuess validate it exactly like typed
        ' input.
        guessTextBox.Text = button.Tag.ToString()
        ProcessGuess()
    End Sub

    Private Sub GuessTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Setting Handled stops the Enter character from being processed further by the text box
        ' after the guess is made.
        If e.KeyChar = Chr(Keys.Return) Then
            ProcessGuess()
            e.Handled = True
        End If
    End Sub

    Private Sub ProcessGuess()
        ' Guesses are ignored after a win or loss, even if they arrive through the Enter key.
        If gameWon OrElse gameLost Then Exit Sub

        ' MaxLength already limits typing to one character, but pasted or whitespace input still
        ' passes through here, so trimming and the length check cover those cases.
        Dim guess As String = guessTextBox.Text.Trim().ToUpper()

        If String.IsNullOrEmpty(guess) OrElse guess.Length <> 1 Then
            MessageBox.Show("Please enter a single letter!", "Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim letter As Char = guess(0)

        ' Char.IsLetter also accepts non-ASCII letters; none appear in the word list, so such a
        ' guess is recorded as a miss.
        If Not Char.IsLetter(letter) Then
            MessageBox.Show("Please enter a valid letter!", "Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' A repeated letter costs nothing: it is rejected before being added or counted as a miss.
        If guessedLetters.Contains(letter) Then
            MessageBox.Show($"You already guessed '{letter}'!", "Already Guessed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            guessTextBox.Clear()
            Exit Sub
        End If

        guessedLetters.Add(letter)

        If secretWord.Contains(letter) Then
            ' Correct guess
            UpdateDisplay()
            ' Called after UpdateDisplay so the win message replaces the counter text rather than
            ' being overwritten by it.
            CheckWinCondition()
        Else
            ' Incorrect guess
            incorrectGuesses += 1
            UpdateDisplay()
            ' Repainting only on misses is enough, since the figure depends solely on
            ' incorrectGuesses.
            hangmanPanel.Invalidate()

            ' The game ends on the sixth miss, which is when the last body part (the right leg) is
            ' drawn.
            If incorrectGuesses >= maxIncorrectGuesses Then
                gameLost = True
                ' Set after UpdateDisplay so this message replaces the "Incorrect Guesses" text;
                ' the buttons are disabled here because UpdateDisplay ran while gameLost was still
                ' False.
                statusLabel.Text = $"Game Over! The word was: {secretWord}"
                statusLabel.ForeColor = Color.Red
                guessButton.Enabled = False
                guessTextBox.Enabled = False

                ' Disable all letter buttons
                For Each ctrl As Control In lettersPanel.Controls
                    If TypeOf ctrl Is Button Then
                        ctrl.Enabled = False
                    End If
                Next
            End If
        End If

        guessTextBox.Clear()
        guessTextBox.Focus()
    End Sub

    Private Sub CheckWinCondition()
        Dim allLettersGuessed As Boolean = True

        For Each letter In secretWord
            ' Spaces count as already revealed, so a multi-word entry could be won without
            ' guessing them.
            If letter <> " "c AndAlso Not guessedLetters.Contains(letter) Then
                allLettersGuessed = False
                Exit For
            End If
        Next

        If allLettersGuessed Then
            gameWon = True
            statusLabel.Text = "Congratulations! You won!"
            statusLabel.ForeColor = Color.Green
            guessButton.Enabled = False
            guessTextBox.Enabled = False

            ' Disable all letter buttons
            For Each ctrl As Control In lettersPanel.Controls
                If TypeOf ctrl Is Button Then
                    ctrl.Enabled = False
                End If
            Next
        End If
    End Sub

    Private Sub UpdateDisplay()
        ' Update word display
        Dim displayWord As String = ""
        For Each letter As Char In secretWord
            If letter = " "c Then
                ' A space renders as a wider gap so word boundaries stand out from the "_ "
                ' blanks.
                displayWord &= "   "
            ElseIf guessedLetters.Contains(letter) Then
                displayWord &= letter & " "
            Else
                displayWord &= "_ "
            End If
        Next

        wordLabel.Text = displayWord

        ' Update status
        statusLabel.Text = $"Incorrect Guesses: {incorrectGuesses}/{maxIncorrectGuesses}"

        ' Update used letters display
        If guessedLetters.Count > 0 Then
            usedLettersLabel.Text = "Used Letters: " & String.Join(", ", guessedLetters)
        Else
            usedLettersLabel.Text = "Used Letters: None"
        End If

        ' Update letter buttons (disable used letters)
        For Each ctrl As Control In lettersPanel.Controls
            If TypeOf ctrl Is Button Then
                Dim button As Button = DirectCast(ctrl, Button)
                ' Tag.ToString()(0) recovers the button's letter; a button is enabled only if its
                ' letter is unused and the game is still running.
                button.Enabled = Not guessedLetters.Contains(button.Tag.ToString()(0)) AndAlso Not gameWon AndAlso Not gameLost
            End If
        Next
    End Sub

    Private Sub NewGameButton_Click(sender As Object, e As EventArgs)
        ' Reset game
        InitializeGame()
        ' Rebuilding the parts also re-derives maxIncorrectGuesses before UpdateDisplay shows it.
        InitializeHangmanParts()
        ' Recreating the buttons gives a fresh, enabled set for the new game.
        CreateLetterButtons()

        ' Reset UI, including the win or loss colour of the status
        statusLabel.ResetForeColor()
        ' The win and loss paths disabled these controls, so they are re-enabled here.
        guessButton.Enabled = True
        guessTextBox.Enabled = True
        guessTextBox.Clear()
        UpdateDisplay()
        ' Clears the previous figure so only the gallows show.
        hangmanPanel.Invalidate()
        guessTextBox.Focus()
    End Sub

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Run blocks until the form closes, so the game lives entirely inside this call.
        Application.Run(New Form1())
    End Sub

End Class
