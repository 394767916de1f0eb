Imports Xunit

Public Class OneTwoHopTests
    Inherits FormTest

    Private ReadOnly form As OneTwoHop.Form1 = Show(New OneTwoHop.Form1())

    Private Function Tiles() As List(Of Button)
        Return CType(GetField(form, "buttons"), List(Of Button))
    End Function

    Private Function Status() As String
        Return CType(GetField(form, "lblStatus"), Label).Text
    End Function

    Private Function Tile(text As String) As Button
        ' First throws if no tile carries that text, such as before the game starts.
        Return Tiles().First(Function(b) b.Text = text)
    End Function

    <Fact>
    Public Sub StartDealsAllTwentyTilesAndShowsTheTime()
        FindButton(form, "Start Game").PerformClick()
        Dim area = CType(GetField(form, "pnlGameArea"), Panel)
        ' Twenty tiles are expected: sixteen numbers and four HOP tiles.
        Assert.Equal(20, area.Controls.Count)
        Assert.Equal(4, Tiles().Where(Function(b) b.Text = "HOP").Count())
        ' Number tiles keep their value in Tag; sorted, the tags must be exactly 1 through 16,
        ' each once.
        Assert.Equal(Enumerable.Range(1, 16), Tiles().Where(Function(b) b.Text <> "HOP").Select(Function(b) CInt(b.Tag)).OrderBy(Function(n) n))
        Assert.All(Tiles(), Sub(b) Assert.True(area.ClientRectangle.Contains(b.Bounds)))
        ' o IsNot b excludes each tile from its own overlap check, so this holds only if no two
        ' tiles share any area.
        Assert.All(Tiles(), Sub(b) Assert.False(Tiles().Any(Function(o) o IsNot b AndAlso o.Bounds.IntersectsWith(b.Bounds))))
        Assert.False(FindButton(form, "Start Game").Enabled)
        Assert.True(FindButton(form, "Reset").Enabled)
        Dim time = CType(GetField(form, "lblTime"), Label)
        ' PumpUntil gives up after ten seconds; the first change of the clock is expected to be to
        ' one second.
        PumpUntil(Function() time.Text <> "Time: 00:00")
        Assert.Equal("Time: 00:01", time.Text)
    End Sub

    <Fact>
    Public Sub ClickingOneToSixteenInOrderWins()
        FindButton(form, "Start Game").PerformClick()
        Tile("1").PerformClick()
        ' Each correct number is expected to add 10 points and to leave its tile green and
        ' disabled.
        Assert.Equal("Good! Next number is 2", Status())
        Assert.Equal("Score: 10", CType(GetField(form, "lblScore"), Label).Text)
        Assert.Equal(Color.LightGreen, Tile("1").BackColor)
        Assert.False(Tile("1").Enabled)
        For n = 2 To 16
            Tile(n.ToString()).PerformClick()
        Next
        ' Sixteen correct clicks at 10 points each give the final score of 160.
        Assert.StartsWith("Congratulations! You completed the game in ", Status())
        Assert.EndsWith(" with score: 160", Status())

        ' Start stays usable after a win, and starting again resets the score to 0.
        FindButton(form, "Start Game").PerformClick()
        Assert.Equal("Score: 0", CType(GetField(form, "lblScore"), Label).Text)
    End Sub

    <Fact>
    Public Sub AWrongNumberOrAHopTileEndsTheRound()
        FindButton(form, "Start Game").PerformClick()
        ' 5 is wrong while 1 is expected next, so the round ends at once and every tile is
        ' disabled.
        Tile("5").PerformClick()
        Assert.Equal("Wrong button! Game Over.", Status())
        Assert.All(Tiles(), Sub(b) Assert.False(b.Enabled))

        ' Reset is needed before Start can deal a second round.
        FindButton(form, "Reset").PerformClick()
        FindButton(form, "Start Game").PerformClick()
        Tile("HOP").PerformClick()
        Assert.Equal("You clicked HOP! Game Over.", Status())
        Assert.All(Tiles(), Sub(b) Assert.False(b.Enabled))
    End Sub

    <Fact>
    Public Sub ResetClearsTheBoardAndTheLabels()
        FindButton(form, "Start Game").PerformClick()
        ' Any tile other than "1" ends the round, whether it is a wrong number or a HOP tile;
        ' Reset must also clear a lost round.
        Tiles().First(Function(b) b.Text <> "1").PerformClick()
        FindButton(form, "Reset").PerformClick()
        ' Reset removes every tile from the panel and restores all three labels to their start
        ' texts.
        Assert.Empty(CType(GetField(form, "pnlGameArea"), Panel).Controls)
        Assert.Equal("Score: 0", CType(GetField(form, "lblScore"), Label).Text)
        Assert.Equal("Time: 00:00", CType(GetField(form, "lblTime"), Label).Text)
        Assert.Equal("Click Start to begin!", Status())
        Assert.True(FindButton(form, "Start Game").Enabled)
        Assert.False(FindButton(form, "Reset").Enabled)
    End Sub
End Class
