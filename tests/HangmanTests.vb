Imports Xunit

Public Class HangmanTests
    Inherits FormTest

    ''' <summary>
    ''' Each test gets a fresh form, because xUnit builds a new class instance per test, so the
    ''' secret word is drawn anew for every test and the tests derive their letters from it rather
    ''' than from a fixed word.
    ''' </summary>
    Private ReadOnly form As Hangman.Form1 = Show(New Hangman.Form1())

    Private Function Word() As String
        ' The secret word is read from the form's private field by reflection, since no control
        ' shows it before the round ends.
        Return CStr(GetField(form, "secretWord"))
    End Function

    Private Function Misses() As IEnumerable(Of Char)
        ' Yields the capital letters absent from the word, in alphabetical order and once each;
        ' with the word "CAT", Misses()(0) is "B" and Misses()(1) is "D".
        Return "ABCDEFGHIJKLMNOPQRSTUVWXYZ".Except(Word())
    End Function

    Private Function LetterButton(c As Char) As Button
        ' Single throws unless exactly one button in the letter panel carries that letter, so a
        ' missing or duplicated key fails the test here.
        Return CType(GetField(form, "lettersPanel"), Panel).Controls.OfType(Of Button)().Single(Function(b) b.Text = c)
    End Function

    Private Function Shown(field As String) As String
        Return CType(GetField(form, field), Control).Text
    End Function

    Private Sub Type(text As String)
        CType(GetField(form, "guessTextBox"), TextBox).Text = text
    End Sub

    Private Sub AssertRoundClosed()
        Assert.False(CType(GetField(form, "guessButton"), Button).Enabled)
        Assert.False(CType(GetField(form, "guessTextBox"), TextBox).Enabled)
        Assert.All(CType(GetField(form, "lettersPanel"), Panel).Controls.OfType(Of Button)(), Sub(b) Assert.False(b.Enabled))
    End Sub

    <Fact>
    Public Sub ARandomWordShowsAsBlanksUnderTheGallows()
        ' One "_ " pair per letter is expected, trailing space included; a four-letter word shows
        ' "_ _ _ _ ".
        Assert.Equal(String.Concat(Enumerable.Repeat("_ ", Word().Length)), Shown("wordLabel"))
        Assert.Equal("Incorrect Guesses: 0/6", Shown("statusLabel"))
        Dim panel = CType(GetField(form, "hangmanPanel"), Panel)
        ' The paint handler draws into an offscreen bitmap whose pixels start fully transparent,
        ' so any pixel the handler leaves untouched keeps alpha 0.
        Using picture As New Bitmap(panel.Width, panel.Height), g = Graphics.FromImage(picture)
            Invoke(form, "HangmanPanel_Paint", panel, New PaintEventArgs(g, panel.ClientRectangle))
            ' With no misses yet, the test expects the gallows colour at (100, 150) and nothing
            ' drawn at (160, 140), where no figure part is painted.
            Assert.Equal(Color.Brown.ToArgb(), picture.GetPixel(100, 150).ToArgb())
            Assert.Equal(0, picture.GetPixel(160, 140).A)
        End Using
    End Sub

    <Fact>
    Public Sub GuessingByButtonByTypingOrByEnter()
        ' The word's first letter is a guaranteed hit.
        Dim hit = Word()(0)
        LetterButton(hit).PerformClick()
        Assert.Equal(hit & " ", Shown("wordLabel").Substring(0, 2))
        Assert.False(LetterButton(hit).Enabled)
        ' A lowercase letter is typed on purpose: the test expects it to count as a guess just
        ' like the capital.
        Type(Misses()(0).ToString().ToLower())
        FindButton(form, "Guess Letter").PerformClick()
        Assert.Equal("Incorrect Guesses: 1/6", Shown("statusLabel"))
        Type(Misses()(1))
        Dim enter As New KeyPressEventArgs(ControlChars.Cr)
        ' Enter is sent through the text box's own protected OnKeyPress, so the form's KeyPress
        ' handler runs as it would for a real keystroke.
        Invoke(GetField(form, "guessTextBox"), "OnKeyPress", enter)
        Assert.True(enter.Handled)
        Assert.Equal("Incorrect Guesses: 2/6", Shown("statusLabel"))
        ' Used letters are expected in the order they were guessed, whether by button, by the
        ' Guess button or by Enter.
        Assert.Equal($"Used Letters: {hit}, {Misses()(0)}, {Misses()(1)}", Shown("usedLettersLabel"))
        ' Messages stays empty only if no message box was opened during the three guesses.
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ARepeatAnEmptyEntryOrANonLetterIsRefused()
        ' The button click uses up the miss, so typing the same letter next must be refused as a
        ' repeat.
        LetterButton(Misses()(0)).PerformClick()
        Type(Misses()(0))
        FindButton(form, "Guess Letter").PerformClick()
        Type("")
        FindButton(form, "Guess Letter").PerformClick()
        Type("7")
        FindButton(form, "Guess Letter").PerformClick()
        ' Each refusal opens one message box, collected in the order shown: repeat, then empty
        ' entry, then a digit.
        Assert.Equal({$"You already guessed '{Misses()(0)}'!", "Please enter a single letter!", "Please enter a valid letter!"}, Messages)
        ' Only the first click counted as a miss; none of the refused entries adds to the count.
        Assert.Equal("Incorrect Guesses: 1/6", Shown("statusLabel"))
    End Sub

    <Fact>
    Public Sub FindingEveryLetterWins()
        ' Distinct clicks each letter once, because a letter's button is disabled after its first
        ' guess.
        For Each c In Word().Distinct()
            LetterButton(c).PerformClick()
        Next
        Assert.Equal("Congratulations! You won!", Shown("statusLabel"))
        Assert.DoesNotContain("_", Shown("wordLabel"))
        AssertRoundClosed()
    End Sub

    <Fact>
    Public Sub TheSixthMissLoses()
        ' Five misses leave the round open at 5/6; the sixth miss, Misses()(5), ends it.
        For Each c In Misses().Take(5)
            LetterButton(c).PerformClick()
        Next
        Assert.Equal("Incorrect Guesses: 5/6", Shown("statusLabel"))
        LetterButton(Misses()(5)).PerformClick()
        Assert.Equal($"Game Over! The word was: {Word()}", Shown("statusLabel"))
        AssertRoundClosed()
    End Sub

    <Fact>
    Public Sub NewGameStartsOver()
        ' Six misses lose the round first, so New Game has to undo a closed round with every
        ' button disabled.
        For Each c In Misses().Take(6)
            LetterButton(c).PerformClick()
        Next
        FindButton(form, "New Game").PerformClick()
        Assert.Equal("Incorrect Guesses: 0/6", Shown("statusLabel"))
        Assert.Equal("Used Letters: None", Shown("usedLettersLabel"))
        ' Word() is read again after New Game, so the blanks are checked against the newly drawn
        ' word.
        Assert.Equal(String.Concat(Enumerable.Repeat("_ ", Word().Length)), Shown("wordLabel"))
        Assert.All(CType(GetField(form, "lettersPanel"), Panel).Controls.OfType(Of Button)(), Sub(b) Assert.True(b.Enabled))
        Assert.True(CType(GetField(form, "guessTextBox"), TextBox).Enabled)
    End Sub
End Class
