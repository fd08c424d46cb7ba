' Three solving steps that work on Grid, where each entry is the string of candidate symbols,
' drawn from BString, still open for one cell, and cells are numbered from 1 row by row with
' GWidth to a row. SolveE looks for p symbols (p from 2 to 4) that are confined to the same p
' cells of a unit, and cuts those cells down to exactly those symbols. SolveF looks for four
' identical two-symbol cells at the corners of a rectangle and rewrites one corner. SolveG finds
' two identical two-symbol cells in a unit and strikes both symbols from the unit's other cells.
' Units are reached through Cell, whose third index picks one of two layouts; each function sets
' SolveMethod, records a method change in MethUsed through AddUsedMeth, reports through MakeLog,
' and returns True only when it changed Grid.
Option Explicit On 

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the same hidden-set search over three unit walks: Cell with the second index fixed
    ''' (layout 0), Cell with the first index fixed (layout 0), and Cell with the first index fixed
    ''' (layout 1). Unlike SolveF and SolveG, it ignores GotHint and never calls SetGrid, so every
    ''' set found is applied and logged in one call. It returns False by default when nothing
    ''' changes.
    ''' </summary>
    Private Function SolveE() As Boolean
        Dim SolutionFound As String
        Dim i, j, Svalue, k, m, n, p, c, x, q, r As Integer
        Dim symbol As String
        Dim ans As String
        Dim UnitFlag As Boolean
        ' Scell(s, 0) counts how many cells of the current unit hold symbol s, where s is the
        ' symbol's position in BString. Scell(s, 1..4) keeps the numbers of the first four such
        ' cells in scan order.
        Dim Scell(,) As Integer
        ' Setmap(g, 0) is the member count of group g, and Setmap(g, 1..) lists the symbol indexes
        ' in it. All symbols in one group share the same first cell in Scell.
        Dim Setmap(,) As Integer
        Dim targuess As Integer()
        Dim stest As Boolean
        ' HintCell and HintG hold the cell labels and the symbols, filled from index 1 to p, that
        ' are used to build the log sentence.
        Dim HintCell(GWidth) As String
        Dim HintG(GWidth) As String

        ' The value 5 identifies this step both to MakeLog and to the MethUsed change check.
        SolveMethod = 5
        ' First walk: j fixes the second index of Cell with layout 0, and i moves through the
        ' unit's cells.
        For j = 0 To GWmin1
            ' Redimensioning clears every count and cell list before each unit, so the tallies
            ' never carry over from one unit to the next.
            ReDim Scell(GWidth, 7)
            For i = 0 To GWmin1
                n = Cell(i, j, 0)
                For Svalue = 1 To Len(Grid(n))
                    symbol = Mid(Grid(n), Svalue, 1)
                    ' m is the 1-based position of the symbol in BString, and it selects the row
                    ' of Scell for that symbol.
                    m = InStr(BString, symbol)
                    Scell(m, 0) = Scell(m, 0) + 1
                    ' Only four cell numbers are stored per symbol. A symbol found in five or more
                    ' cells has a count above 4, so it never equals any p from 2 to 4, and the
                    ' slots it lacks are never read.
                    If Scell(m, 0) < 5 Then Scell(m, Scell(m, 0)) = n
                Next Svalue
            Next i
            ' p is the size of the set being tried, and Setmap and targuess are rebuilt for each
            ' size.
            For p = 2 To 4
                ReDim Setmap(GWidth, GWidth)
                c = 0
                ReDim targuess(GWidth)
                For x = 1 To GWidth
                    ' Only symbols that occur in exactly p cells of the unit can belong to a set
                    ' of size p.
                    If Scell(x, 0) = p Then
                        If c = 0 Then
                            c = c + 1
                            Setmap(c, 0) = Setmap(c, 0) + 1
                            Setmap(c, Setmap(c, 0)) = x
                        Else
                            stest = False
                            For k = 1 To c
                                ' A symbol joins a group when its first cell matches the first
                                ' cell of that group's latest member. For example, if symbols 3
                                ' and 7 both sit only in cells 12 and 15, both have first cell 12
                                ' and land in the same group.
                                If Scell(x, 1) = Scell(Setmap(k, Setmap(k, 0)), 1) Then
                                    Setmap(k, 0) = Setmap(k, 0) + 1
                                    Setmap(k, Setmap(k, 0)) = x
                                    stest = True
                                End If
                            Next k
                            ' No existing group matched, so the symbol opens a new group keyed by
                            ' its own first cell.
                            If Not stest Then
                                c = c + 1
                                Setmap(c, 0) = Setmap(c, 0) + 1
                                Setmap(c, Setmap(c, 0)) = x
                            End If
                        End If
                    End If
                Next x
                For i = 1 To c
                    ' Only a group with exactly p members is a candidate; larger or smaller groups
                    ' are passed over.
                    If Setmap(i, 0) = p Then
                        UnitFlag = False
                        'We have a potential Hidden Set so 
                        'pull each cell together to test
                        For k = 1 To p
                            targuess(0) = p
                            ' The member symbol indexes are copied into targuess(1..p) in
                            ' ascending order, because x was scanned upward.
                            targuess(k) = Setmap(i, k)
                        Next k
                        'Read the first cell vale
                        m = targuess(1)
                        'test the remaining cell values
                        For x = 2 To p
                            k = targuess(x)
                            For Svalue = 1 To p
                                ' The cell lists are compared slot by slot. Each list was filled
                                ' in the same scan order, so p symbols in the same p cells give
                                ' identical lists. Any difference marks the group as not a set.
                                If Scell(m, Svalue) <> Scell(k, Svalue) Then UnitFlag = True
                            Next Svalue
                            If UnitFlag Then Exit For
                        Next x
                        'Set Svalue values into answer form
                        ans = ""
                        For Svalue = 1 To p
                            ' ans lists the set's symbols in BString order; it becomes the new
                            ' content of each cell in the set.
                            ans = ans & Mid(BString, targuess(Svalue), 1)
                        Next Svalue
                        'test if all the hidden set values have the proper cell values
                        k = 0
                        For Svalue = 1 To p
                            ' The match is exact string equality, so a cell only counts as already
                            ' reduced when its candidate string equals ans character for
                            ' character.
                            If Grid(Scell(m, Svalue)) = ans Then
                                k = k + 1 'increment the same value counter
                            End If
                        Next Svalue
                        ' When all p cells already hold exactly ans, the set adds nothing, and the
                        ' group is skipped without a log entry.
                        If k = p Then UnitFlag = True
                        If Not UnitFlag Then
                            'Create the SolutionFound
                            ans = ""
                            For Svalue = 1 To p
                                ' Converts a cell number to a row letter and column number. For
                                ' example, with GWidth 9, cell 23 gives q = Int(22/9)+1 = 3 and r
                                ' = 23-18 = 5, so the label is "C5".
                                q = Int((Scell(m, Svalue) - 1) / GWidth) + 1
                                r = Scell(m, Svalue) - (q - 1) * GWidth
                                HintCell(Svalue) = Chr(64 + q) & Trim(Str(r))
                                HintG(Svalue) = Mid(BString, targuess(Svalue), 1)
                                ans = ans & Mid(BString, targuess(Svalue), 1)
                            Next Svalue
                            ' Builds a sentence of the form "The values 3 and 7 are set to field
                            ' [B3] and [B6]".
                            SolutionFound = "The values " & HintG(1)
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and " & HintG(Svalue)
                            Next Svalue
                            SolutionFound = SolutionFound & " are set to field [" & HintCell(1) & "]"
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and [" & HintCell(Svalue) & "]"
                            Next Svalue
                            MakeLog(5, "", 1, SolutionFound, "", "", "")
                            SolveE = True
                            For Svalue = 1 To p
                                ' Each of the p cells is overwritten with ans, dropping every
                                ' other candidate it held. Scell is not rebuilt afterwards, so
                                ' larger p values in the same unit still work from the counts
                                ' taken before this change.
                                Grid(Scell(m, Svalue)) = ans
                            Next Svalue

                            ' MethUsed(1) holds the last method recorded and MethUsed(0) counts
                            ' the changes, so AddUsedMeth runs only when the method differs from
                            ' the previous one.
                            If MethUsed(1) <> SolveMethod Then
                                MethUsed(0) = MethUsed(0) + 1
                                MethUsed(1) = SolveMethod
                                AddUsedMeth()
                            End If

                        End If
                    End If
                Next i
            Next p
        Next j

        ' Second walk: i fixes the first index of Cell with layout 0, and j moves through the
        ' unit; the search itself is identical to the first walk.
        For i = 0 To GWmin1
            ' A second bound of 4 is enough here, since only slots 0 to 4 are ever written.
            ReDim Scell(GWidth, 4)
            For j = 0 To GWmin1
                n = Cell(i, j, 0)
                For Svalue = 1 To Len(Grid(n))
                    symbol = Mid(Grid(n), Svalue, 1)
                    m = InStr(BString, symbol)
                    Scell(m, 0) = Scell(m, 0) + 1
                    If Scell(m, 0) < 5 Then Scell(m, Scell(m, 0)) = n
                Next Svalue
            Next j
            For p = 2 To 4
                ReDim Setmap(GWidth, GWidth)
                c = 0
                ReDim targuess(GWidth)
                For x = 1 To GWidth
                    If Scell(x, 0) = p Then
                        If c = 0 Then
                            c = c + 1
                            Setmap(c, 0) = Setmap(c, 0) + 1
                            Setmap(c, Setmap(c, 0)) = x
                        Else
                            stest = False
                            For k = 1 To c
                                If Scell(x, 1) = Scell(Setmap(k, Setmap(k, 0)), 1) Then
                                    Setmap(k, 0) = Setmap(k, 0) + 1
                                    Setmap(k, Setmap(k, 0)) = x
                                    stest = True
                                End If
                            Next k
                            If Not stest Then
                                c = c + 1
                                Setmap(c, 0) = Setmap(c, 0) + 1
                                Setmap(c, Setmap(c, 0)) = x
                            End If
                        End If
                    End If
                Next x
                ' j is reused as the group index here, because the unit's cells were already
                ' tallied into Scell above.
                For j = 1 To c
                    If Setmap(j, 0) = p Then
                        UnitFlag = False
                        'We have a potential Hidden Set so 
                        'pull each cell together to test
                        For k = 1 To p
                            targuess(0) = p
                            targuess(k) = Setmap(j, k)
                        Next k
                        'Read the first cell vale
                        m = targuess(1)
                        'test the remaining cell values
                        For x = 2 To p
                            k = targuess(x)
                            For Svalue = 1 To p
                                If Scell(m, Svalue) <> Scell(k, Svalue) Then UnitFlag = True
                            Next Svalue
                            If UnitFlag Then Exit For
                        Next x
                        'Set Svalue values into answer form
                        ans = ""
                        For Svalue = 1 To p
                            ans = ans & Mid(BString, targuess(Svalue), 1)
                        Next Svalue
                        'test if all the hidden set values have the proper cell values
                        k = 0
                        For Svalue = 1 To p
                            If Grid(Scell(m, Svalue)) = ans Then
                                k = k + 1 'increment the same value counter
                            End If
                        Next Svalue
                        If k = p Then UnitFlag = True
                        If Not UnitFlag Then
                            'Create the SolutionFound
                            ans = ""
                            For Svalue = 1 To p
                                q = Int((Scell(m, Svalue) - 1) / GWidth) + 1
                                r = Scell(m, Svalue) - (q - 1) * GWidth
                                HintCell(Svalue) = Chr(64 + q) & Trim(Str(r))
                                HintG(Svalue) = Mid(BString, targuess(Svalue), 1)
                                ans = ans & Mid(BString, targuess(Svalue), 1)
                            Next Svalue
                            SolutionFound = "The values " & HintG(1)
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and " & HintG(Svalue)
                            Next Svalue
                            SolutionFound = SolutionFound & " are set to field [" & HintCell(1) & "]"
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and [" & HintCell(Svalue) & "]"
                            Next Svalue
                            MakeLog(5, "", 1, SolutionFound, "", "", "")
                            SolveE = True
                            For Svalue = 1 To p
                                Grid(Scell(m, Svalue)) = ans
                            Next Svalue

                            If MethUsed(1) <> SolveMethod Then
                                MethUsed(0) = MethUsed(0) + 1
                                MethUsed(1) = SolveMethod
                                AddUsedMeth()
                            End If

                        End If
                    End If
                Next j
            Next p
        Next i

        ' Third walk: units come from Cell with layout 1, again with the first index fixed.
        For i = 0 To GWmin1
            ReDim Scell(GWidth, 4)
            For j = 0 To GWmin1
                ' The third index 1 selects the second cell layout, so the same tally and search
                ' runs over that set of units.
                n = Cell(i, j, 1)
                For Svalue = 1 To Len(Grid(n))
                    symbol = Mid(Grid(n), Svalue, 1)
                    m = InStr(BString, symbol)
                    Scell(m, 0) = Scell(m, 0) + 1
                    If Scell(m, 0) < 5 Then Scell(m, Scell(m, 0)) = n
                Next Svalue
            Next j
            For p = 2 To 4
                ReDim Setmap(GWidth, GWidth)
                c = 0
                ReDim targuess(GWidth)
                For x = 1 To GWidth
                    If Scell(x, 0) = p Then
                        If c = 0 Then
                            c = c + 1
                            Setmap(c, 0) = Setmap(c, 0) + 1
                            Setmap(c, Setmap(c, 0)) = x
                        Else
                            stest = False
                            For k = 1 To c
                                If Scell(x, 1) = Scell(Setmap(k, Setmap(k, 0)), 1) Then
                                    Setmap(k, 0) = Setmap(k, 0) + 1
                                    Setmap(k, Setmap(k, 0)) = x
                                    stest = True
                                End If
                            Next k
                            If Not stest Then
                                c = c + 1
                                Setmap(c, 0) = Setmap(c, 0) + 1
                                Setmap(c, Setmap(c, 0)) = x
                            End If
                        End If
                    End If
                Next x
                For j = 1 To c
                    If Setmap(j, 0) = p Then
                        UnitFlag = False
                        'We have a potential Hidden Set so 
                        'pull each cell together to test
                        For k = 1 To p
                            targuess(0) = p
                            targuess(k) = Setmap(j, k)
                        Next k
                        'Read the first cell vale
                        m = targuess(1)
                        'test the remaining cell values
                        For x = 2 To p
                            k = targuess(x)
                            For Svalue = 1 To p
                                If Scell(m, Svalue) <> Scell(k, Svalue) Then UnitFlag = True
                            Next Svalue
                            If UnitFlag Then Exit For
                        Next x
                        'Set Svalue values into answer form
                        ans = ""
                        For Svalue = 1 To p
                            ans = ans & Mid(BString, targuess(Svalue), 1)
                        Next Svalue
                        'test if all the hidden set values have the proper cell values
                        k = 0
                        For Svalue = 1 To p
                            If Grid(Scell(m, Svalue)) = ans Then
                                k = k + 1 'increment the same value counter
                            End If
                        Next Svalue
                        If k = p Then UnitFlag = True
                        If Not UnitFlag Then
                            'Create the SolutionFound
                            ans = ""
                            For Svalue = 1 To p
                                q = Int((Scell(m, Svalue) - 1) / GWidth) + 1
                                r = Scell(m, Svalue) - (q - 1) * GWidth
                                HintCell(Svalue) = Chr(64 + q) & Trim(Str(r))
                                HintG(Svalue) = Mid(BString, targuess(Svalue), 1)
                                ans = ans & Mid(BString, targuess(Svalue), 1)
                            Next Svalue
                            SolutionFound = "The values " & HintG(1)
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and " & HintG(Svalue)
                            Next Svalue
                            SolutionFound = SolutionFound & " are set to field [" & HintCell(1) & "]"
                            For Svalue = 2 To p
                                SolutionFound = SolutionFound & " and [" & HintCell(Svalue) & "]"
                            Next Svalue
                            MakeLog(5, "", 1, SolutionFound, "", "", "")
                            SolveE = True
                            For Svalue = 1 To p
                                Grid(Scell(m, Svalue)) = ans
                            Next Svalue

                            If MethUsed(1) <> SolveMethod Then
                                MethUsed(0) = MethUsed(0) + 1
                                MethUsed(1) = SolveMethod
                                AddUsedMeth()
                            End If

                        End If
                    End If
                Next j
            Next p
        Next i

    End Function

    ''' <summary>
    ''' Searches for four cells whose two-symbol strings are identical and that sit at the corners
    ''' of a rectangle spanning two rows (first pass) or two columns (second pass) within one band
    ''' of GridSize lines. When it finds one, it logs the two diagonal corners k and p and rewrites
    ''' only k. Its partner cells keep both symbols.
    ''' </summary>
    Private Function SolveF() As Boolean
        Dim i, j, s1, s2, p, r, q, k, m, n As Integer
        Dim S1Hint, S2Hint As String
        SolveMethod = 6
        ' First pass: i is a row and j a column of the row-major numbering.
        For i = 0 To GWmin1
            ' Skips any row where (i+1) Mod GridSize is 0, which is the last row of each band
            ' because no later row of the band is left. With GridSize 3, rows 2, 5 and 8 are
            ' skipped.
            If (i + 1) Mod GridSize > 0 Then
                For j = 0 To GWmin1 - 1
                    ' k is the cell at row i, column j. For example, GWidth 9, i = 1 and j = 2
                    ' give k = 12.
                    k = i * GWidth + 1 + j
                    If Len(Grid(k)) = 2 Then
                        ' s1 stops at GWmin1 - j, so m = k + s1 stays in row i.
                        For s1 = 1 To GWmin1 - j
                            m = k + s1
                            If Grid(k) = Grid(m) Then
                                ' s2 keeps the second row inside the same band. With GridSize 3, i
                                ' = 0 allows s2 of 1 or 2, while i = 1 allows only 1.
                                For s2 = 1 To GridSize - ((i + 1) Mod GridSize)
                                    n = k + s2 * GWidth
                                    If Grid(k) = Grid(n) Then
                                        ' p is the fourth corner: the row of n and the column of
                                        ' m.
                                        p = n + s1
                                        If Grid(k) = Grid(p) Then
                                            If MethUsed(1) <> SolveMethod Then
                                                MethUsed(0) = MethUsed(0) + 1
                                                MethUsed(1) = SolveMethod
                                                AddUsedMeth()
                                            End If
                                            ' Labels are taken for the diagonal corners k and p
                                            ' only, using the same row-letter and column-number
                                            ' scheme as the other steps.
                                            q = Int((k - 1) / GWidth) + 1
                                            r = k - (q - 1) * GWidth
                                            S1Hint = Chr(64 + q) & Trim(Str(r))

                                            q = Int((p - 1) / GWidth) + 1
                                            r = p - (q - 1) * GWidth
                                            S2Hint = Chr(64 + q) & Trim(Str(r))
                                            MakeLog(6, "", 1, S1Hint, S2Hint, "", "")
                                            ' Only corner k is rewritten, and SolveF reports a
                                            ' change as soon as this happens.
                                            Grid(k) = LeftChar(Grid(k), 1)
                                            SolveF = True
                                            ' In hint mode the function stops at the first
                                            ' finding, after logging it but before SetGrid runs.
                                            If GotHint Then Exit Function
                                            SetGrid(k)
                                        End If
                                    End If
                                Next s2
                            End If
                        Next s1
                    End If
                Next j
            End If
        Next i

        ' Second pass, transposed: k = i+1+j*GWidth is column i, row j. m moves down the column,
        ' and n moves right within the same stack of GridSize columns.
        For i = 0 To GWmin1
            If (i + 1) Mod GridSize > 0 Then
                For j = 0 To GWmin1 - 1
                    k = i + 1 + j * GWidth
                    If Len(Grid(k)) = 2 Then
                        For s1 = 1 To GWmin1 - j
                            ' Stepping by whole multiples of GWidth keeps m in column i; the bound
                            ' GWmin1 - j keeps it inside the grid.
                            m = k + s1 * GWidth
                            If Grid(k) = Grid(m) Then
                                For s2 = 1 To GridSize - ((i + 1) Mod GridSize)
                                    n = k + s2
                                    If Grid(k) = Grid(n) Then
                                        p = n + s1 * GWidth
                                        If Grid(k) = Grid(p) Then
                                            If MethUsed(1) <> SolveMethod Then
                                                MethUsed(0) = MethUsed(0) + 1
                                                MethUsed(1) = SolveMethod
                                                AddUsedMeth()
                                            End If
                                            q = Int((k - 1) / GWidth) + 1
                                            r = k - (q - 1) * GWidth
                                            S1Hint = Chr(64 + q) & Trim(Str(r))
                                            q = Int((p - 1) / GWidth) + 1
                                            r = p - (q - 1) * GWidth
                                            S2Hint = Chr(64 + q) & Trim(Str(r))
                                            MakeLog(6, "", 1, S1Hint, S2Hint, "", "")
                                            Grid(k) = LeftChar(Grid(k), 1)
                                            SolveF = True
                                            If GotHint Then Exit Function
                                            SetGrid(k)
                                        End If
                                    End If
                                Next s2
                            End If
                        Next s1
                    End If
                Next j
            End If
        Next i

    End Function

    ''' <summary>
    ''' Eliminates naked pairs. When two cells of a unit hold the same two symbols, those symbols
    ''' must go to those two cells, so both are removed from every other cell of that unit. The
    ''' three passes use the same three unit walks as SolveE.
    ''' </summary>
    Private Function SolveG() As Boolean
        Dim m, n, blk, c, r, q, p, y, remove As Integer
        Dim Hstr, Hstr1 As String
        Dim tchar(1) As String
        Dim CellB, CellR, CellE As String
        Dim EliminationFound As Boolean
        SolveMethod = 7
        ' First pass: blk fixes the first index of Cell with layout 0, and n and m are positions
        ' within the unit.
        For blk = 0 To GWmin1
            For n = 0 To GWmin1 - 1
                Hstr = Grid(Cell(blk, n, 0))
                ' Only a two-symbol cell can start a pair.
                If Len(Hstr) = 2 Then
                    ' m starts after n, so each pair of positions is examined once.
                    For m = n + 1 To GWmin1
                        Hstr1 = Grid(Cell(blk, m, 0))
                        If Hstr1 = Hstr Then
                            ' Reset for each pair, so the pair's header log is written once, and
                            ' only if at least one symbol is actually removed.
                            EliminationFound = False
                            tchar(0) = LeftChar(Hstr, 1)
                            tchar(1) = RightChar(Hstr, 1)
                            For c = 0 To GWmin1
                                ' The two pair cells themselves are never edited.
                                If c <> n And c <> m Then
                                    p = Cell(blk, c, 0)
                                    For y = 0 To 1
                                        ' Each of the pair's two symbols is tested and removed
                                        ' separately, so a cell holding both loses both.
                                        If InStr(Grid(p), tchar(y)) > 0 Then
                                            If MethUsed(1) <> SolveMethod Then
                                                MethUsed(0) = MethUsed(0) + 1
                                                MethUsed(1) = SolveMethod
                                                AddUsedMeth()
                                            End If
                                            If Not EliminationFound Then
                                                r = Int((Cell(blk, n, 0) - 1) / GWidth) + 1
                                                q = Cell(blk, n, 0) - (r - 1) * GWidth
                                                CellR = Chr(64 + r) & Trim(Str(q))
                                                r = Int((Cell(blk, m, 0) - 1) / GWidth) + 1
                                                q = Cell(blk, m, 0) - (r - 1) * GWidth
                                                CellB = Chr(64 + r) & Trim(Str(q))
                                                ' The "R" tag, the pair string and both pair-cell
                                                ' labels form the header entry, and the removal
                                                ' entries follow it.
                                                MakeLog(7, "R", 0, Hstr, CellR, CellB, "")
                                                EliminationFound = True
                                            End If
                                            ' remove is the position of the symbol inside the
                                            ' target cell's string.
                                            remove = InStr(Grid(p), tchar(y))
                                            ' Cuts the symbol out: the part before it, taken
                                            ' through LeftChar, is joined to Mid of the string
                                            ' from remove+1 onward.
                                            Grid(p) = LeftChar(Grid(p), remove - 1) & Mid(Grid(p), remove + 1)
                                            SolveG = True
                                            ' Each removal is logged with the target cell number p
                                            ' and the symbol taken out.
                                            MakeLog(7, "", p, tchar(y), "", "", "")
                                            ' A cell left with one symbol is solved. In hint mode
                                            ' the function returns here, before SetGrid.
                                            If Len(Grid(p)) = 1 Then
                                                If GotHint Then Exit Function
                                                SetGrid(p)
                                            End If
                                        End If
                                    Next y
                                End If
                            Next c
                        End If
                    Next m
                End If
            Next n
        Next blk

        ' Second pass: c fixes the second index of Cell with layout 0. blk is reused as the moving
        ' first index, so the test against n and m compares positions.
        For c = 0 To GWmin1
            For n = 0 To GWmin1 - 1
                Hstr = Grid(Cell(n, c, 0))
                If Len(Hstr) = 2 Then
                    For m = n + 1 To GWmin1
                        Hstr1 = Grid(Cell(m, c, 0))
                        If Hstr1 = Hstr Then
                            EliminationFound = False
                            tchar(0) = LeftChar(Hstr, 1)
                            tchar(1) = RightChar(Hstr, 1)
                            For blk = 0 To GWmin1
                                If blk <> n And blk <> m Then
                                    p = Cell(blk, c, 0)
                                    For y = 0 To 1
                                        If InStr(Grid(p), tchar(y)) > 0 Then
                                            If MethUsed(1) <> SolveMethod Then
                                                MethUsed(0) = MethUsed(0) + 1
                                                MethUsed(1) = SolveMethod
                                                AddUsedMeth()
                                            End If
                                            If Not EliminationFound Then
                                                r = Int((Cell(n, c, 0) - 1) / GWidth) + 1
                                                q = Cell(n, c, 0) - (r - 1) * GWidth
                                                CellR = Chr(64 + r) & Trim(Str(q))
                                                r = Int((Cell(m, c, 0) - 1) / GWidth) + 1
                                                q = Cell(m, c, 0) - (r - 1) * GWidth
                                                CellB = Chr(64 + r) & Trim(Str(q))
                                                ' The "C" tag marks a header entry from this pass.
                                                MakeLog(7, "C", 0, Hstr, CellR, CellB, "")
                                                EliminationFound = True
                                            End If
                                            remove = InStr(Grid(p), tchar(y))
                                            Grid(p) = LeftChar(Grid(p), remove - 1) & Mid(Grid(p), remove + 1)
                                            SolveG = True
                                            MakeLog(7, "", p, tchar(y), "", "", "")
                                            If Len(Grid(p)) = 1 Then
                                                If GotHint Then Exit Function
                                                SetGrid(p)
                                            End If
                                        End If
                                    Next y
                                End If
                            Next blk
                        End If
                    Next m
                End If
            Next n
        Next c

        ' Third pass over the layout-1 units, with blk fixing the first index.
        For blk = 0 To GWmin1
            For n = 0 To GWmin1 - 1
                Hstr = Grid(Cell(blk, n, 1))
                If Len(Hstr) = 2 Then
                    For m = n + 1 To GWmin1
                        Hstr1 = Grid(Cell(blk, m, 1))
                        If Hstr1 = Hstr Then
                            EliminationFound = False
                            tchar(0) = LeftChar(Hstr, 1)
                            tchar(1) = RightChar(Hstr, 1)
                            For c = 0 To GWmin1
                                If c <> n And c <> m Then
                                    p = Cell(blk, c, 1)
                                    For y = 0 To 1
                                        If InStr(Grid(p), tchar(y)) > 0 Then
                                            If MethUsed(1) <> SolveMethod Then
                                                MethUsed(0) = MethUsed(0) + 1
                                                MethUsed(1) = SolveMethod
                                                AddUsedMeth()
                                            End If
                                            If Not EliminationFound Then
                                                r = Int((Cell(blk, n, 1) - 1) / GWidth) + 1
                                                q = Cell(blk, n, 1) - (r - 1) * GWidth
                                                CellR = Chr(64 + r) & Trim(Str(q))
                                                r = Int((Cell(blk, m, 1) - 1) / GWidth) + 1
                                                q = Cell(blk, m, 1) - (r - 1) * GWidth
                                                CellB = Chr(64 + r) & Trim(Str(q))
                                                ' This pass also labels the unit's first cell,
                                                ' Cell(blk, 0, 1), and passes it to the log as CellE
                                                ' together with the "B" tag.
                                                r = Int((Cell(blk, 0, 1) - 1) / GWidth) + 1
                                                q = Cell(blk, 0, 1) - (r - 1) * GWidth
                                                CellE = Chr(64 + r) & Trim(Str(q))
                                                MakeLog(7, "B", 0, Hstr, CellR, CellB, CellE)
                                                EliminationFound = True
                                            End If
                                            remove = InStr(Grid(p), tchar(y))
                                            Grid(p) = LeftChar(Grid(p), remove - 1) & Mid(Grid(p), remove + 1)
                                            SolveG = True
                                            MakeLog(7, "", p, tchar(y), "", "", "")
                                            ' As in the other passes, a cell reduced to one symbol
                                            ' is handed to SetGrid unless hint mode ends the
                                            ' search first.
                                            If Len(Grid(p)) = 1 Then
                                                If GotHint Then Exit Function
                                                SetGrid(p)
                                            End If
                                        End If
                                    Next y
                                End If
                            Next c
                        End If
                    Next m
                End If
            Next n
        Next blk
    End Function
End Class
