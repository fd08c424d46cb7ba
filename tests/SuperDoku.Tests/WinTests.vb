Imports SuperDoku

''' <summary>Finishing a puzzle: the board empties in a transition's order, the win image scrolls
''' through the pencil marks, and a new puzzle starts.</summary>
Public Class WinTests

    ''' <summary>
    ''' The puzzle is solved, one editable cell is erased, and its correct digit is entered again.
    ''' That completes the board without a mistake, which starts the transition.
    ''' </summary>
    <Fact>
    Public Sub FinishingWithoutAMistakePlaysTheWinSequenceThenStartsANewPuzzle()
        Using form = Start(SettingsText(highestLevel:=1))
            form.mnuSolveSudoku.PerformClick()
            ' Cells are scanned row by row with X as the column: n = 10 gives (1, 1).
            Dim cell As Point = Enumerable.Range(0, 81).Select(Function(n) New Point(n Mod 9, n \ 9)).First(Function(c) form.myGrid.BoardPosIsEditable(c.X, c.Y))
            Dim digit As Integer = form.myGrid.Board(cell.X, cell.Y)
            ' The eraser is pushed only for this one click, so the later click places the digit
            ' instead of erasing it.
            form.Eraser.Pushed = True
            ClickCell(form, cell)
            form.Eraser.Pushed = False
            ChooseDigit(form, digit)
            ClickCell(form, cell)
            Assert.True(form.transitionTimer.Enabled)

            ' By the time the scroll timer runs, every board value is 0.
            Assert.True(WaitFor(Function() form.scrollTimer.Enabled))
            Assert.DoesNotContain(form.myGrid.Board.Cast(Of Integer)(), Function(value) value <> 0)
            Dim marked As Boolean = False
            ' Pencil marks are checked on every poll because they appear only while the win image
            ' scrolls. The wait ends when all timers stop.
            Assert.True(WaitFor(Function()
                                    If form.myGrid.PencilMarks.Cast(Of Boolean)().Contains(True) Then marked = True
                                    Return Not form.anyTimersAreEnabled()
                                End Function, 60))
            Assert.True(marked)
            Assert.Equal(0, form.myGrid.Level)
            Assert.Equal(44, Cells(form, True).Count)
            Assert.False(form.mnuMild.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheCheatCodeOnTheDigitBarPlaysTheWinSequence()
        Using form = Start(SettingsText(highestLevel:=1))
            For Each digit As Char In form.cheatCode
                Assert.False(form.transitionTimer.Enabled)
                ' Each cheat code character becomes its digit by code difference, e.g. "7" gives
                ' 55 − 48 = 7. The transition must not start before the last digit.
                ChooseDigit(form, AscW(digit) - AscW("0"c))
            Next
            Assert.True(form.transitionTimer.Enabled)
        End Using
    End Sub
End Class
