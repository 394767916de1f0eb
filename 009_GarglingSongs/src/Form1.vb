''' <summary>
''' A Windows Forms quiz game built entirely in code. The constructor fills a fixed song list and
''' builds the controls, then a one-second countdown runs while the player names each song from its
''' scrambled lyrics. Submitting or skipping shows a result panel and pauses the countdown; a short
''' one-shot timer then advances currentSongIndex and loads the next song. The game ends when the
''' index passes the last song or when timeLeft reaches zero, and EndGame replaces the panel's
''' contents with a summary and a Play Again button. PlayAgain resets score, index and time and
''' rebuilds the whole UI, so all game state lives in these form fields.
''' </summary>
Public Class Form1
    Private songs As New List(Of Song)()
    ''' <summary>
    ''' Index of the song on screen. It equals songs.Count only after the last song has been judged
    ''' or skipped, which LoadNextSong treats as the end of the game.
    ''' </summary>
    Private currentSongIndex As Integer = 0
    Private score As Integer = 0
    ''' <summary>
    ''' Seconds left for the whole game, shared across all songs and not reset between them.
    ''' </summary>
    Private timeLeft As Integer = 60
    ''' <summary>
    ''' Ticks on the UI thread, so its handler can update labels directly; it is stopped during each
    ''' result pause so the pause does not use up time.
    ''' </summary>
    Private timer As Timer

    ' UI Controls
    Private lblTitle As Label
    Private lblGargledLyrics As Label
    Private txtGuess As TextBox
    Private btnSubmit As Button
    Private btnSkip As Button
    Private lblScore As Label
    Private lblTime As Label
    Private lblResult As Label
    Private lblCorrectAnswer As Label
    Private pnlGame As Panel
    ''' <summary>
    ''' Its visibility also serves as a "song already judged" flag that SubmitGuess and SkipSong
    ''' check before acting.
    ''' </summary>
    Private pnlResult As Panel

    Public Sub New()
        Me.Text = "Gargling Songs Game"
        Me.Size = New Size(800, 650)
        Me.StartPosition = FormStartPosition.CenterScreen

        ' The songs must exist before InitializeGame runs, because it ends by calling
        ' LoadNextSong, which reads songs(0).
        InitializeSongs()
        InitializeGame()
    End Sub

    Private Sub InitializeSongs()
        ' Add songs with their lyrics, which get gargled
        songs.Add(New Song("Bohemian Rhapsody", "Queen", "Is this the real life? Is this just fantasy?"))
        songs.Add(New Song("Imagine", "John Lennon", "Imagine all the people living life in peace"))
        songs.Add(New Song("Billie Jean", "Michael Jackson", "Billie Jean is not my lover she's just a girl"))
        songs.Add(New Song("Like a Rolling Stone", "Bob Dylan", "How does it feel to be on your own with no direction home"))
        songs.Add(New Song("Smells Like Teen Spirit", "Nirvana", "Here we are now entertain us I feel stupid and contagious"))
        songs.Add(New Song("Yesterday", "The Beatles", "Yesterday all my troubles seemed so far away"))
    End Sub

    ''' <summary>
    ''' Called from both the constructor and PlayAgain, so each call creates a fresh panel, fresh
    ''' controls and a fresh timer rather than reusing the old ones.
    ''' </summary>
    Private Sub InitializeGame()
        pnlGame = New Panel()
        pnlGame.Dock = DockStyle.Fill
        pnlGame.BackColor = Color.LightBlue
        Me.Controls.Add(pnlGame)

        ' Title
        lblTitle = New Label()
        lblTitle.Text = "GARGLING SONGS GAME"
        lblTitle.Font = New Font("Arial", 24, FontStyle.Bold)
        lblTitle.ForeColor = Color.DarkBlue
        lblTitle.Size = New Size(600, 40)
        lblTitle.Location = New Point(100, 20)
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        pnlGame.Controls.Add(lblTitle)

        ' Score and Time
        lblScore = New Label()
        ' Reads the current fields, so a rebuild after PlayAgain shows the reset values.
        lblScore.Text = $"Score: {score}"
        lblScore.Font = New Font("Arial", 14, FontStyle.Bold)
        lblScore.ForeColor = Color.Green
        lblScore.Size = New Size(150, 30)
        lblScore.Location = New Point(20, 80)
        pnlGame.Controls.Add(lblScore)

        lblTime = New Label()
        lblTime.Text = $"Time: {timeLeft}s"
        lblTime.Font = New Font("Arial", 14, FontStyle.Bold)
        lblTime.ForeColor = Color.Red
        lblTime.Size = New Size(150, 30)
        lblTime.Location = New Point(650, 80)
        pnlGame.Controls.Add(lblTime)

        ' Gargled Lyrics
        lblGargledLyrics = New Label()
        lblGargledLyrics.Font = New Font("Arial", 16, FontStyle.Italic)
        lblGargledLyrics.ForeColor = Color.DarkRed
        lblGargledLyrics.Size = New Size(700, 100)
        lblGargledLyrics.Location = New Point(50, 150)
        lblGargledLyrics.TextAlign = ContentAlignment.MiddleCenter
        lblGargledLyrics.BorderStyle = BorderStyle.FixedSingle
        lblGargledLyrics.BackColor = Color.LightYellow
        pnlGame.Controls.Add(lblGargledLyrics)

        ' Input
        txtGuess = New TextBox()
        txtGuess.Font = New Font("Arial", 10)
        txtGuess.Size = New Size(400, 30)
        txtGuess.Location = New Point(200, 300)
        txtGuess.Text = "Enter your guess (Song Title or Artist)..."
        pnlGame.Controls.Add(txtGuess)

        ' Submit Button
        btnSubmit = New Button()
        btnSubmit.Text = "Submit Guess"
        btnSubmit.Font = New Font("Arial", 10, FontStyle.Bold)
        btnSubmit.Size = New Size(150, 40)
        btnSubmit.Location = New Point(300, 350)
        btnSubmit.BackColor = Color.LightGreen
        AddHandler btnSubmit.Click, AddressOf SubmitGuess
        pnlGame.Controls.Add(btnSubmit)

        ' Skip Button
        btnSkip = New Button()
        btnSkip.Text = "Skip Song"
        btnSkip.Font = New Font("Arial", 10)
        btnSkip.Size = New Size(150, 40)
        btnSkip.Location = New Point(300, 400)
        btnSkip.BackColor = Color.LightCoral
        AddHandler btnSkip.Click, AddressOf SkipSong
        pnlGame.Controls.Add(btnSkip)

        ' Result Panel
        pnlResult = New Panel()
        pnlResult.Size = New Size(600, 200)
        pnlResult.Location = New Point(100, 450)
        pnlResult.BackColor = Color.LightGray
        ' Hidden until a guess or skip is judged; LoadNextSong hides it again for the next song.
        pnlResult.Visible = False
        pnlGame.Controls.Add(pnlResult)

        lblResult = New Label()
        lblResult.Font = New Font("Arial", 16, FontStyle.Bold)
        lblResult.Size = New Size(580, 50)
        lblResult.Location = New Point(10, 20)
        lblResult.TextAlign = ContentAlignment.MiddleCenter
        pnlResult.Controls.Add(lblResult)

        lblCorrectAnswer = New Label()
        lblCorrectAnswer.Font = New Font("Arial", 10)
        lblCorrectAnswer.Size = New Size(580, 50)
        lblCorrectAnswer.Location = New Point(10, 80)
        lblCorrectAnswer.TextAlign = ContentAlignment.MiddleCenter
        pnlResult.Controls.Add(lblCorrectAnswer)

        ' Timer
        timer = New Timer()
        timer.Interval = 1000
        AddHandler timer.Tick, AddressOf TimerTick

        LoadNextSong()
        timer.Start()
    End Sub

    Private Sub LoadNextSong()
        ' The Else branch is how running out of songs ends the game.
        If currentSongIndex < songs.Count Then
            Dim currentSong = songs(currentSongIndex)
            ' Only the scrambled text is shown; the Lyrics property is never displayed.
            lblGargledLyrics.Text = $"GARGLED LYRICS: {currentSong.GargledLyrics}"
            txtGuess.Text = ""
            txtGuess.Focus()
            pnlResult.Visible = False
        Else
            EndGame()
        End If
    End Sub

    Private Sub SubmitGuess(sender As Object, e As EventArgs)
        ' After the last song the index equals songs.Count, and indexing songs would throw.
        If currentSongIndex >= songs.Count Then Exit Sub
        ' The result panel shows during the review pause, and its song has been judged already.
        If pnlResult.Visible Then Exit Sub

        ' Matching is a case-insensitive substring test: the guess is correct if it contains the
        ' whole title or the whole artist. For example, "i think it's queen" contains "queen" and
        ' scores, "quee" does not, and an empty guess never matches.
        Dim userGuess = txtGuess.Text.Trim().ToLower()
        Dim currentSong = songs(currentSongIndex)
        Dim correctTitle = currentSong.Title.ToLower()
        Dim correctArtist = currentSong.Artist.ToLower()

        ' Showing the panel now also blocks a second submit or a skip until LoadNextSong hides it
        ' after the delay.
        pnlResult.Visible = True

        If userGuess.Contains(correctTitle) OrElse userGuess.Contains(correctArtist) Then
            score += 10
            lblScore.Text = $"Score: {score}"
            lblResult.Text = "CORRECT! +10 points"
            lblResult.ForeColor = Color.Green
        Else
            lblResult.Text = "INCORRECT!"
            lblResult.ForeColor = Color.Red
        End If

        lblCorrectAnswer.Text = $"Correct answer: {currentSong.Title} by {currentSong.Artist}"

        ' Stopping the countdown keeps the two-second review from counting against timeLeft.
        timer.Stop()
        Dim delayTimer = New Timer()
        delayTimer.Interval = 2000
        ' This is a one-shot timer. It stops and disposes itself on its first tick, then moves on
        ' and resumes the countdown, unless the last song has passed and the game is over.
        AddHandler delayTimer.Tick, Sub()
                                        delayTimer.Stop()
                                        delayTimer.Dispose()
                                        currentSongIndex += 1
                                        LoadNextSong()
                                        If currentSongIndex < songs.Count Then timer.Start()
                                    End Sub
        delayTimer.Start()
    End Sub

    Private Sub SkipSong(sender As Object, e As EventArgs)
        ' Uses the same lock as SubmitGuess, so a skip during a review pause does nothing.
        If pnlResult.Visible Then Exit Sub
        Dim currentSong = songs(currentSongIndex)

        ' A skip scores nothing but still reveals the answer.
        pnlResult.Visible = True
        lblResult.Text = "SONG SKIPPED"
        lblResult.ForeColor = Color.Orange
        lblCorrectAnswer.Text = $"Correct answer: {currentSong.Title} by {currentSong.Artist}"

        timer.Stop()
        Dim skipTimer = New Timer()
        ' A shorter pause than the 2000 ms review after a guess.
        skipTimer.Interval = 1500
        AddHandler skipTimer.Tick, Sub()
                                       skipTimer.Stop()
                                       skipTimer.Dispose()
                                       ' This is the same advance-and-resume step as in
                                       ' SubmitGuess. A skipped song still raises
                                       ' currentSongIndex, so EndGame's "Songs Guessed" count
                                       ' includes skipped songs.
                                       currentSongIndex += 1
                                       LoadNextSong()
                                       If currentSongIndex < songs.Count Then timer.Start()
                                   End Sub
        skipTimer.Start()
    End Sub

    Private Sub TimerTick(sender As Object, e As EventArgs)
        ' Starting from 60, the game ends on the 60th tick, unless result pauses have stopped the
        ' timer in between.
        timeLeft -= 1
        lblTime.Text = $"Time: {timeLeft}s"

        If timeLeft <= 0 Then
            timer.Stop()
            EndGame()
        End If
    End Sub

    Private Sub EndGame()
        timer.Stop()
        ' Clearing the panel removes every game control, including the result panel and both
        ' buttons, so nothing from the finished round can be clicked.
        pnlGame.Controls.Clear()

        Dim lblGameOver As New Label()
        lblGameOver.Text = "GAME OVER!"
        lblGameOver.Font = New Font("Arial", 32, FontStyle.Bold)
        lblGameOver.ForeColor = Color.Red
        lblGameOver.Size = New Size(600, 50)
        lblGameOver.Location = New Point(100, 100)
        lblGameOver.TextAlign = ContentAlignment.MiddleCenter
        pnlGame.Controls.Add(lblGameOver)

        Dim lblFinalScore As New Label()
        lblFinalScore.Text = $"Final Score: {score}"
        lblFinalScore.Font = New Font("Arial", 24, FontStyle.Bold)
        lblFinalScore.ForeColor = Color.Blue
        lblFinalScore.Size = New Size(600, 40)
        lblFinalScore.Location = New Point(100, 180)
        lblFinalScore.TextAlign = ContentAlignment.MiddleCenter
        pnlGame.Controls.Add(lblFinalScore)

        Dim lblSongsGuessed As New Label()
        ' Counts songs passed, whether right, wrong or skipped. If time runs out during song 3,
        ' the song on screen is not counted, giving "2 of 6".
        lblSongsGuessed.Text = $"Songs Guessed: {currentSongIndex} of {songs.Count}"
        lblSongsGuessed.Font = New Font("Arial", 18)
        lblSongsGuessed.Size = New Size(600, 30)
        lblSongsGuessed.Location = New Point(100, 250)
        lblSongsGuessed.TextAlign = ContentAlignment.MiddleCenter
        pnlGame.Controls.Add(lblSongsGuessed)

        Dim btnPlayAgain As New Button()
        btnPlayAgain.Text = "Play Again"
        btnPlayAgain.Font = New Font("Arial", 10, FontStyle.Bold)
        btnPlayAgain.Size = New Size(150, 50)
        btnPlayAgain.Location = New Point(325, 320)
        btnPlayAgain.BackColor = Color.LightGreen
        AddHandler btnPlayAgain.Click, AddressOf PlayAgain
        pnlGame.Controls.Add(btnPlayAgain)
    End Sub

    Private Sub PlayAgain(sender As Object, e As EventArgs)
        ' Resets the fields before InitializeGame, which reads score and timeLeft into the new
        ' labels.
        score = 0
        currentSongIndex = 0
        timeLeft = 60

        ' InitializeGame docks a new panel to fill the form, so the old one must leave the form
        ' or it covers the new game.
        Me.Controls.Remove(pnlGame)
        InitializeGame()
    End Sub

    ''' <summary>
    ''' GargledLyrics is computed once in the constructor. PlayAgain does not rebuild the list, so
    ''' each song keeps the same scramble for the life of the form.
    ''' </summary>
    Private Class Song
        Public Property Title As String
        Public Property Artist As String
        Public Property Lyrics As String
        Public Property GargledLyrics As String

        Public Sub New(title As String, artist As String, lyrics As String)
            Me.Title = title
            Me.Artist = artist
            Me.Lyrics = lyrics
            Me.GargledLyrics = GargleLyrics(lyrics)
        End Sub

        ''' <summary>
        ''' Splits on single spaces and keeps words of three characters or fewer unchanged. Longer
        ''' words keep their first and last characters, and each middle character has about an even
        ''' chance of being shifted by -2 to +2 code units. For example, "life" has middle "if";
        ''' shifting 'i' by +1 gives "ljfe". Punctuation counts as part of a word, so in "life?" the
        ''' '?' stays last.
        ''' </summary>
        Private Function GargleLyrics(lyrics As String) As String
            Dim words = lyrics.Split(" "c)
            Dim gargled As New List(Of String)()
            Dim random As New Random()

            For Each word In words
                If word.Length <= 3 Then
                    gargled.Add(word)
                Else
                    Dim firstChar = word(0)
                    Dim lastChar = word(word.Length - 1)
                    Dim middle = word.Substring(1, word.Length - 2)
                    Dim middleChars = middle.ToCharArray()

                    ' Scramble the middle
                    For i As Integer = 0 To middleChars.Length - 1
                        ' Next(-2, 3) excludes 3 and can return 0, so a chosen character may stay
                        ' unchanged.
                        If random.NextDouble() > 0.5 Then
                            middleChars(i) = ChrW(AscW(middleChars(i)) + random.Next(-2, 3))
                        End If
                    Next

                    ' Reassembles the word with its original length, because only the middle
                    ' characters change.
                    Dim gargledWord = firstChar & New String(middleChars) & lastChar
                    gargled.Add(gargledWord)
                End If
            Next

            ' Rejoins with single spaces, so the word count and spacing match the original lyrics.
            Return String.Join(" ", gargled)
        End Function
    End Class

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread; Main builds the form and
    ''' runs its message loop until it closes.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Class
