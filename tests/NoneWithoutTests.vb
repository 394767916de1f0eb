Imports Xunit

Public Class NoneWithoutTests
    Inherits FormTest

    Private ReadOnly form As NoneWithout.Form1 = Show(New NoneWithout.Form1())

    Private Function Tile(row As Integer, col As Integer) As Button
        ' The tile array is indexed as (row, column).
        Return CType(GetField(form, "tiles"), Button(,))(row, col)
    End Function

    Private Function Selected() As List(Of Point)
        Return CType(GetField(form, "selectedTiles"), List(Of Point))
    End Function

    Private Function Score() As String
        Return CType(GetField(form, "lblScore"), Label).Text
    End Function

    <Fact>
    Public Sub TheGridSizeBoxStartsANewGameOfThatSize()
        ' Tiles are direct children of the form and tagged with their Point, which tells them
        ' apart from the other buttons; 36 is the six-by-six board.
        Assert.Equal(36, form.Controls.OfType(Of Button)().Count(Function(b) TypeOf b.Tag Is Point))
        ' Picking the first size rebuilds the board; the count of 16 also shows the old tiles were
        ' removed from the form.
        CType(GetField(form, "cmbGridSize"), ComboBox).SelectedIndex = 0
        Assert.Equal(16, form.Controls.OfType(Of Button)().Count(Function(b) TypeOf b.Tag Is Point))
        Assert.Equal(New Point(3, 3), Tile(3, 3).Tag)
    End Sub

    <Fact>
    Public Sub AConnectedSelectionScoresAndClearsItsTiles()
        ' A single tile is only a pick, not a move, so no message appears yet.
        Tile(0, 0).PerformClick()
        Assert.Empty(Messages)
        Tile(1, 0).PerformClick()
        ' Two touching tiles in one column form a connected pair; the test expects 20 points for
        ' it.
        Assert.Equal({"Good job! +20 points"}, Messages)
        Assert.Equal("Score: 20", Score())
        ' Scored tiles are hidden rather than removed, and the selection list is emptied.
        Assert.False(Tile(0, 0).Visible)
        Assert.False(Tile(1, 0).Visible)
        Assert.Empty(Selected())
    End Sub

    <Fact>
    Public Sub AnUnconnectedSelectionStaysSelectedAndAClickDeselects()
        ' (0,0) and (2,2) do not touch, so both stay picked; (4,4) is clicked twice, which picks
        ' and then drops it.
        Tile(0, 0).PerformClick()
        Tile(2, 2).PerformClick()
        Tile(4, 4).PerformClick()
        Tile(4, 4).PerformClick()
        Assert.Equal({New Point(0, 0), New Point(2, 2)}, Selected())
        ' A picked tile shows a Flat style and returns to Standard when dropped.
        Assert.Equal(FlatStyle.Flat, Tile(2, 2).FlatStyle)
        Assert.Equal(FlatStyle.Standard, Tile(4, 4).FlatStyle)
        Assert.Equal("Score: 0", Score())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub HoveringPickingAndDeselectingBringATileBackToItsOwnColour()
        ' The tints are added and taken off again, so a tile whose channels stay below the 255 cap is used.
        Dim t = CType(GetField(form, "tiles"), Button(,)).Cast(Of Button)().First(Function(b) b.BackColor.R < 175)
        Dim plain = t.BackColor.ToArgb()
        ' The order enter, click, leave checks that leaving the mouse does not undo the picked
        ' tint.
        Invoke(t, "OnMouseEnter", EventArgs.Empty)
        t.PerformClick()
        Invoke(t, "OnMouseLeave", EventArgs.Empty)
        Dim picked = t.BackColor.ToArgb()
        Assert.NotEqual(plain, picked)
        ' A plain hover with no click must put the picked colour back exactly.
        Invoke(t, "OnMouseEnter", EventArgs.Empty)
        Invoke(t, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(picked, t.BackColor.ToArgb())
        Invoke(t, "OnMouseEnter", EventArgs.Empty)
        ' Dropping the pick must give back the tile's first colour, so tints are taken off the
        ' same way they were put on.
        t.PerformClick()
        Invoke(t, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(plain, t.BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub ResetSelectionClearsThePicks()
        Tile(0, 0).PerformClick()
        Tile(2, 2).PerformClick()
        ' After the reset, (0,1) beside (0,0) is clicked alone; no score message shows that (0,0)
        ' is no longer picked.
        FindButton(form, "Reset Selection").PerformClick()
        Assert.Empty(Selected())
        Assert.Equal(FlatStyle.Standard, Tile(0, 0).FlatStyle)
        Tile(0, 1).PerformClick()
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub NewGameResetsTheScoreAndDealsANewBoard()
        ' The connected pair scores before New Game, so the reset to zero is observable.
        Tile(0, 0).PerformClick()
        Tile(0, 1).PerformClick()
        Dim oldTile = Tile(2, 2)
        FindButton(form, "New Game").PerformClick()
        Assert.Equal("Score: 0", Score())
        ' New Game creates new tile buttons rather than recolouring the old ones, and cleared
        ' tiles are visible again.
        Assert.NotSame(oldTile, Tile(2, 2))
        Assert.True(Tile(0, 0).Visible)
    End Sub
End Class
