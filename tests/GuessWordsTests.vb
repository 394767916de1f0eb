Imports Xunit

''' <summary>
''' Tests the word-building form. letterButtons hold the current word's letters, and answerButtons
''' are slots shown as "?" until filled. Clicking a letter hides it and fills the first empty slot,
''' and clicking a filled slot gives its letter back. Check Answer, Hint, Reset Word and New Word
''' are driven through PerformClick, and their feedback is read from Messages. The score starts at
''' 179, as the numbers below work out: +50 for a right word gives 229, and a hint costing 10 gives
''' 169.
''' </summary>
Public Class GuessWordsTests
    Inherits FormTest

    Private ReadOnly form As GuessWords.Form1 = Show(New GuessWords.Form1())

    Private Function Letters() As List(Of Button)
        Return CType(GetField(form, "letterButtons"), List(Of Button))
    End Function

    Private Function Slots() As IEnumerable(Of String)
        Return CType(GetField(form, "answerButtons"), List(Of Button)).Select(Function(b) b.Text)
    End Function

    Private Function Word() As String
        Return CStr(GetField(form, "currentWord"))
    End Function

    Private Sub Spell(text As String)
        For Each c In text
            ' The first visible button with the letter is used, so a repeated letter takes a
            ' different button each time.
            Letters().First(Function(b) b.Visible AndAlso b.Text = c).PerformClick()
        Next
    End Sub

    Private Function Shown(field As String) As String
        Return CType(GetField(form, field), Label).Text
    End Function

    <Fact>
    Public Sub NewWordDealsItsLettersScrambledWithAHint()
        FindButton(form, "New Word").PerformClick()
        Dim w = Word()
        ' Sorted, the tiles match the word's letters one for one.
        Assert.Equal(w.OrderBy(Function(c) c), Letters().SelectMany(Function(b) b.Text).OrderBy(Function(c) c))
        Assert.All(Slots(), Sub(s) Assert.Equal("?", s))
        Assert.Equal(w.Length, Slots().Count())
        Assert.Equal($"Word Hint: {w.Length} letters, starts with '{w(0)}', ends with '{w(w.Length - 1)}'", Shown("_lblWordHint"))
    End Sub

    <Fact>
    Public Sub LettersFillTheSlotsAndAFilledSlotGivesItsLetterBack()
        Dim first = Letters().Take(3).ToList()
        first.ForEach(Sub(b) b.PerformClick())
        ' The slots fill in click order.
        Assert.Equal(first.Select(Function(b) b.Text), Slots().Take(3))
        Assert.All(first, Sub(b) Assert.False(b.Visible))
        CType(GetField(form, "answerButtons"), List(Of Button))(0).PerformClick()
        Assert.True(first(0).Visible)
        ' Removing slot 0 moves the other letters left, leaving the second and third letters
        ' followed by "?".
        Assert.Equal({first(1).Text, first(2).Text, "?"}, Slots().Take(3))
        Letters()(3).PerformClick()
        ' The next letter goes to the first empty slot, the third.
        Assert.Equal(Letters()(3).Text, Slots()(2))
    End Sub

    <Fact>
    Public Sub CheckingAnIncompleteOrARightAnswer()
        FindButton(form, "Check Answer").PerformClick()
        ' Checking with empty slots only gives a message.
        Assert.Equal({"Please complete the word first!"}, Messages)
        Dim w = Word()
        Spell(w)
        FindButton(form, "Check Answer").PerformClick()
        Assert.Equal($"Correct! The word is '{w}'. +50 points!", Messages(1))
        ' The right word adds 50 (179 + 50 = 229), and the next word starts with empty slots.
        Assert.Equal("Score: 229", Shown("lblScore"))
        Assert.All(Slots(), Sub(s) Assert.Equal("?", s))
    End Sub

    <Fact>
    Public Sub AWrongAnswerCostsAnAttemptAndTheLastEndsTheGame()
        ' The first letter is moved to the end, so FORMS would become ORMSF.
        Dim w = Word(), wrong = w.Substring(1) & w(0)
        Spell(wrong)
        FindButton(form, "Check Answer").PerformClick()
        ' A wrong answer takes attempts from 3 to 2.
        Assert.Equal({"Incorrect! Attempts remaining: 2"}, Messages)
        Assert.Equal("Attempts: 2", Shown("lblAttempts"))
        ' With 1 attempt left, the next wrong check is the last.
        SetField(form, "attempts", 1)
        FindButton(form, "Check Answer").PerformClick()
        ' Wrong answers do not change the score, so the final score is still 179; the game then
        ' resets to 0 points and 3 attempts.
        Assert.Equal($"Game Over! The correct word was '{w}'. Final Score: 179", Messages(1))
        Assert.Equal(("Score: 0", "Attempts: 3"), (Shown("lblScore"), Shown("lblAttempts")))
    End Sub

    <Fact>
    Public Sub AHintCostsTenPointsAndNeedsThem()
        FindButton(form, "Hint (-10 pts)").PerformClick()
        ' The test expects WINDOWS and FORMS in one category and every other word in the other.
        Dim category = If({"WINDOWS", "FORMS"}.Contains(Word()), "Microsoft Technologies", "Programming/Development")
        Assert.Equal({$"The word is related to: {category}"}, Messages)
        ' 179 - 10 = 169.
        Assert.Equal("Score: 169", Shown("lblScore"))
        SetField(form, "score", 9)
        FindButton(form, "Hint (-10 pts)").PerformClick()
        Assert.Equal("Not enough points for a hint!", Messages(1))
        ' With 9 points the hint is refused and the score is left unchanged.
        Assert.Equal(9, GetField(form, "score"))
    End Sub

    <Fact>
    Public Sub ResetWordUndoesThePlacements()
        Letters()(0).PerformClick()
        Letters()(1).PerformClick()
        FindButton(form, "Reset Word").PerformClick()
        Assert.All(Letters(), Sub(b) Assert.True(b.Visible AndAlso b.Enabled))
        Assert.All(Slots(), Sub(s) Assert.Equal("?", s))
        Letters()(1).PerformClick()
        ' After the reset every slot is free, so the next letter fills slot 0.
        Assert.Equal(Letters()(1).Text, Slots()(0))
    End Sub
End Class
