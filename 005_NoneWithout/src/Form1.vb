Imports System.Drawing.Drawing2D

Public Class Form1
    ' Game variables
    Private gridSize As Integer = 6
    Private tiles(,) As Button
    Private tileSize As Integer = 50
    Private tilePadding As Integer = 5
    ''' <summary>
    ''' This holds (row, col) positions in the order they were picked. The click handler never
    ''' adds the same position twice.
    ''' </summary>
    Private selectedTiles As New List(Of Point)
    Private random As New Random
    Private score As Integer = 0
    ' The tile that MouseEnter last gave the hover tint, which MouseLeave takes off again.
    Private hoveredTile As Button

    ' UI elements
    Private lblScore As Label
    Private btnReset As Button
    Private btnNewGame As Button
    Private cmbGridSize As ComboBox

    Public Sub New()
        ' Initialize form
        InitializeForm()

        ' Initialize controls
        InitializeControls()

        ' Initialize game
        InitializeGame()
    End Sub

    Private Sub InitializeForm()
        Me.Text = "None Without Game"
        Me.Size = New Size(600, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.LightGray
    End Sub

    Private Sub InitializeControls()
        ' Score label
        lblScore = New Label()
        lblScore.Text = "Score: 0"
        lblScore.Font = New Font("Arial", 12, FontStyle.Bold)
        lblScore.ForeColor = Color.DarkBlue
        lblScore.Location = New Point(20, 20)
        lblScore.AutoSize = True
        Me.Controls.Add(lblScore)

        ' Grid size label
        Dim lblGridSize As New Label()
        lblGridSize.Text = "Grid Size:"
        lblGridSize.Location = New Point(20, 50)
        lblGridSize.AutoSize = True
        Me.Controls.Add(lblGridSize)

        ' Grid size combo box
        cmbGridSize = New ComboBox()
        cmbGridSize.Items.AddRange(New Object() {"4x4", "5x5", "6x6", "7x7", "8x8"})
        cmbGridSize.SelectedIndex = 2 ' Default to 6x6
        cmbGridSize.Location = New Point(90, 50)
        cmbGridSize.Size = New Size(60, 25)
        ' The handler is attached only after the default index is set, so building the form
        ' does not start a game before InitializeGame has made any tiles.
        AddHandler cmbGridSize.SelectedIndexChanged, AddressOf GridSizeChanged
        Me.Controls.Add(cmbGridSize)

        ' Reset button
        btnReset = New Button()
        btnReset.Text = "Reset Selection"
        btnReset.Location = New Point(170, 50)
        btnReset.Size = New Size(120, 25)
        AddHandler btnReset.Click, Sub() ResetSelection()
        Me.Controls.Add(btnReset)

        ' New game button
        btnNewGame = New Button()
        btnNewGame.Text = "New Game"
        btnNewGame.Location = New Point(300, 50)
        btnNewGame.Size = New Size(100, 25)
        AddHandler btnNewGame.Click, Sub() NewGame()
        Me.Controls.Add(btnNewGame)
    End Sub

    Private Sub InitializeGame()
        ' Clear existing tiles if any
        If tiles IsNot Nothing Then
            For Each tile In tiles
                If tile IsNot Nothing Then
                    Me.Controls.Remove(tile)
                    tile.Dispose()
                End If
            Next
        End If

        ' Create new tiles array
        ReDim tiles(gridSize - 1, gridSize - 1)

        ' Calculate starting position
        Dim startX As Integer = (Me.ClientSize.Width - (gridSize * (tileSize + tilePadding))) \ 2
        ' This keeps the grid below the instructions that OnPaint draws at y 80 and 95.
        Dim startY As Integer = 120 ' Leave space for labels at top

        ' Create new tiles
        For row As Integer = 0 To gridSize - 1
            For col As Integer = 0 To gridSize - 1
                Dim newTile As New Button()
                newTile.Size = New Size(tileSize, tileSize)
                newTile.Location = New Point(startX + col * (tileSize + tilePadding), startY + row * (tileSize + tilePadding))
                ' X holds the row and Y the column, so every lookup is tiles(point.X,
                ' point.Y); swapping them breaks selection, clearing and the neighbour search.
                newTile.Tag = New Point(row, col)
                newTile.BackColor = GetRandomTileColor()
                newTile.Font = New Font("Arial", 8, FontStyle.Bold)
                newTile.Text = GetRandomSymbol()
                newTile.ForeColor = Color.White
                AddHandler newTile.Click, AddressOf Tile_Click
                AddHandler newTile.MouseEnter, AddressOf Tile_MouseEnter
                AddHandler newTile.MouseLeave, AddressOf Tile_MouseLeave

                tiles(row, col) = newTile
                Me.Controls.Add(newTile)
                newTile.BringToFront()
            Next
        Next
    End Sub

    Private Function GetRandomTileColor() As Color
        Dim colors() As Color = {
        Color.DarkRed, Color.DarkGreen, Color.DarkBlue,
        Color.DarkOrange, Color.Purple, Color.Teal
    }
        Return colors(random.Next(colors.Length))
    End Function

    Private Function GetRandomSymbol() As String
        Dim symbols() As String = {"★", "●", "◆", "▲", "■", "♥", "♣", "♦"}
        Return symbols(random.Next(symbols.Length))
    End Function

    Private Sub Tile_Click(sender As Object, e As EventArgs)
        Dim clickedTile As Button = DirectCast(sender, Button)
        Dim point As Point = DirectCast(clickedTile.Tag, Point)

        ' Toggle selection
        If selectedTiles.Contains(point) Then
            selectedTiles.Remove(point)
            clickedTile.BackColor = Color.FromArgb(Math.Max(clickedTile.BackColor.R - 50, 0),
                                                 Math.Max(clickedTile.BackColor.G - 50, 0),
                                                 Math.Max(clickedTile.BackColor.B - 50, 0))
            clickedTile.FlatStyle = FlatStyle.Standard
        Else
            selectedTiles.Add(point)
            ' Brightening by 50 marks a pick. ResetSelection and a second click take 50 off again.
            ' Channels are capped at 255.
            clickedTile.BackColor = Color.FromArgb(Math.Min(clickedTile.BackColor.R + 50, 255),
                                                 Math.Min(clickedTile.BackColor.G + 50, 255),
                                                 Math.Min(clickedTile.BackColor.B + 50, 255))
            clickedTile.FlatStyle = FlatStyle.Flat
            clickedTile.FlatAppearance.BorderColor = Color.Yellow
            clickedTile.FlatAppearance.BorderSize = 3
        End If

        CheckForCompletion()
    End Sub

    Private Sub Tile_MouseEnter(sender As Object, e As EventArgs)
        Dim tile As Button = DirectCast(sender, Button)
        If Not selectedTiles.Contains(DirectCast(tile.Tag, Point)) Then
            ' The hover tint is +30, and MouseLeave removes it. DarkRed (139,0,0) becomes
            ' (169,30,30) on enter and returns to (139,0,0) on leave.
            tile.BackColor = Color.FromArgb(Math.Min(tile.BackColor.R + 30, 255),
                                          Math.Min(tile.BackColor.G + 30, 255),
                                          Math.Min(tile.BackColor.B + 30, 255))
            hoveredTile = tile
        End If
    End Sub

    Private Sub Tile_MouseLeave(sender As Object, e As EventArgs)
        Dim tile As Button = DirectCast(sender, Button)

        ' Only the hover tint that MouseEnter gave this tile comes off. A tile already picked on
        ' entering got none, and a pick or unpick meanwhile keeps to its own 50.
        If tile Is hoveredTile Then
            hoveredTile = Nothing
            tile.BackColor = Color.FromArgb(Math.Max(tile.BackColor.R - 30, 0),
                                          Math.Max(tile.BackColor.G - 30, 0),
                                          Math.Max(tile.BackColor.B - 30, 0))
        End If
    End Sub

    ''' <summary>
    ''' This runs after every click, so a pick that does not yet join up stays selected and is
    ''' checked again on the next click. A single pick never scores.
    ''' </summary>
    Private Sub CheckForCompletion()
        If selectedTiles.Count < 2 Then Exit Sub

        ' Check if selected tiles form a complete group without any excluded tiles
        If IsValidGroup() Then
            ' Calculate points - more points for larger groups
            score += selectedTiles.Count * 10
            lblScore.Text = $"Score: {score}"

            ' Remember the group size for the message
            Dim groupSize As Integer = selectedTiles.Count

            ' Cleared tiles are hidden and disabled rather than removed. They stay in the
            ' tiles array until InitializeGame disposes them, and they can no longer be
            ' clicked.
            For Each point As Point In selectedTiles
                Dim tile As Button = tiles(point.X, point.Y)
                tile.Visible = False
                tile.Enabled = False
            Next

            selectedTiles.Clear()

            ' Show completion message
            MessageBox.Show($"Good job! +{groupSize * 10} points", "Group Completed",
                          MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ' Helper method to check if the selected tiles form a valid group
    Private Function IsValidGroup() As Boolean
        Dim visited As New HashSet(Of Point)
        Dim queue As New Queue(Of Point)

        ' Start from the first selected tile
        queue.Enqueue(selectedTiles(0))
        visited.Add(selectedTiles(0))

        While queue.Count > 0
            Dim current As Point = queue.Dequeue()

            ' Check adjacent tiles (up, down, left, right)
            Dim adjacentPoints As New List(Of Point) From {
            New Point(current.X - 1, current.Y), ' Up
            New Point(current.X + 1, current.Y), ' Down
            New Point(current.X, current.Y - 1), ' Left
            New Point(current.X, current.Y + 1)  ' Right
        }

            ' Process only valid unvisited adjacent points that are in the selection
            For Each adjPoint In adjacentPoints
                ' Neighbours off the grid never match, because the selection only ever holds
                ' grid positions. The Contains check on visited stops a tile from being queued
                ' twice.
                If selectedTiles.Contains(adjPoint) AndAlso Not visited.Contains(adjPoint) Then
                    visited.Add(adjPoint)
                    queue.Enqueue(adjPoint)
                End If
            Next
        End While

        ' Valid group only if we visited all selected tiles
        Return visited.Count = selectedTiles.Count
    End Function

    Private Sub ResetSelection()
        ' Clear visual selection
        For Each point As Point In selectedTiles
            Dim tile As Button = tiles(point.X, point.Y)
            tile.BackColor = Color.FromArgb(Math.Max(tile.BackColor.R - 50, 0),
                                          Math.Max(tile.BackColor.G - 50, 0),
                                          Math.Max(tile.BackColor.B - 50, 0))
            tile.FlatStyle = FlatStyle.Standard
        Next

        selectedTiles.Clear()
    End Sub

    Private Sub NewGame()
        score = 0
        lblScore.Text = "Score: 0"
        ' The picks are cleared before the grid is rebuilt, because the old positions would
        ' otherwise point at new tiles.
        selectedTiles.Clear()
        InitializeGame()
    End Sub

    Private Sub GridSizeChanged(sender As Object, e As EventArgs)
        ' The size is always the index plus 4. An index outside 0 to 4 leaves gridSize
        ' unchanged but still starts a new game.
        Select Case cmbGridSize.SelectedIndex
            Case 0 : gridSize = 4
            Case 1 : gridSize = 5
            Case 2 : gridSize = 6
            Case 3 : gridSize = 7
            Case 4 : gridSize = 8
        End Select

        NewGame() ' Start a new game with the new grid size
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Draw game title
        Using brush As New SolidBrush(Color.DarkBlue)
            Using font As New Font("Arial", 16, FontStyle.Bold)
                e.Graphics.DrawString("NONE WITHOUT", font, brush, New PointF(Me.ClientSize.Width \ 2 - 80, 10))
            End Using
        End Using

        ' Draw game instructions
        Using brush As New SolidBrush(Color.DarkSlateGray)
            Using font As New Font("Arial", 9, FontStyle.Regular)
                e.Graphics.DrawString("Select connected groups of tiles", font, brush, New PointF(20, 80))
                e.Graphics.DrawString("No tile should be isolated from the group", font, brush, New PointF(20, 95))
            End Using
        End Using
    End Sub

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub

End Class
