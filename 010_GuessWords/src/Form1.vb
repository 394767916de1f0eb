' A word-unscramble game whose whole interface is built in code on one Windows Forms form. The
' constructor lays out the fixed controls once. SetupGame then picks a random word, shuffles it,
' and rebuilds one letter button per scrambled character and one empty answer slot per target
' character. Clicking a letter writes it into the next free slot, tracked by currentAnswerIndex,
' and hides it; clicking a filled slot brings the letter back through the index stored in Tag and
' shifts the later slots left. Check compares the slots with the word and updates the shared score
' and attempts fields, which UpdateDisplay shows.
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Random.Next(0, Count) in SetupGame never returns Count, so the index stays in range; an
    ''' empty list would still throw at wordList(0).
    ''' </summary>
    Private wordList As New List(Of String) From {"PROGRAM", "COMPUTER", "VISUAL", "STUDIO", "WINDOWS", "FORMS"}
    Private currentWord As String = ""
    Private scrambledWord As String = ""
    ''' <summary>
    ''' A button's position in this list equals its index in scrambledWord and its Tag, which is how
    ''' AnswerButton_Click finds the letter to restore.
    ''' </summary>
    Private letterButtons As New List(Of Button)()
    ''' <summary>
    ''' Slots in left-to-right order; the first currentAnswerIndex of them are filled and the rest
    ''' show "?".
    ''' </summary>
    Private answerButtons As New List(Of Button)()
    ''' <summary>
    ''' Counts the filled slots and is also the index of the next slot to fill, so it stays within 0
    ''' to currentWord.Length.
    ''' </summary>
    Private currentAnswerIndex As Integer = 0

    ''' <summary>
    ''' A hint costs 10 only while score is at least 10, so hints never make it negative; a correct
    ''' answer adds 50 and ResetGame sets it to 0.
    ''' </summary>
    Private score As Integer = 179
    ''' <summary>
    ''' Only a complete but wrong answer lowers this; at 0 ResetGame sets it back to 3, and a
    ''' correct word leaves it unchanged.
    ''' </summary>
    Private attempts As Integer = 3

    ' Game components
    Private WithEvents lblWordHint As Label
    Private lblScore As Label
    Private lblAttempts As Label
    Private lblScrambled As Label
    Private lblAnswer As Label
    Private WithEvents btnNewGame As Button
    Private WithEvents btnHint As Button
    Private WithEvents btnCheck As Button
    Private WithEvents btnReset As Button
    Private pnlLetters As Panel
    Private pnlAnswer As Panel

    Public Sub New()
        ' Must run before SetupGame, which writes to lblScrambled, lblWordHint and both panels;
        ' these stay Nothing until InitializeForm creates them.
        InitializeForm()
        SetupGame()
    End Sub

    Private Sub InitializeForm()
        ' Form properties
        Me.Text = "Guess Words Game"
        Me.Size = New Size(800, 620)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.LightGray

        ' Title
        Dim lblTitle As New Label()
        lblTitle.Text = "GUESS WORDS GAME"
        lblTitle.Font = New Font("Arial", 24, FontStyle.Bold)
        lblTitle.ForeColor = Color.DarkBlue
        lblTitle.AutoSize = True
        lblTitle.Location = New Point(250, 20)
        Me.Controls.Add(lblTitle)

        ' Game info panel
        Dim pnlInfo As New Panel()
        pnlInfo.Size = New Size(750, 80)
        pnlInfo.Location = New Point(25, 70)
        pnlInfo.BackColor = Color.White
        pnlInfo.BorderStyle = BorderStyle.FixedSingle

        ' Score label
        lblScore = New Label()
        lblScore.Text = $"Score: {score}"
        lblScore.Font = New Font("Arial", 14, FontStyle.Bold)
        lblScore.ForeColor = Color.DarkGreen
        lblScore.AutoSize = True
        lblScore.Location = New Point(20, 25)
        pnlInfo.Controls.Add(lblScore)

        ' Attempts label
        lblAttempts = New Label()
        lblAttempts.Text = $"Attempts: {attempts}"
        lblAttempts.Font = New Font("Arial", 14, FontStyle.Bold)
        lblAttempts.ForeColor = Color.DarkRed
        lblAttempts.AutoSize = True
        lblAttempts.Location = New Point(200, 25)
        pnlInfo.Controls.Add(lblAttempts)

        ' Hint label
        lblWordHint = New Label()
        lblWordHint.Text = "Word Hint: "
        lblWordHint.Font = New Font("Arial", 10)
        lblWordHint.ForeColor = Color.DarkSlateGray
        lblWordHint.AutoSize = True
        lblWordHint.Location = New Point(400, 25)
        pnlInfo.Controls.Add(lblWordHint)
        Me.Controls.Add(pnlInfo)

        ' Scrambled word label
        lblScrambled = New Label()
        lblScrambled.Text = "Scrambled Word: "
        lblScrambled.Font = New Font("Arial", 16, FontStyle.Bold)
        lblScrambled.ForeColor = Color.Purple
        lblScrambled.AutoSize = True
        lblScrambled.Location = New Point(50, 170)
        Me.Controls.Add(lblScrambled)

        ' Letters panel
        pnlLetters = New Panel()
        ' Letter buttons sit at x = 20 + 60*i with width 50, so the 8-letter COMPUTER ends at 20 +
        ' 420 + 50 = 490, well inside the 700-pixel panel.
        pnlLetters.Size = New Size(700, 100)
        pnlLetters.Location = New Point(50, 200)
        pnlLetters.BackColor = Color.LightBlue
        pnlLetters.BorderStyle = BorderStyle.Fixed3D
        Me.Controls.Add(pnlLetters)

        ' Answer label
        lblAnswer = New Label()
        lblAnswer.Text = "Your Answer: "
        lblAnswer.Font = New Font("Arial", 16, FontStyle.Bold)
        lblAnswer.ForeColor = Color.DarkGreen
        lblAnswer.AutoSize = True
        lblAnswer.Location = New Point(50, 320)
        Me.Controls.Add(lblAnswer)

        ' Answer panel
        pnlAnswer = New Panel()
        pnlAnswer.Size = New Size(700, 100)
        pnlAnswer.Location = New Point(50, 350)
        pnlAnswer.BackColor = Color.LightYellow
        pnlAnswer.BorderStyle = BorderStyle.Fixed3D
        Me.Controls.Add(pnlAnswer)

        ' Button panel
        Dim pnlButtons As New Panel()
        pnlButtons.Size = New Size(700, 60)
        pnlButtons.Location = New Point(50, 470)
        pnlButtons.BackColor = Color.WhiteSmoke

        ' New Game button
        btnNewGame = New Button()
        btnNewGame.Text = "New Word"
        btnNewGame.Size = New Size(100, 40)
        btnNewGame.Location = New Point(50, 10)
        btnNewGame.Font = New Font("Arial", 10, FontStyle.Bold)
        btnNewGame.BackColor = Color.LightGreen
        pnlButtons.Controls.Add(btnNewGame)

        ' Hint button
        btnHint = New Button()
        btnHint.Text = "Hint (-10 pts)"
        btnHint.Size = New Size(100, 40)
        btnHint.Location = New Point(180, 10)
        btnHint.Font = New Font("Arial", 10, FontStyle.Bold)
        btnHint.BackColor = Color.LightGoldenrodYellow
        pnlButtons.Controls.Add(btnHint)

        ' Check button
        btnCheck = New Button()
        btnCheck.Text = "Check Answer"
        btnCheck.Size = New Size(120, 40)
        btnCheck.Location = New Point(310, 10)
        btnCheck.Font = New Font("Arial", 10, FontStyle.Bold)
        btnCheck.BackColor = Color.LightSkyBlue
        pnlButtons.Controls.Add(btnCheck)

        ' Reset button
        btnReset = New Button()
        btnReset.Text = "Reset Word"
        btnReset.Size = New Size(100, 40)
        btnReset.Location = New Point(460, 10)
        btnReset.Font = New Font("Arial", 10, FontStyle.Bold)
        btnReset.BackColor = Color.LightCoral
        pnlButtons.Controls.Add(btnReset)
        Me.Controls.Add(pnlButtons)

        ' Instructions
        Dim lblInstructions As New Label()
        lblInstructions.Text = "Instructions: Click on scrambled letters to build your answer. Click 'Check Answer' to verify."
        lblInstructions.Font = New Font("Arial", 10, FontStyle.Italic)
        lblInstructions.ForeColor = Color.DimGray
        lblInstructions.AutoSize = True
        lblInstructions.Location = New Point(50, 550)
        Me.Controls.Add(lblInstructions)
    End Sub

    Private Sub SetupGame()
        ' Get random word
        Dim rnd As New Random()
        ' With six words this yields 0 to 5, each equally likely.
        Dim wordIndex As Integer = rnd.Next(0, wordList.Count)
        currentWord = wordList(wordIndex)
        scrambledWord = ScrambleWord(currentWord)

        ' Update labels
        lblScrambled.Text = $"Scrambled Word: {scrambledWord}"
        lblWordHint.Text = $"Word Hint: {GetWordHint(currentWord)}"

        ' Clear previous buttons, disposing them and their fonts so their handles are released
        For Each btn In letterButtons.Concat(answerButtons)
            btn.Font.Dispose()
            btn.Dispose()
        Next
        pnlLetters.Controls.Clear()
        pnlAnswer.Controls.Clear()
        ' The lists are emptied after disposal so that no handler can reach a disposed button, and
        ' the index goes back to 0 because every new slot starts empty.
        letterButtons.Clear()
        answerButtons.Clear()
        currentAnswerIndex = 0

        ' Create letter buttons
        Dim xPos As Integer = 20
        For i As Integer = 0 To scrambledWord.Length - 1
            Dim btn As New Button()
            btn.Text = scrambledWord(i).ToString()
            ' Tag records the button's own index, e.g. for scrambled "MRGPOAR" the button showing
            ' "G" gets Tag 2.
            btn.Tag = i
            btn.Size = New Size(50, 50)
            btn.Location = New Point(xPos, 20)
            btn.Font = New Font("Arial", 16, FontStyle.Bold)
            btn.BackColor = Color.White
            btn.ForeColor = Color.Black
            ' AddHandler is used because these buttons are made at run time and are not WithEvents
            ' fields, so a Handles clause cannot reach them.
            AddHandler btn.Click, AddressOf LetterButton_Click
            letterButtons.Add(btn)
            pnlLetters.Controls.Add(btn)
            xPos += 60
        Next

        ' Create answer buttons (empty slots)
        xPos = 20
        ' A shuffle keeps the length, so there are as many slots as letter buttons; a slot's Tag
        ' starts as its position and is overwritten with a letter index when it is filled.
        For i As Integer = 0 To currentWord.Length - 1
            Dim btn As New Button()
            btn.Text = "?"
            btn.Tag = i
            btn.Size = New Size(50, 50)
            btn.Location = New Point(xPos, 20)
            btn.Font = New Font("Arial", 16, FontStyle.Bold)
            btn.BackColor = Color.LightGray
            btn.ForeColor = Color.DarkGray
            AddHandler btn.Click, AddressOf AnswerButton_Click
            answerButtons.Add(btn)
            pnlAnswer.Controls.Add(btn)
            xPos += 60
        Next

        UpdateDisplay()
    End Sub

    Private Function ScrambleWord(word As String) As String
        Dim chars() As Char = word.ToCharArray()
        Dim rnd As New Random()

        ' Fisher–Yates shuffle: each position i, from the end down to 1, swaps with a random j
        ' from 0 to i inclusive (hence i + 1 as the exclusive bound), giving every order equal
        ' odds, including the unchanged word; a word of length 0 or 1 is returned as is.
        For i As Integer = chars.Length - 1 To 1 Step -1
            Dim j As Integer = rnd.Next(0, i + 1)
            Dim temp As Char = chars(i)
            chars(i) = chars(j)
            chars(j) = temp
        Next

        Return New String(chars)
    End Function

    Private Function GetWordHint(word As String) As String
        ' For "FORMS" this gives "5 letters, starts with 'F', ends with 'S'"; an empty word would
        ' make word(0) throw.
        Return $"{word.Length} letters, starts with '{word(0)}', ends with '{word(word.Length - 1)}'"
    End Function

    Private Sub LetterButton_Click(sender As Object, e As EventArgs)
        ' Once every slot is full, further letter clicks are ignored and the letter stays visible.
        If currentAnswerIndex >= currentWord.Length Then Return

        Dim letterBtn As Button = DirectCast(sender, Button)
        Dim answerBtn As Button = answerButtons(currentAnswerIndex)

        ' Place letter in answer slot
        answerBtn.Text = letterBtn.Text
        answerBtn.BackColor = Color.White
        answerBtn.ForeColor = Color.Black
        ' The slot takes the letter button's index as its Tag so that clicking the slot later can
        ' find and restore that exact button.
        answerBtn.Tag = letterBtn.Tag

        ' Disable the used letter button
        letterBtn.Enabled = False
        ' The button is hidden rather than removed so that its index in letterButtons stays valid.
        letterBtn.Visible = False

        currentAnswerIndex += 1
    End Sub

    Private Sub AnswerButton_Click(sender As Object, e As EventArgs)
        Dim answerBtn As Button = DirectCast(sender, Button)

        ' The words contain only letters, so "?" can only mean an empty slot.
        If answerBtn.Text = "?" Then Return ' Empty slot

        Dim letterIndex As Integer = CInt(answerBtn.Tag)

        ' Return letter back to letters panel
        If letterIndex >= 0 AndAlso letterIndex < letterButtons.Count Then
            Dim letterBtn As Button = letterButtons(letterIndex)
            letterBtn.Enabled = True
            letterBtn.Visible = True

            ' Clear the answer slot
            answerBtn.Text = "?"
            answerBtn.BackColor = Color.LightGray
            answerBtn.ForeColor = Color.DarkGray

            ' Shift remaining letters in answer
            Dim startIndex As Integer = answerButtons.IndexOf(answerBtn)
            For i As Integer = startIndex + 1 To currentAnswerIndex - 1
                answerButtons(i - 1).Text = answerButtons(i).Text
                answerButtons(i - 1).Tag = answerButtons(i).Tag
                answerButtons(i - 1).BackColor = Color.White
                answerButtons(i - 1).ForeColor = Color.Black
            Next
            ' Emptying the last filled slot keeps the filled slots together at the front, which
            ' LetterButton_Click relies on when it writes at currentAnswerIndex.
            answerButtons(currentAnswerIndex - 1).Text = "?"
            answerButtons(currentAnswerIndex - 1).BackColor = Color.LightGray
            answerButtons(currentAnswerIndex - 1).ForeColor = Color.DarkGray

            currentAnswerIndex -= 1
        End If
    End Sub

    Private Sub btnNewGame_Click(sender As Object, e As EventArgs) Handles btnNewGame.Click
        SetupGame()
    End Sub

    Private Sub btnHint_Click(sender As Object, e As EventArgs) Handles btnHint.Click
        ' The 10 points are taken before the message box shows, and UpdateDisplay then shows the
        ' new score.
        If score >= 10 Then
            score -= 10
            MessageBox.Show($"The word is related to: {GetCategoryHint(currentWord)}", "Hint",
                          MessageBoxButtons.OK, MessageBoxIcon.Information)
            UpdateDisplay()
        Else
            MessageBox.Show("Not enough points for a hint!", "No Points",
                          MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Function GetCategoryHint(word As String) As String
        ' Simple category hints based on word
        Select Case word.ToUpper()
            Case "PROGRAM", "COMPUTER", "VISUAL", "STUDIO"
                Return "Programming/Development"
            Case "WINDOWS", "FORMS"
                Return "Microsoft Technologies"
            Case Else
                Return "General Vocabulary"
        End Select
    End Function

    Private Sub btnCheck_Click(sender As Object, e As EventArgs) Handles btnCheck.Click
        ' Build answer from answer buttons
        Dim userAnswer As String = ""
        For Each btn As Button In answerButtons
            If btn.Text <> "?" Then
                userAnswer &= btn.Text
            End If
        Next

        ' Check if answer is complete
        If userAnswer.Length <> currentWord.Length Then
            MessageBox.Show("Please complete the word first!", "Incomplete",
                          MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Check answer
        If userAnswer.ToUpper() = currentWord.ToUpper() Then
            score += 50
            MessageBox.Show($"Correct! The word is '{currentWord}'. +50 points!", "Success",
                          MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' A new word is dealt, but attempts carry over from the previous words.
            SetupGame() ' Start new word
        Else
            attempts -= 1
            If attempts <= 0 Then
                MessageBox.Show($"Game Over! The correct word was '{currentWord}'. Final Score: {score}",
                              "Game Over", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The message is shown before ResetGame, so the final score it reports is the
                ' score before it is set to 0.
                ResetGame()
            Else
                MessageBox.Show($"Incorrect! Attempts remaining: {attempts}", "Wrong Answer",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                UpdateDisplay()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts every letter back and empties every slot without touching score or attempts, so it is a
    ''' free undo for the current word.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ' Reset all letter buttons
        For Each btn As Button In letterButtons
            btn.Enabled = True
            btn.Visible = True
        Next

        ' Clear answer buttons
        For Each btn As Button In answerButtons
            btn.Text = "?"
            btn.BackColor = Color.LightGray
            btn.ForeColor = Color.DarkGray
        Next

        ' All slots are now "?", so the next letter goes to slot 0.
        currentAnswerIndex = 0
    End Sub

    Private Sub ResetGame()
        ' The score restarts at 0, not at the field's starting value.
        score = 0
        attempts = 3
        SetupGame()
    End Sub

    Private Sub UpdateDisplay()
        ' The labels change only when this runs, so any change to score or attempts needs a call
        ' here to show.
        lblScore.Text = $"Score: {score}"
        lblAttempts.Text = $"Attempts: {attempts}"
    End Sub

    Public Shared Sub Main()
        ' Both calls must come before any window is created, which is why they precede New
        ' Form1(); Application.Run then blocks until that form closes.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Class
