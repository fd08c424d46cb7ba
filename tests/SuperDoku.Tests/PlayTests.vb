Imports SuperDoku

''' <summary>The main window: starting, playing a square, the levels and the Tools menu.</summary>
Public Class PlayTests

    <Fact>
    Public Sub StartShowsABeginnerPuzzleInThePlainSkin()
        Using form = Start()
            Assert.True(form.mnuBeginner.Checked)
            Assert.Equal(0, form.myGrid.Level)
            Assert.Equal(44, Cells(form, True).Count)
            ' gamePath is a folder path that ends in the directory separator.
            Assert.True(form.gamePath.EndsWith(IO.Path.DirectorySeparatorChar))
            ' a skin that did not load leaves every tile blank
            Assert.NotEqual(0, form.mySquares.getSquare(1, 0).GetPixel(0, 0).ToArgb())
            ' a given not of the selected digit is drawn as its plain tile on one of the two backgrounds
            Dim given As Point = Cells(form, True).Find(Function(c) form.myGrid.Board(c.X, c.Y) <> form.selected)
            ' Tile reads the 25 by 25 pixels centred on the square, row by row.
            Dim drawn As Color() = Runner.Tile(form, given)
            ' At least one pixel is dark, so the tile is not just a plain background.
            Assert.Contains(drawn, Function(pixel) pixel.R < 100)
            ' The drawn tile must match the skin's tile for that digit pixel for pixel on one of
            ' the two backgrounds. n Mod 25 and n \ 25 walk the 625 pixels in the same row-by-row
            ' order that Tile collects them.
            Assert.True({0, 1}.Any(Function(background)
                                       Dim tile As Bitmap = form.mySquares.getSquare(form.myGrid.Board(given.X, given.Y), background)
                                       Return Enumerable.Range(0, 625).All(Function(n) tile.GetPixel(n Mod 25, n \ 25) = drawn(n))
                                   End Function))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingASquarePlacesTheChosenDigitAndClickingAgainClearsIt()
        Using form = Start()
            Dim cell As Point = Cells(form, False)(0)
            ChooseDigit(form, 5)
            ' A click at Pos(digit - 1), 12 on the digit bar selects that digit.
            Assert.Equal(5, form.selected)
            ClickCell(form, cell)
            Assert.Equal(5, form.myGrid.Board(cell.X, cell.Y))
            ' Clicking the same digit into the same square a second time empties it.
            ClickCell(form, cell)
            Assert.Equal(0, form.myGrid.Board(cell.X, cell.Y))

            Dim given As Point = Cells(form, True)(0)
            Dim value As Integer = form.myGrid.Board(given.X, given.Y)
            ' value Mod 9 + 1 always gives a different digit from 1 to 9, for example 9 gives 1
            ' and 4 gives 5. A given ignores the click.
            ChooseDigit(form, value Mod 9 + 1)
            ClickCell(form, given)
            Assert.Equal(value, form.myGrid.Board(given.X, given.Y))
        End Using
    End Sub

    <Fact>
    Public Sub PencilTogglesAMarkAndEraserClearsAValueOrTheMarks()
        Using form = Start()
            Dim cell As Point = Cells(form, False)(0)
            ChooseDigit(form, 4)
            form.Pencil.Pushed = True
            ClickCell(form, cell)
            ' Pencil marks are indexed by column, row and digit. The square's value stays 0.
            Assert.True(form.myGrid.PencilMarks(cell.X, cell.Y, 4))
            Assert.Equal(0, form.myGrid.Board(cell.X, cell.Y))
            ClickCell(form, cell)
            Assert.False(form.myGrid.PencilMarks(cell.X, cell.Y, 4))
            ' The third click sets mark 4 again, so the eraser has a mark to clear.
            ClickCell(form, cell)

            form.Pencil.Pushed = False
            form.Eraser.Pushed = True
            ClickCell(form, cell)
            ' On a square that holds only marks, the eraser clears the marks.
            Assert.False(form.myGrid.PencilMarks(cell.X, cell.Y, 4))

            form.Eraser.Pushed = False
            ' With both tools off, the click places 4 as a value, and the eraser then clears that
            ' value.
            ClickCell(form, cell)
            form.Eraser.Pushed = True
            ClickCell(form, cell)
            Assert.Equal(0, form.myGrid.Board(cell.X, cell.Y))
        End Using
    End Sub

    <Fact>
    Public Sub OnlyTheUnlockedLevelItemsAreEnabledAndEachStartsAPuzzleOfItsLevel()
        Using form = Start()
            Assert.True(form.mnuBeginner.Enabled)
            ' With no settings file, the highest level is 0, so only Beginner is unlocked.
            Assert.False(form.mnuEasy.Enabled)
        End Using
        ' highestLevel 7 unlocks all eight level items.
        Using form = Start(SettingsText(highestLevel:=7))
            Dim items As MenuItem() = {form.mnuBeginner, form.mnuEasy, form.mnuMild, form.mnuModerate,
                                       form.mnuDifficult, form.mnuHard, form.mnuHarder, form.mnuHardest}
            Dim givens As Integer = 81
            For level As Integer = 0 To 7
                items(level).PerformClick()
                Assert.Equal(level, form.myGrid.Level)
                Assert.True(items(level).Checked)
                ' Exactly one level item is checked after each click.
                Assert.Single(items, Function(item) item.Checked)
                ' each level of the puzzle book has fewer givens than the one before it
                Assert.InRange(Cells(form, True).Count, 17, givens)
                ' The next level must have no more givens than this one: after Beginner's 44, the
                ' next count must fall between 17 and 44.
                givens = Cells(form, True).Count
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SolveFillsTheBoardWithASolutionOfThePuzzle()
        Using form = Start()
            Dim puzzle As Integer(,) = Snapshot(form)
            form.mnuSolveSudoku.PerformClick()
            Assert.True(IsSolution(form.myGrid.Board, puzzle))
        End Using
    End Sub

    <Fact>
    Public Sub EveryPuzzleOfTheBookIsSolvedByTheProgramsSolver()
        Using form = Start()
            For level As Integer = 0 To 7
                For key As Integer = 1 To 15
                    ' Each level of the book has keys 1 to 15, and each gives an 81-character line
                    ' with "x" for an empty square.
                    Dim line As String = form.GetKeyVal(level, key)
                    Assert.Equal(81, line.Length)
                    ' Init_Solver resets the solver before each puzzle, so no candidates carry
                    ' over from the last one.
                    form.Init_Solver()
                    For n As Integer = 1 To 81
                        ' Each non-x character becomes its character code minus 71, passed to
                        ' DefGrid as a string. Squares are numbered 1 to 81 row by row.
                        If line(n - 1) <> "x"c Then form.DefGrid(n, CStr(AscW(line(n - 1)) - 71))
                    Next
                    ' On failure, the message names the level and the puzzle.
                    Assert.True(form.SolveSudoku(), "level " & level & " puzzle " & key)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SolveByGuessingTakesOnlyAWholeSolution()
        ' on the first, a guess leaves a square with no candidate; on the second, a wrong guess
        ' fills every square with each row right
        Dim puzzles As String() = {"5...7...3.89..1....4..9...5...7.....6...4.39.....1.8....8....39.3..6.1...6...45..",
                                   ".3...82....94.....5...76...1.............261.8.4....73....8.....56..4.2.9..6..5.."}
        Using form = Start()
            For Each puzzle As String In puzzles
                HandToSolver(form, puzzle)
                Assert.True(form.SolveSudoku())
                ' Grid is indexed from 1, so element 0 is skipped. The 81 remaining strings must
                ' each be a single digit for Board to read them back.
                Assert.True(IsSolution(Board(String.Concat(form.Grid.Skip(1))), Board(puzzle)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SolveFindsAHiddenPairAfterRejectingAnotherPairInTheSameColumnRowOrBox()
        Using form = Start()
            For unit As Integer = 0 To 2
                ' the unit's squares in the order of Cell(): a column, a row, then a box
                Dim squares As Integer() = Enumerable.Range(0, 9).Select(Function(k) If(unit = 0, form.Cell(k, 4, 0), form.Cell(4, k, unit - 1))).ToArray()
                form.Init_Solver()
                ' 1 and 2 share only their first square, and 3 and 4 fit squares 1 and 5 alone
                Dim candidates As String() = {"12", "34", "", "", "1", "34", "", "", "2"}
                For k As Integer = 0 To 8
                    ' Every square also gets 5 to 9, so only 1 to 4 set the squares apart.
                    ' Candidate 1 sits in squares 0 and 4, and candidate 2 in squares 0 and 8, so
                    ' they are no pair. Candidates 3 and 4 sit only in squares 1 and 5, so those
                    ' two squares lose 5 to 9 and keep "34".
                    form.Grid(squares(k)) = candidates(k) & "56789"
                Next
                ' With guessing off, the solver may only deduce and not try values.
                form.UseGuessing = False
                form.SolveSudoku()
                Assert.Equal("34", form.Grid(squares(1)))
                Assert.Equal("34", form.Grid(squares(5)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SolveTakesTheDigitThatEachCandidateOfTheFirstOpenSquareLeadsTo()
        Using form = Start()
            form.Init_Solver()
            ' in the top left box: square 1 is 3 or 4; either way square 11 can only be 7
            form.Grid(1) = "34"
            ' If square 1 is 3, square 2 must be 6. If it is 4, square 10 must be 6. Either way 6
            ' is taken in the box, so square 11 keeps only 7.
            form.Grid(2) = "36"
            form.Grid(10) = "46"
            form.Grid(11) = "67"
            form.UseGuessing = False
            form.SolveSudoku()
            Assert.Equal("7", form.Grid(11))
            ' Square 1 stays "34" because both of its candidates lead to the same result.
            Assert.Equal("34", form.Grid(1))
        End Using
    End Sub

    <Fact>
    Public Sub HintAfterHintOnTheBooksHarderPuzzleGivesTheSolutionsDigits()
        ' The solution to level 6, puzzle 11, row by row.
        Const solution As String = "265318974438957621971462583583291746647583219129746358394875162712634895856129437"
        Using form = Start()
            ' the board as mnuHint_Click hands it to the solver, with each hint's digit placed
            Dim line As String = form.GetKeyVal(6, 11)
            Dim board(8, 8) As Integer
            For n As Integer = 0 To 80
                ' The board is indexed (column, row): n Mod 9 gives the column and n \ 9 the row.
                If line(n) <> "x"c Then board(n Mod 9, n \ 9) = AscW(line(n)) - 71
            Next
            ' Each of 16 hints rebuilds the solver from the board, which includes every digit
            ' placed by earlier hints.
            For hint As Integer = 1 To 16
                form.Init_Solver()
                For n As Integer = 0 To 80
                    If board(n Mod 9, n \ 9) <> 0 Then form.DefGrid(n + 1, CStr(board(n Mod 9, n \ 9)))
                Next
                Dim found As String = form.Get_Hint()
                ' The hint string's first three characters are the column, the row and the digit.
                Dim x As Integer = Val(found(0)), y As Integer = Val(found(1))
                Assert.Equal(0, board(x, y))
                ' The hinted square was empty, and its digit matches the solution at index y * 9 +
                ' x.
                Assert.Equal(solution(y * 9 + x), found(2))
                board(x, y) = Val(found(2))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub HintBlinksASquareThenFillsItWithTheSolution()
        ' Non-spoiler hints are off, so the hint fills the square once blinking ends.
        Using form = Start(SettingsText(nonSpoilerHints:=False))
            Dim before As Integer(,) = Snapshot(form)
            form.mnuHint.PerformClick()
            Assert.True(form.hintBlinkTimer.Enabled)
            Assert.True(form.usedHint)
            Assert.True(WaitFor(Function() Not form.hintBlinkTimer.Enabled))
            ' Exactly one square is filled: one fewer than the beginner puzzle's 37 empty squares.
            Assert.Equal(81 - 44 - 1, Cells(form, False).Count)
            For y As Integer = 0 To 8
                For x As Integer = 0 To 8
                    If before(x, y) <> form.myGrid.Board(x, y) Then
                        ' Any square that changed now holds the digit from SolvedBoard.
                        Assert.Equal(form.myGrid.SolvedBoard(x, y), form.myGrid.Board(x, y))
                    End If
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NonSpoilerHintsBlinkAMarkAndLeaveTheSquareEmpty()
        Using form = Start()
            ' This starts from fresh settings. The first click turns non-spoiler hints off and the
            ' second turns them back on.
            form.mnuNonSpoilerHints.PerformClick()
            Assert.False(form.mySettings.nonSpoilerHints)
            form.mnuNonSpoilerHints.PerformClick()
            Assert.True(form.mnuNonSpoilerHints.Checked)
            Assert.True(form.mySettings.nonSpoilerHints)

            Dim before As Integer(,) = Snapshot(form)
            Dim blinked As Boolean = False
            form.mnuHint.PerformClick()
            Assert.True(WaitFor(Function()
                                    For Each value As Integer In form.myGrid.Board
                                        ' The poll records whether any square held 10 at some
                                        ' point during the blinking.
                                        If value = 10 Then blinked = True
                                    Next
                                    Return Not form.hintBlinkTimer.Enabled
                                End Function))
            Assert.True(blinked)
            ' After the blinking, the board is exactly as it was before the hint.
            Assert.Equal(before, form.myGrid.Board)
        End Using
    End Sub

    <Fact>
    Public Sub RevealMistakesBlinksAWrongDigitThenPutsItBack()
        Using form = Start()
            Dim cell As Point = Cells(form, False)(0)
            ' A given in the same row as the empty square holds a digit that cannot go there.
            Dim given As Point = Cells(form, True).Find(Function(c) c.Y = cell.Y)
            Dim wrong As Integer = form.myGrid.Board(given.X, given.Y)
            ChooseDigit(form, wrong)
            ClickCell(form, cell)

            Dim blinked As Boolean = False
            form.mnuRevealMistakes.PerformClick()
            Assert.True(form.usedHint)
            ' The square holding the row's repeated digit counts as a mistake.
            Assert.True(form.BoardPosIsMistake(cell.X, cell.Y))
            Assert.True(WaitFor(Function()
                                    ' At some poll during the blinking, the square shows empty.
                                    If form.myGrid.Board(cell.X, cell.Y) = 0 Then blinked = True
                                    Return Not form.revealMistakesTimer.Enabled
                                End Function))
            Assert.True(blinked)
            ' Once the timer stops, the wrong digit is back in the square.
            Assert.Equal(wrong, form.myGrid.Board(cell.X, cell.Y))
        End Using
    End Sub

    <Fact>
    Public Sub AutoPencilMarksMarkTheDigitsThatFitEachEmptySquare()
        Using form = Start()
            form.mnuAutoPencilMarks.PerformClick()
            Assert.True(form.mySettings.autoPencilMarks)
            Dim cell As Point = Cells(form, False)(0)
            ' The first digit marked in the first empty square, used later to check that marks are
            ' removed.
            Dim digit As Integer = Enumerable.Range(1, 9).First(Function(z) form.myGrid.PencilMarks(cell.X, cell.Y, z))
            For Each other As Point In Cells(form, False)
                Dim marks As Integer = 0
                For z As Integer = 1 To 9
                    If form.myGrid.PencilMarks(other.X, other.Y, z) Then
                        marks += 1
                        For k As Integer = 0 To 8
                            ' No mark repeats a digit already in the square's row or column.
                            Assert.NotEqual(z, form.myGrid.Board(k, other.Y))
                            Assert.NotEqual(z, form.myGrid.Board(other.X, k))
                        Next
                    End If
                Next
                ' Every empty square has at least one mark.
                Assert.NotEqual(0, marks)
            Next
            ' a digit entered takes its mark off the squares of its row
            ChooseDigit(form, digit)
            ClickCell(form, cell)
            For Each other As Point In Cells(form, False).FindAll(Function(c) c.Y = cell.Y)
                ' Every empty square in the row loses the mark for the digit just entered.
                Assert.False(form.myGrid.PencilMarks(other.X, other.Y, digit))
            Next
        End Using
    End Sub
End Class
