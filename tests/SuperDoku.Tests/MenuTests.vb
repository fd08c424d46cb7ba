Imports System.IO
Imports SuperDoku

''' <summary>Leaving the window, and the items of the File, Tools and Options menus that change
''' the board as a whole.</summary>
Public Class MenuTests

    <Fact>
    Public Sub LeavingTheWindowKeepsTheSettingsAndWithSaveOnExitTheGridOfTheSlot()
        Dim board As Integer(,)
        Using form = Start()
            ' Start with fresh:=True deletes Settings.txt, so this is the default state of save on
            ' exit.
            Assert.True(form.mnuSaveOnExit.Checked)
            form.mnuBoldOriginalGame.PerformClick()
            ' Picking save slot 2 is stored in the settings: after the restart, Load Grid 2 comes
            ' up checked.
            form.mnuSaveAsGrid2.PerformClick()
            ChooseDigit(form, 6)
            ClickCell(form, Cells(form, False)(0))
            board = Snapshot(form)
            ' Deactivation is what writes the settings and, with save on exit on, the slot's grid.
            ' The board snapshot includes the 6 just placed.
            Raise(form, "OnDeactivate", EventArgs.Empty)
        End Using
        ' fresh:=False keeps Settings.txt and the Grid files that the previous form wrote.
        Using form = Start(fresh:=False)
            Assert.True(form.mnuBoldOriginalGame.Checked)
            Assert.True(form.mnuLoadGrid2.Checked)
            form.mnuLoadGrid2.PerformClick()
            Assert.Equal(board, form.myGrid.Board)

            form.mnuSaveOnExit.PerformClick()
            Assert.False(form.mySettings.saveOnExit)
            ' Grid2.txt is deleted first, so its absence after deactivation shows that nothing was
            ' written once save on exit was off.
            File.Delete(Path.Combine(Folder, "Grid2.txt"))
            Raise(form, "OnDeactivate", EventArgs.Empty)
            Assert.False(File.Exists(Path.Combine(Folder, "Grid2.txt")))
        End Using
        Using form = Start(fresh:=False)
            ' The unchecked save on exit was itself saved and read back on this start.
            Assert.False(form.mnuSaveOnExit.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Using form = Start()
            form.mnuExit.PerformClick()
            ' WaitFor pumps messages for up to five seconds until the form reports itself
            ' disposed.
            Assert.True(WaitFor(Function() form.IsDisposed, 5))
        End Using
    End Sub

    <Fact>
    Public Sub BoldItemsRestyleTheBoardAtOnce()
        Using form = Start()
            ' The test takes a given whose digit is not the selected one, so only the bold
            ' original game item can change how its tile looks.
            Dim given As Point = Cells(form, True).Find(Function(c) form.myGrid.Board(c.X, c.Y) <> form.selected)
            Dim plain As Color() = Tile(form, given)
            form.mnuBoldOriginalGame.PerformClick()
            Assert.True(form.mySettings.boldOriginalGame)
            Assert.NotEqual(plain, Tile(form, given))
            form.mnuBoldOriginalGame.PerformClick()
            Assert.Equal(plain, Tile(form, given))

            ' Choosing the given's own digit restyles its tile, because bold selected starts on.
            ' Turning that item off brings back the plain tile.
            ChooseDigit(form, form.myGrid.Board(given.X, given.Y))
            Assert.NotEqual(plain, Tile(form, given))
            form.mnuBoldSelected.PerformClick()
            Assert.False(form.mySettings.boldSelected)
            Assert.Equal(plain, Tile(form, given))
        End Using
    End Sub

    <Fact>
    Public Sub ClearPencilMarksRemovesEveryMark()
        Using form = Start()
            form.mnuAutoPencilMarks.PerformClick()
            ' The second click turns auto pencil marks off again, but the marks it wrote remain,
            ' which leaves clear pencil marks something to remove.
            form.mnuAutoPencilMarks.PerformClick()
            Assert.Contains(True, form.myGrid.PencilMarks.Cast(Of Boolean)())
            form.mnuClearPencilMarks.PerformClick()
            Assert.DoesNotContain(True, form.myGrid.PencilMarks.Cast(Of Boolean)())
        End Using
    End Sub

    <Fact>
    Public Sub ResetSudokuKeepsOnlyTheGivens()
        Using form = Start()
            Dim puzzle As Integer(,) = Snapshot(form)
            Dim empty As List(Of Point) = Cells(form, False)
            ChooseDigit(form, 1)
            ClickCell(form, empty(0))
            ' With Pencil pushed, the second empty square gets a mark for 1 instead of a value.
            form.Pencil.Pushed = True
            ClickCell(form, empty(1))
            form.mnuResetSudoku.PerformClick()
            Assert.Equal(puzzle, form.myGrid.Board)
            Assert.DoesNotContain(True, form.myGrid.PencilMarks.Cast(Of Boolean)())
            ' The 44 givens of the beginner puzzle are still fixed after the reset.
            Assert.Equal(44, Cells(form, True).Count)
        End Using
    End Sub

    <Fact>
    Public Sub APuzzleEnteredAfterClearSudokuAndBurnedIsSolvedBySolve()
        Using form = Start()
            Dim puzzle As Integer(,) = Snapshot(form)
            form.mnuSolveSudoku.PerformClick()
            ' Clearing after solving empties all 81 squares, givens included, and resets the
            ' solved flag.
            form.mnuClearSudoku.PerformClick()
            Assert.Equal(81, Cells(form, False).Count)
            Assert.False(form.myGrid.boardIsSolved)

            ' The puzzle goes back in digit by digit: each digit is chosen once and then every
            ' square that held it is clicked. These are user entries until the grid is burned.
            For digit As Integer = 1 To 9
                ChooseDigit(form, digit)
                For y As Integer = 0 To 8
                    For x As Integer = 0 To 8
                        If puzzle(x, y) = digit Then ClickCell(form, New Point(x, y))
                    Next
                Next
            Next
            ' Burning turns the current entries into givens, so the count of fixed squares is
            ' again 44.
            form.mnuBurnGridAsNewGame.PerformClick()
            Assert.Equal(44, Cells(form, True).Count)
            form.mnuSolveSudoku.PerformClick()
            ' IsSolution also checks that every burned given kept its digit.
            Assert.True(IsSolution(form.myGrid.Board, puzzle))
        End Using
    End Sub
End Class
