Imports Xunit

''' <summary>
''' Plays the song-guessing form. Each song's gargled lyrics show for currentSongIndex, and
''' TimerTick counts a 60-second clock down by one. A guess typed into txtGuess or a skip shows the
''' answer, pauses the clock and ignores further clicks. After a delay the form moves to the next
''' song, which the tests wait for by pumping messages. When the six songs or the time run out,
''' pnlGame is filled with a game-over summary, and Play Again must bring back a working game.
''' </summary>
Public Class GarglingSongsTests
    Inherits FormTest

    Private ReadOnly form As GarglingSongs.Form1 = Show(New GarglingSongs.Form1())

    Private Function LabelText(field As String) As String
        Return CType(GetField(form, field), Label).Text
    End Function

    Private Sub Guess(text As String)
        CType(GetField(form, "txtGuess"), TextBox).Text = text
        FindButton(form, "Submit Guess").PerformClick()
    End Sub

    Private Function SongIndex() As Integer
        Return CInt(GetField(form, "currentSongIndex"))
    End Function

    Private Function GameOverTexts() As List(Of String)
        ' The texts of pnlGame's children in order; at game over the tests expect exactly four.
        Return CType(GetField(form, "pnlGame"), Panel).Controls.Cast(Of Control)().Select(Function(c) c.Text).ToList()
    End Function

    <Fact>
    Public Sub ASongShowsGargledLyricsAndTheTimeCountsDown()
        Assert.StartsWith("GARGLED LYRICS: Is t", LabelText("lblGargledLyrics"))
        Assert.EndsWith("?", LabelText("lblGargledLyrics"))
        Assert.Equal("Time: 60s", LabelText("lblTime"))
        Assert.True(CType(GetField(form, "timer"), Timer).Enabled)
        ' One tick takes one second off the clock.
        Invoke(form, "TimerTick", Nothing, EventArgs.Empty)
        Assert.Equal("Time: 59s", LabelText("lblTime"))
    End Sub

    <Fact>
    Public Sub AGuessHoldingTheTitleOrTheArtistIsCorrect()
        ' Case and surrounding spaces are ignored when matching the title.
        Guess("  bohemian RHAPSODY ")
        Assert.Equal("CORRECT! +10 points", LabelText("lblResult"))
        Assert.Equal("Correct answer: Bohemian Rhapsody by Queen", LabelText("lblCorrectAnswer"))
        ' The clock stops while the answer is shown.
        Assert.False(CType(GetField(form, "timer"), Timer).Enabled)
        ' Clicks during the review pause change nothing.
        FindButton(form, "Submit Guess").PerformClick()
        FindButton(form, "Skip Song").PerformClick()
        Assert.Equal("CORRECT! +10 points", LabelText("lblResult"))
        Assert.Equal("Score: 10", LabelText("lblScore"))
        ' After 1500 of pumping the song has not changed, so the move to the next song waits
        ' longer than that.
        Pump(1500)
        Assert.Equal(0, SongIndex())
        ' The next song clears the result panel and restarts the clock.
        PumpUntil(Function() SongIndex() = 1)
        Assert.StartsWith("GARGLED LYRICS: I", LabelText("lblGargledLyrics"))
        Assert.False(CType(GetField(form, "pnlResult"), Panel).Visible)
        Assert.True(CType(GetField(form, "timer"), Timer).Enabled)
        ' A guess that only contains the artist's name among other words counts as correct.
        Guess("a john lennon song")
        Assert.Equal("CORRECT! +10 points", LabelText("lblResult"))
        Assert.Equal("Score: 20", LabelText("lblScore"))
        ' Waiting here lets the pending song switch finish inside this test.
        PumpUntil(Function() SongIndex() = 2)
    End Sub

    <Fact>
    Public Sub AnyOtherGuessIsIncorrect()
        ' Part of the title is not enough.
        Guess("Bohemian")
        Assert.Equal("INCORRECT!", LabelText("lblResult"))
        Assert.Equal("Correct answer: Bohemian Rhapsody by Queen", LabelText("lblCorrectAnswer"))
        Assert.Equal("Score: 0", LabelText("lblScore"))
        PumpUntil(Function() SongIndex() = 1)
        Assert.False(CType(GetField(form, "pnlResult"), Panel).Visible)
    End Sub

    <Fact>
    Public Sub SkipShowsTheAnswerThenTheNextSong()
        FindButton(form, "Skip Song").PerformClick()
        Assert.Equal("SONG SKIPPED", LabelText("lblResult"))
        Assert.Equal("Correct answer: Bohemian Rhapsody by Queen", LabelText("lblCorrectAnswer"))
        ' A skip waits for the same pause before the next song.
        Pump(1000)
        Assert.Equal(0, SongIndex())
        PumpUntil(Function() SongIndex() = 1)
        Assert.StartsWith("GARGLED LYRICS: I", LabelText("lblGargledLyrics"))
    End Sub

    <Fact>
    Public Sub TheGameEndsWhenTheSongsRunOut()
        ' Index 5 is the last of six songs, so skipping it ends the game.
        SetField(form, "currentSongIndex", 5)
        FindButton(form, "Skip Song").PerformClick()
        PumpUntil(Function() SongIndex() = 6)
        ' Songs Guessed shows 6 with a score of 0, so it counts songs gone through rather than
        ' right answers.
        Assert.Equal({"GAME OVER!", "Final Score: 0", "Songs Guessed: 6 of 6", "Play Again"}, GameOverTexts())
        Assert.False(CType(GetField(form, "timer"), Timer).Enabled)
    End Sub

    <Fact>
    Public Sub TheGameEndsWhenTheTimeRunsOut()
        ' The tick from 1 second ends the game early, with 0 of 6 songs.
        SetField(form, "timeLeft", 1)
        Invoke(form, "TimerTick", Nothing, EventArgs.Empty)
        Assert.Equal({"GAME OVER!", "Final Score: 0", "Songs Guessed: 0 of 6", "Play Again"}, GameOverTexts())
        Assert.False(CType(GetField(form, "timer"), Timer).Enabled)
    End Sub

    <Fact>
    Public Sub PlayAgainShowsANewPlayableGame()
        SetField(form, "timeLeft", 1)
        Invoke(form, "TimerTick", Nothing, EventArgs.Empty)
        FindButton(form, "Play Again").PerformClick()
        Dim panel = CType(GetField(form, "pnlGame"), Panel)
        ' After Play Again, pnlGame is the form's only child and covers the point (400,300).
        Assert.Same(panel, form.Controls.Cast(Of Control)().Single())
        Assert.Same(panel, form.GetChildAtPoint(New Point(400, 300)))
        Assert.Equal("Time: 60s", LabelText("lblTime"))
        Assert.StartsWith("GARGLED LYRICS: Is t", LabelText("lblGargledLyrics"))
        ' The artist alone is accepted.
        Guess("Queen")
        Assert.Equal("CORRECT! +10 points", LabelText("lblResult"))
        PumpUntil(Function() SongIndex() = 1)
    End Sub
End Class
