' Finds hints for the Sudoku solver, fixes values in the candidate grid and spreads them to peer
' cells, scores and logs each deduction, and runs the hint, mistake-reveal and win animations of
' the form. Grid holds each position's remaining candidates as a string. SetGrid fixes one value,
' RemoveNum strips it from peers and pushes new singles onto the ExtSolved stack, and MakeLog adds
' points; with HintOn set, MakeLog stores a qualifying deduction in RC and RV and raises GotHint,
' which makes SetGrid stop early. mnuHint_Click loads the player's board through DefGrid, and
' Get_Hint runs SolveSudoku in hint mode with guessing off and encodes the result for the blink
' timer. The win sequence runs in three phases chained by timers: cells vanish in an order read
' from transitions.txt, a random black-and-white image scrolls across the pencil marks, then a new
' puzzle is made.
Option Explicit On

Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'guessing algorithms
    Public Function SolveH() As Boolean
        Dim K, j, i2, q, i3, iX As Integer 'counters/ints
        Dim sh As Long, shToGo As Integer 'current total points / puzzle position countdown
        ' Row 0 keeps the grid as it was before guessing, and rows 1 to i3 - 1 keep the grid each
        ' earlier candidate led to. The last candidate's result stays in Grid instead, so nine
        ' rows are enough for up to nine candidates.
        Dim TryGrid(9, GNum) As String 'temp grid to hold guesses
        Dim b As Boolean
        Dim Hint As String
        Dim HintRC(1) As String 'row/column text of the guessed position

        For K = 1 To GNum
            TryGrid(0, K) = Grid(K)
        Next K
        ' SetGrid's logging changes points and the to-go count during each trial, so both are
        ' saved here and put back after every branch and before leaving.
        sh = TPoints
        shToGo = ToGo
        q = 1
L01:    K = 1
        Do While True
            b = False
            ' Skips positions that already hold one value; running past the last position means no
            ' open position is left to guess on.
            Do While Len(Grid(q)) = 1
                q = q + 1
                If q > GNum Then GoTo L02
            Loop
            ' A wrong guess can leave a position with no candidate: no move is made here then.
            If Len(Grid(q)) = 0 Then Exit Function
            ' i3 is the candidate count, at least 2 here because single values were skipped above.
            i3 = Len(Grid(q))
            ' Tries the K-th candidate: with Grid(q) = "358" and K = 2 the position becomes "5",
            ' and SetGrid spreads it.
            Grid(q) = Mid$(Grid(q), K, 1)
            SetGrid(q)
            ' After the last candidate, q moves past the guessed position and K = 0 ends the loop
            ' with that branch's result left in Grid; this is why q - 1 names the guessed position
            ' further down.
            If K = i3 Then
                q = q + 1
                K = 0
            End If

            If K <> 0 Then
                For j = 1 To GNum
                    ' Keeps this branch's outcome in row K, then restores the starting grid for
                    ' the next candidate.
                    TryGrid(K, j) = Grid(j)
                    Grid(j) = TryGrid(0, j)
                Next j
                TPoints = sh
                ToGo = shToGo
                K = K + 1
            Else
                Exit Do
            End If
        Loop
        Hint = ""
        ' Clears any hint flag raised while propagating the trials, since those deductions rested
        ' on a guess.
        GotHint = False
        ' A position that was open before guessing becomes the hint only if each TryGrid(1 .. i3 -
        ' 1, j) holds a single candidate equal to Grid(j), the last branch.
        For j = 1 To GNum
            If Len(TryGrid(0, j)) > 1 Then
                b = True
                For i2 = 1 To i3 - 1
                    If Len(TryGrid(i2, j)) > 1 Then
                        b = False
                        Exit For
                    End If
                    If Grid(j) <> TryGrid(i2, j) Then
                        b = False
                        Exit For
                    End If
                Next i2

                If b Then
                    Hint = Grid(j)
                    iX = j
                    Exit For
                End If
            End If
        Next j
        ' The grid, points and to-go count go back to their state before guessing, whether or not
        ' a hint was found.
        For j = 1 To GNum
            Grid(j) = TryGrid(0, j)
        Next j
        TPoints = sh
        ToGo = shToGo
        If Hint <> "" Then
            SolveMethod = 8
            If MethUsed(1) <> SolveMethod Then
                MethUsed(0) += 1
                MethUsed(1) = SolveMethod
                AddUsedMeth()
            End If

            ' Row and column of the guessed position q - 1, both 1-based. With q - 1 = 11 on a
            ' 9-wide grid, j = Int(10 / 9) + 1 = 2 and i2 = 11 - 9 = 2, so HintRC(1) is "B2", the
            ' row written as a letter.
            j = Int((q - 2) / GWidth) + 1
            i2 = q - 1 - (j - 1) * GWidth
            HintRC(1) = Chr(64 + j) & Trim(Str(i2))
            ' Grid(q - 1) now holds the restored candidate string of the guessed position, logged
            ' together with the hint value and its label.
            Call MakeLog(8, "", iX, Hint, HintRC(1), Grid(q - 1))
            SolveH = True
            ' If MakeLog took this as the hint (HintOn set), the grid stays unchanged; otherwise
            ' the common value is placed and spread.
            If GotHint Then Exit Function
            Grid(iX) = Hint
            SetGrid(iX)
            Exit Function
        Else
            ' With no common value, the search restarts at the next open position with its first
            ' candidate.
            If q <= GNum Then GoTo L01
            Exit Function
        End If
' Reached only when no open position remains from q on; SolveH then returns False.
L02:
        TPoints = sh
        ToGo = shToGo
    End Function

    ''' <summary>
    ''' Fixes Position's value: logs it, strips that value from every other unsolved cell of its
    ''' box, row and column, then fixes in turn any cell left with one candidate. Grid(Position)
    ''' must already hold a single character.
    ''' </summary>
    Private Sub SetGrid(ByVal Position As Integer)
        Dim i, i2 As Integer 'counters
        Dim sgBox, sgCol, sgRow As Integer 'row and column position

        ' This step is recorded under method 99 in MethUsed; AddUsedMeth itself keys on
        ' SolveMethod.
        If MethUsed(1) <> 99 Then
            MethUsed(0) += 1
            MethUsed(1) = 99
            AddUsedMeth()
        End If

        ' Zero-based row, column and box. Position 41 on a 9-wide grid with GridSize 3 gives row
        ' 4, column 4 and box 1 + 1 * 3 = 4.
        sgRow = Int((Position - 1) / GWidth)
        sgCol = Position - 1 - sgRow * GWidth
        sgBox = Int(sgCol / GridSize) + Int(sgRow / GridSize) * GridSize

        ' Logged with an empty RCB, which lowers ToGo by one in MakeLog.
        MakeLog(1, "", Position, Grid(Position))
        ' A GotHint raised by MakeLog stops propagation at once, so the rest of the eliminations
        ' for this position are not done.
        If GotHint Then Exit Sub

        ' The position itself holds one candidate, so the Len > 1 test skips it in every pass.
        For i = 0 To GWmin1
            i2 = Cell(sgBox, i, 1)
            Try
                If Len(Grid(i2)) > 1 Then
                    RemoveNum(i2, Position)
                    If Len(Grid(i2)) = 1 Then
                        ' A peer cut down to one candidate is logged with "B" here and with "R" in
                        ' both the row and the column passes, each worth one point.
                        MakeLog(1, "B", i2, Grid(Position))
                        If GotHint Then Exit Sub
                    End If
                End If
            Catch
                MsgBox("Error...")
            End Try
        Next i

        For i = 0 To GWmin1
            i2 = Cell(sgRow, i, 0)
            If Len(Grid(i2)) > 1 Then
                RemoveNum(i2, Position)
                If Len(Grid(i2)) = 1 Then
                    MakeLog(1, "R", i2, Grid(Position))
                    If GotHint Then Exit Sub
                End If
            End If
        Next i
        For i = 0 To GWmin1
            i2 = Cell(i, sgCol, 0)
            If Len(Grid(i2)) > 1 Then
                RemoveNum(i2, Position)
                If Len(Grid(i2)) = 1 Then
                    MakeLog(1, "R", i2, Grid(Position))
                    If GotHint Then Exit Sub
                End If
            End If
        Next i
        ' RemoveNum pushed every newly single cell onto ExtSolved. They are popped last-in
        ' first-out and fixed in turn, and nested calls drain the same stack, so the count is read
        ' again on every pass.
        Do While ExtSolved(0) > 0
            i2 = ExtSolved(ExtSolved(0))
            ExtSolved(0) -= 1
            SetGrid(i2)
        Loop
    End Sub

    ''' <summary>
    ''' Appends the character for SolveMethod to UsedMeth unless UsedMeth already ends with it, so a
    ''' method repeated in a row is stored once; 8 gives "8" and 10 gives "A". Method 99 maps to
    ''' "Z", which is never appended.
    ''' </summary>
    Private Sub AddUsedMeth()
        Dim TheMeth As String
        If SolveMethod = 99 Then
            TheMeth = "Z"
        Else
            TheMeth = Mid("123456789ABCDEFG", SolveMethod, 1)
            If RightChar(UsedMeth, 1) <> TheMeth Then UsedMeth = UsedMeth & TheMeth
        End If
    End Sub

    ''' <summary>
    ''' The start index is Length - 1 whatever len is, so with len 1, as it is called here, the last
    ''' character comes back. A one-character string comes back whole, and an empty one gives "".
    ''' </summary>
    Private Function RightChar(ByVal theString As String, ByVal len As Integer) As String
        If theString.Length > 1 Then
            Return theString.Substring(theString.Length - 1, len)
        ElseIf theString.Length = 1 Then
            Return theString
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Returns the first len characters; len 0 yields "", which RemoveNum relies on when the match
    ''' is the first character.
    ''' </summary>
    Private Function LeftChar(ByVal theString As String, ByVal len As Integer) As String
        Return theString.Substring(0, len)
    End Function


    Private Sub MakeLog(ByVal SM As Integer, ByVal RCB As String, ByVal Position As Integer, Optional ByVal Ext1 As String = "", Optional ByVal Ext2 As String = "", Optional ByVal Ext3 As String = "", Optional ByVal Ext4 As String = "")
        ' SM is the solve method
        ' Position is the number of the position solved for
        ' Ext1 - Ext4 are extra pieces of information concerning whatever type of solving was done
        Dim PosValue As String
        Dim i1 As Integer
        Dim sRow, sCol As Integer
        ' A change of method since the last entry calls Print_Contents, except before the first
        ' logged method.
        If LastMethod <> SolveMethod And SolveMethod <> 0 Then
            If LastMethod <> 0 Then
                Print_Contents()
            End If
            If SM <> 99 Then
            Else
            End If
        End If

        ' Rows and columns are 1-based. Position 11 on a 9-wide grid is row 2, column 2.
        sRow = Int((Position - 1) / GWidth) + 1

        sCol = Position - (sRow - 1) * GWidth
        PosValue = Grid(Position)

        ' Each case adds its method's points. When HintOn is set and the position was empty in
        ' StartGrid, some cases store the 1-based row and column in RC and the value in RV and
        ' raise GotHint.
        Select Case SM
            Case 0
                If Not IsSolved() Or UsedUseGues Then
                Else
                End If
                Print_Contents()

            ' Method 1: an empty RCB marks a directly placed value, which lowers ToGo with no
            ' points and no hint. R, C or B marks a peer solved by elimination, worth one point
            ' and eligible as the hint.
            Case 1
                Select Case UCase(RCB)
                    Case ""
                        ToGo -= 1
                    Case "R"
                        TPoints += 1
                    Case "C"
                        TPoints += 1
                    Case "B"
                        TPoints += 1
                End Select

                If HintOn And (Len(StartGrid(Position)) = 0) Then
                    Select Case UCase(RCB)
                        Case "R", "C", "B"
                            RC(0) = sRow
                            RC(1) = sCol
                            RV = PosValue
                            GotHint = True
                    End Select
                End If

            ' Method 2 scores 30 and takes the hint value from Ext1 rather than from the grid.
            Case 2
                TPoints += 30
                If HintOn And (Len(StartGrid(Position)) = 0) Then
                    Select Case UCase(RCB)
                        Case "R", "C", "B"
                            RC(0) = sRow
                            RC(1) = sCol
                            RV = Ext1
                            GotHint = True
                    End Select
                End If

            ' Method 3 scores 100 only for row or column entries, and only an entry with an empty
            ' RCB can become the hint.
            Case 3
                Select Case UCase(RCB)
                    Case ""
                    Case "R"
                        TPoints += 100
                    Case "C"
                        TPoints += 100
                    Case "B"
                End Select
                If HintOn And (Len(StartGrid(Position)) = 0) Then
                    Select Case UCase(RCB)
                        Case ""
                            RC(0) = sRow
                            RC(1) = sCol
                            RV = PosValue
                            GotHint = True
                        Case Else
                    End Select
                End If

            ' Method 4 scores 100, plus another 100 for a row or column entry; a hint needs an
            ' empty RCB and a single value at the position.
            Case 4
                TPoints += 100
                Select Case UCase(RCB)
                    Case ""
                    Case "R"
                        TPoints += 100
                    Case "C"
                        TPoints += 100
                    Case "B"
                End Select
                If HintOn And (Len(StartGrid(Position)) = 0) Then
                    Select Case UCase(RCB)
                        Case ""
                            If Len(PosValue) = 1 Then
                                RC(0) = sRow
                                RC(1) = sCol
                                RV = PosValue
                                GotHint = True
                            End If
                        Case Else
                    End Select
                End If

            Case 5
                TPoints += 80

            ' Besides its 50 points, each method-6 entry doubles MinPossibilities.
            Case 6
                TPoints += 50
                MinPossibilities *= 2

            Case 7
                ' Method 7 scores 50 for any R, C or B entry; as with method 4, the hint needs an
                ' empty RCB and a single value.
                Select Case UCase(RCB)
                    Case ""
                    Case "R"
                        TPoints += 50
                    Case "C"
                        TPoints += 50
                    Case "B"
                        TPoints += 50
                End Select
                If HintOn And (Len(StartGrid(Position)) = 0) Then
                    Select Case UCase(RCB)
                        Case ""
                            If Len(PosValue) = 1 Then
                                RC(0) = sRow
                                RC(1) = sCol
                                RV = PosValue
                                GotHint = True
                            End If
                        Case Else
                    End Select
                End If


            ' Method 8 is logged by SolveH with 200 points. With HintOn the hint is taken without
            ' the StartGrid check, using Ext1 as the value and Position as the cell.
            Case 8
                TPoints += 200
                For i1 = 2 To Len(Ext3)
                Next i1
                If HintOn Then
                    RC(0) = sRow
                    RC(1) = sCol
                    RV = Ext1
                    GotHint = True
                End If

            Case 99

        End Select
        LastMethod = SolveMethod
    End Sub

    Sub Print_Contents()

    End Sub

    ''' <summary>
    ''' Pads charToRepeat on the left with its own first character up to numTimes characters, so (4,
    ''' "-") gives "----". A string already numTimes long or longer comes back unchanged.
    ''' </summary>
    Private Function RepeatString(ByVal numTimes As Integer, ByVal charToRepeat As String) As String
        Return charToRepeat.PadLeft(numTimes, CChar(charToRepeat))
    End Function


    ''' <summary>
    ''' Returns True only when every position holds one symbol and each row, column and box contains
    ''' every symbol of BString; any early Exit Function leaves the default False.
    ''' </summary>
    Private Function IsSolved() As Boolean
        Dim i, j As Integer
        Dim Valid(GWidth) As Integer

        Dim SolvRow = 0
        For i = 1 To GNum
            If Len(Grid(i)) > 1 Then Exit Function
            ' InStr gives the symbol's 1-based place in BString, or 0 when it is not one of them,
            ' which Valid(0) then counts.
            Valid(InStr(BString, Grid(i))) += 1
            ' Counts are cumulative. After row n, every digit must have been seen exactly n times,
            ' which holds only if each row so far has each digit once. Columns and boxes are
            ' checked below.
            If i Mod GWidth = 0 Then
                SolvRow += 1
                ' If row 2 repeats a 5 and lacks a 3, then after two rows the count for 5 is 3 and
                ' for 3 is 1, so the comparison with SolvRow = 2 fails.
                If Valid(0) <> 0 Then Exit Function
                For j = 1 To GWidth
                    If Valid(j) <> SolvRow Then Exit Function
                Next j
            End If
        Next i
        ' A wrong guess can leave a column or box with a symbol twice, or a position empty.
        Dim sCol, sBox As String
        ' Column i and box i are built as strings of their GWidth symbols; a missing symbol means
        ' some other symbol appears twice in that unit.
        For i = 0 To GWmin1
            sCol = ""
            sBox = ""
            For j = 0 To GWmin1
                sCol = sCol & Grid(Cell(j, i, 0))
                sBox = sBox & Grid(Cell(i, j, 1))
            Next j
            For j = 1 To GWidth
                If InStr(sCol, Mid(BString, j, 1)) = 0 Or InStr(sBox, Mid(BString, j, 1)) = 0 Then Exit Function
            Next j
        Next i
        IsSolved = True
    End Function


    ''' <summary>
    ''' Removes the value held at What from From's candidate string. With Grid(From) = "357" and
    ''' Grid(What) = "5", i = 2, and "3" &amp; "7" leaves "37"; when the value is not a candidate,
    ''' nothing changes.
    ''' </summary>
    Private Sub RemoveNum(ByVal From As Integer, ByVal What As Integer)
        'This function blocks out the numbers for di's position
        Dim i As Integer
        i = InStr(Grid(From), Grid(What))

        If i = 0 Then Exit Sub
        Grid(From) = LeftChar(Grid(From), i - 1) & _
         Mid$(Grid(From), i + 1)
        ' A cell left with one candidate is pushed onto ExtSolved, whose element 0 is the count,
        ' for SetGrid to fix later.
        If Len(Grid(From)) = 1 Then
            ExtSolved(0) += 1
            ExtSolved(ExtSolved(0)) = From
        End If
    End Sub


    ''' <summary>
    ''' Restores the snapshot taken by CopyToBackup: candidate grid, points, to-go count and
    ''' MinPossibilities together.
    ''' </summary>
    Private Sub CopyFromBackup()
        Dim i As Integer
        For i = 1 To GNum
            Grid(i) = BackGrid(i)
        Next i
        TPoints = BuTPoints
        ToGo = BuToGo
        MinPossibilities = BUMinPos
    End Sub

    ''' <summary>
    ''' Saves the candidate grid and the three counters that CopyFromBackup restores.
    ''' </summary>
    Private Sub CopyToBackup()
        Dim i As Integer
        For i = 1 To GNum
            BackGrid(i) = Grid(i)
        Next i
        BuTPoints = TPoints
        BuToGo = ToGo
        BUMinPos = MinPossibilities
    End Sub

    Private Sub mnuHint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHint.Click
        Dim z As Integer
        Dim x As Integer
        Dim y As Integer
        Dim hintString As String


        usedHint = True
        ' Runs before the error check below, which compares the board against SolvedBoard.
        If Not myGrid.boardIsSolved Then solveGrid()
        'make sure board contains no pre-existing errors
        If boardContainsErrors() Then
            MsgBox("I can't give you a hint because you seem to have made a mistake or two. Check the board and try again.")
            Exit Sub
        End If

        'set everything up
        Init_Solver()

        'transfer grid info to the solver program
        For x = 0 To 8
            For y = 0 To 8
                ' The board is indexed by column x and row y, while positions run row by row, so z
                ' = y * 9 + x + 1; x = 2, y = 1 gives 12.
                z = y * 9 + x + 1
                ' Only entries found in BString are handed to DefGrid; all other cells stay open
                ' for the solver.
                If InStr(BString, myGrid.Board(x, y)) > 0 Then
                    DefGrid(z, myGrid.Board(x, y))
                End If
            Next y
        Next x

        'get hint location
        hintString = Get_Hint()

        'if there's a hint...
        If hintString <> "" Then

            'get positions & val for blink timer to use
            hintX = Int(hintString.Substring(0, 1))
            ' Get_Hint returns three one-digit characters: column, row and value. "417" gives
            ' hintX 4, hintY 1 and hintVal 7, all zero-based except the value.
            hintY = Int(hintString.Substring(1, 1))
            hintVal = Int(hintString.Substring(2, 1))

            'start showing hint
            blinkCount = 5
            ' Five counts make the hint cell blink over six ticks of hintBlinkTimer.
            hintBlinkTimer.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' True when any filled (non-zero) cell differs from SolvedBoard; empty cells never count as
    ''' errors.
    ''' </summary>
    Private Function boardContainsErrors() As Boolean
        Dim x, y As Integer

        For x = 0 To 8
            For y = 0 To 8
                If myGrid.Board(x, y) <> myGrid.SolvedBoard(x, y) And myGrid.Board(x, y) <> 0 Then
                    Return True
                End If
            Next y
        Next x

        Return False
    End Function

    Public Function Get_Hint() As String
        Dim temp As Boolean
        Dim solutionPosition As String

        HintOn = True
        GotHint = False
        ' UseGuessing is saved and restored around the run, so only this solve goes without
        ' guessing.
        temp = UseGuessing
        UseGuessing = False
        Call SolveSudoku()
        UseGuessing = temp

        If Not GotHint Then
            MsgBox("I'm sorry, but I don't have any hints")
            solutionPosition = ""
        Else
            ' RC holds the 1-based row and column; the result is the zero-based column, then row,
            ' then value, so RC = (2, 5) with RV "7" gives "417".
            solutionPosition = (RC(1) - 1) & (RC(0) - 1) & RV
            MakeLog(0, "", 1, "1")
            ' Hint mode is switched off only after a hint was found and logged.
            HintOn = False
            GotHint = False
        End If
        Return solutionPosition

    End Function


    ''' <summary>
    ''' Each tick toggles the hint cell between empty and hintVal. From blinkCount 5, the sixth
    ''' tick, at 0, stops the timer and sets the final state; finalizeTimers ends it on the next
    ''' tick instead.
    ''' </summary>
    Private Sub hintBlinkTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hintBlinkTimer.Tick
        ' In non-spoiler mode hintVal is replaced by 10 for the blinking, and the cell is left
        ' empty at the end.
        If mySettings.nonSpoilerHints Then hintVal = 10
        If myGrid.Board(hintX, hintY) = 0 Then
            myGrid.Board(hintX, hintY) = hintVal
        Else
            myGrid.Board(hintX, hintY) = 0
        End If

        If blinkCount = 0 Or finalizeTimers Then
            finalizeTimers = False

            'end result is that value appears on board
            'differs only if nonSpoilerHints are used
            If mySettings.nonSpoilerHints Then
                myGrid.Board(hintX, hintY) = 0
            Else
                myGrid.Board(hintX, hintY) = hintVal
            End If

            hintBlinkTimer.Enabled = False
        End If
        ' The count is lowered even on the tick that stops the timer, so it ends at -1.
        blinkCount -= 1
        updatePicBoard(True)
    End Sub

    Private Sub mnuNonSpoilerHints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNonSpoilerHints.Click
        switchChecked(mnuNonSpoilerHints)
        mySettings.nonSpoilerHints = mnuNonSpoilerHints.Checked
    End Sub

    ''' <summary>
    ''' Snapshots the board into TempBoard and flags each filled cell that differs from SolvedBoard;
    ''' usedHint is set only when at least one mistake is found.
    ''' </summary>
    Private Sub mnuRevealMistakes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRevealMistakes.Click
        Dim x, y As Integer

        solveGrid()

        For x = 0 To 8
            For y = 0 To 8
                TempBoard(x, y) = myGrid.Board(x, y)
                If myGrid.Board(x, y) <> myGrid.SolvedBoard(x, y) And myGrid.Board(x, y) <> 0 Then
                    BoardPosIsMistake(x, y) = True
                    usedHint = True
                Else
                    BoardPosIsMistake(x, y) = False
                End If

            Next y
        Next x

        ' A count of 10 gives eleven ticks of the reveal timer.
        blinkCount = 10
        revealMistakesTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Flagged cells alternate between empty and their TempBoard value. The last pass writes
    ''' TempBoard back, so the player's entries survive whichever state the blinking stopped in.
    ''' </summary>
    Private Sub revealMistakesTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles revealMistakesTimer.Tick
        Dim x, y As Integer

        For x = 0 To 8
            For y = 0 To 8
                If BoardPosIsMistake(x, y) Then
                    If myGrid.Board(x, y) = 0 Then
                        myGrid.Board(x, y) = TempBoard(x, y)
                    Else
                        myGrid.Board(x, y) = 0
                    End If
                End If
            Next y
        Next x

        'stop the timer and set board back to what it should be
        If blinkCount = 0 Or finalizeTimers Then
            finalizeTimers = False
            For x = 0 To 8
                For y = 0 To 8
                    If BoardPosIsMistake(x, y) Then myGrid.Board(x, y) = TempBoard(x, y)

                Next y
            Next x
            revealMistakesTimer.Enabled = False
        End If
        'go to next cycle
        blinkCount -= 1
        updatePicBoard(False)
    End Sub


    ''' <summary>
    ''' Picks a random file from the win folder under gamePath and loads it as the image for the
    ''' scrolling animation.
    ''' </summary>
    Public Sub getRandomScrollingImage()
        Dim winFolder As New DirectoryInfo(gamePath & "Skin Files/win files/")
        Dim winFiles() As FileInfo
        Dim maxFiles As Integer
        Dim fileName As String
        Dim filePath As String

        'get all files in the folder
        winFiles = winFolder.GetFiles

        'get a random index between 0 and number of files - 1
        maxFiles = UBound(winFiles) + 1
        Randomize()
        ' Rnd is below 1, so the index runs from 0 to maxFiles - 1.
        fileName = winFiles(Int(Rnd() * maxFiles)).Name
        filePath = gamePath & "Skin Files/win files/" & fileName

        'set it as the scrolling img
        convertBitmapToArray(filePath)
    End Sub


    ''' <summary>
    ''' Moves the 27-pixel window one column per tick and shows it as pencil marks. The upper bound
    ''' of winArray is bmp.Width + 54, so the run ends once scrollCount passes bmp.Width + 27, after
    ''' the image has crossed the board and left it; phase 3 then makes a new puzzle.
    ''' </summary>
    Private Sub scrollTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollTimer.Tick
        scrollCount += 1
        extractFromArray(scrollCount - 1, 0)
        arrayToPencilMarks()
        updatePicBoard(False)

        If scrollCount > UBound(winArray) - 27 Or finalizeTimers Then
            finalizeTimers = False
            scrollTimer.Enabled = False
            youWinSequence(3)
        End If
    End Sub

    Private Sub arrayToPencilMarks()
        'converts the displayImg array to pencil marks
        Dim x, y As Integer
        Dim xP As Integer
        Dim yP As Integer
        Dim a As Integer
        Dim imgX, imgY As Integer

        For x = 0 To 8

            For y = 0 To 8

                For a = 1 To 9
                    ' Mark a sits at column (a + 2) Mod 3 and row Int((a - 1) / 3) of its cell's
                    ' 3-by-3 patch, so marks 1 to 3 fill the top row left to right, and a = 4
                    ' gives (0, 1).
                    xP = (a + 2) Mod 3
                    yP = Int((a - 1) / 3)
                    ' Each cell owns a 3-by-3 patch of the 27-by-27 window, so cell (x, y) covers
                    ' pixels 3x to 3x + 2 and 3y to 3y + 2.
                    imgX = xP + 3 * x
                    imgY = yP + 3 * y
                    changePencilMark(x, y, a, displayImg(imgX, imgY))
                Next a


            Next y

        Next x
    End Sub

    ''' <summary>
    ''' Copies the 27-by-27 window whose top-left corner is (startX, startY); startX may be at most
    ''' the upper bound of winArray minus 26.
    ''' </summary>
    Private Sub extractFromArray(ByVal startX As Integer, ByVal startY As Integer)
        Dim x, y As Integer
        'get 'img window' from winArray
        For x = 0 To 26
            For y = 0 To 26
                displayImg(x, y) = winArray(x + startX, y + startY)
            Next y
        Next x
    End Sub

    Private Sub convertBitmapToArray(ByVal winFileName As String)
        Dim bmp As Bitmap
        Dim x, y As Integer
        'convert win bitmap to array (done every win)
        'this is used for scrolling win animation
        Try
            bmp = New Bitmap(winFileName)
        Catch ex As Exception
            ' A file that cannot be loaded is replaced by a blank 27-by-27 bitmap, which has no
            ' black pixels, so the scroll still runs.
            bmp = New Bitmap(27, 27)
        End Try

        ' Twenty-seven blank columns on each side let the image enter from the right and leave on
        ' the left; pixels are shifted by 27 in x only.
        ReDim winArray(bmp.Width + 27 * 2, bmp.Height + 27 * 2)

        For x = 0 To bmp.Width - 1
            For y = 0 To bmp.Height - 1
                Dim px As Color = bmp.GetPixel(x, y)
                ' ToArgb compares only the colour value, so just opaque pure black counts as a set
                ' pixel.
                If px.ToArgb = Color.Black.ToArgb Then
                    winArray(x + 27, y) = True
                Else
                    winArray(x + 27, y) = False
                End If
            Next y
        Next x
        ' Disposing the bitmap releases the image file once its pixels are copied.
        bmp.Dispose()

    End Sub

    Private Sub prepareGrid()
        'clears graphics object for crayon marks
        'makes all pencilMarks false (marks are invisible)
        'makes board uneditable
        Dim x, y, z As Integer
        crayonMarksGraphics.Clear(Color.Transparent)
        For x = 0 To 8
            For y = 0 To 8
                For z = 1 To 9
                    myGrid.PencilMarks(x, y, z) = False
                Next z
                myGrid.BoardPosIsEditable(x, y) = False
            Next y
        Next x
        updatePicBoard(True)
    End Sub

    Private Sub youWinSequence(Optional ByVal phase As Integer = 1)
        'phase 1: remove cells
        '   * end when all cells removed
        'phase 2: 'scroll' with it
        '   * end when entire image has 'scrolled' into view
        'phase 3: make a new sudoku
        Dim x, y As Integer


        Select Case phase
            Case 1
                ' Both animation timers are stopped before phase 1 starts over.
                transitionTimer.Enabled = False
                scrollTimer.Enabled = False
                'get random transition
                prepareGrid()
                getRandomTransition()
                'get max order #
                maxTransitionOrder = 0
                For x = 0 To 8
                    For y = 0 To 8
                        If transitionOrder(x, y) > maxTransitionOrder Then maxTransitionOrder = transitionOrder(x, y)
                    Next y
                Next x
                'adjust timer interval based on maxOrder# so even a 20 step puzzle isn't tedious
                transitionTimer.Interval = 180 - 2 * maxTransitionOrder
                ' The interval goes down as the step count goes up: 20 steps give 180 - 40 = 140
                ' ms per tick.
                tickCount = 1
                transitionTimer.Enabled = True
                ' The scroll image is loaded now, so it is ready when the transition ends and
                ' phase 2 starts.
                getRandomScrollingImage()
            Case 2
                scrollCount = 0
                scrollTimer.Enabled = True
            Case 3
                ' The next level unlocks only when the won puzzle is at the highest unlocked level
                ' and that level is below hardest; the settings are then saved and applied.
                If myGrid.Level = mySettings.highestLevel And mySettings.highestLevel < diff_level.hardest Then
                    mySettings.highestLevel += 1
                    MsgBox("Congratulations! You've unlocked a higher difficulty level!")
                    If mySettings.highestLevel = diff_level.hardest Then
                        MsgBox("You've unlocked the hardest difficulty level! That's very impressive. You truly are a SuDoku master. There's a few things you should know about the 'hardest' level before you attempt to play one. These SuDoku's will require guessing, meaning there may be multiple solutions. Any of these correct solutions will be counted as a win.")
                        MsgBox("Also, you won't be able to solve it by pure logic. This means it's not a 'true' sudoku, but some people enjoy the challenge of dealing with multiple solutions. If you prefer 'true' SuDoku's, please stick with the 'harder' difficulty level. Otherwise, good luck with the 'hardest' ones!")
                    End If
                    createNewGrid(mySettings.highestLevel)
                    saveSettings()
                    applySettings()
                Else
                    createNewGrid(myGrid.Level)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Tick n empties the cells whose order is n. After the last order is cleared, tickCount is
    ''' maxTransitionOrder + 1, so one more tick passes with nothing cleared before phase 2;
    ''' finalizeTimers skips straight to phase 3.
    ''' </summary>
    Private Sub transitionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles transitionTimer.Tick
        Dim x, y As Integer
        For x = 0 To 8
            For y = 0 To 8
                If transitionOrder(x, y) = tickCount Then
                    myGrid.Board(x, y) = 0
                End If
            Next y
        Next x
        updatePicBoard(False)

        tickCount += 1
        If tickCount > maxTransitionOrder + 1 Or finalizeTimers Then
            If finalizeTimers Then
                finalizeTimers = False
                transitionTimer.Enabled = False
                youWinSequence(3)
            Else
                transitionTimer.Enabled = False
                youWinSequence(2)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads transitions.txt as entries separated by '#', each a comma list whose next 81 numbers
    ''' give every cell's removal step, and fills transitionOrder from one entry chosen at random.
    ''' </summary>
    Private Sub getRandomTransition()
        Dim sr As StreamReader = New StreamReader(gamePath & "transitions.txt")
        Dim fileText As String
        Dim transitions() As String
        Dim randomNum As Integer
        Dim transitionText As String
        Dim orders() As String
        Dim x, y As Integer

        Try
            fileText = sr.ReadToEnd()
            fileText = fileText.Replace(vbCrLf, "")
            ' A zero right after a comma is dropped, so ",07" becomes ",7".
            fileText = fileText.Replace(",0", ",")
            transitions = Split(fileText, "#")

            Randomize()
            ' Rnd * (UBound - 1) + 1 lies in [1, UBound), and CInt rounds it to a value from 1 to
            ' UBound, so the text before the first '#' is never chosen.
            randomNum = CInt(Rnd() * (UBound(transitions) - 1) + 1)
            transitionText = transitions(randomNum)

            orders = Split(transitionText, ",")


            For y = 0 To 8
                For x = 0 To 8
                    ' orders(0) is skipped, and the 81 orders follow row by row.
                    transitionOrder(x, y) = CInt(orders(y * 9 + x + 1))
                Next x
            Next y
        Catch
            ' On a read or parse failure, any orders already read stay in transitionOrder.
            MsgBox("Error reading transitions.txt. Try reinstalling the program.")
        Finally
            ' The reader is closed whether or not parsing failed.
            sr.Close()
        End Try


    End Sub

End Class
