' Candidate-elimination steps for a number-placement puzzle all work on the shared array Grid,
' where each cell holds a string of its remaining candidate characters taken from BString and a
' single character means the cell is solved. SolveA restores the start values, SolveB places
' values that have only one possible cell in a group, row or column, and SolveC and SolveD remove
' candidates that are locked between a line and a group. Each step sets SolveMethod and records a
' change of method through MethUsed and AddUsedMeth. Each step writes its reasoning with MakeLog
' and passes every newly solved cell to SetGrid. When GotHint is set, the Boolean steps return at
' their first result, so that result can be reported as a hint.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form1
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Copies each one-character start value into its cell when Grid still holds several candidates
    ''' there, and calls SetGrid for that cell; cells that are already down to one character are
    ''' skipped, so SetGrid is not run for them again.
    ''' </summary>
    Private Sub SolveA()
        'set any grid with only one possibility
        Dim J As Integer

        SolveMethod = 1

        For J = 1 To GNum
            If Len(StartGrid(J)) = 1 And Len(Grid(J)) > 1 Then
                Grid(J) = StartGrid(J)
                SetGrid(J)
            End If
        Next J

    End Sub
    ''' <summary>
    ''' Finds candidates that occur in exactly one unsolved cell of a group, row or column, and
    ''' places them. Returns True if anything was found; in hint mode it returns at the first find
    ''' without changing Grid.
    ''' </summary>
    Private Function SolveB() As Boolean
        Dim S As String
        Dim I, C, Temp As Integer
        Dim G, Row As Integer
        Dim Num As String
        Dim FoundOne As Boolean
        ' Column 0 counts the unsolved cells in the current unit that hold each candidate, and
        ' column 1 keeps the last such cell; the array is sized 0 to GWidth so BString positions 1
        ' to GWidth index it directly.
        Dim FoundCount(GWidth, 1) As Integer
        Dim X, Y As Integer

        SolveMethod = 2
        SolveB = False

        'look along grid groups
        For X = 0 To GWmin1
            ' The same group is scanned again after a placement, because the placed cell now has
            ' one character and drops out of the counts; the loop ends when a pass places nothing.
            Do
                For Y = 0 To GWmin1
                   
                    G = Cell(X, Y, 1)
                    If Len(Grid(G)) <> 1 Then
                        For I = 1 To Len(Grid(G))
                            ' Temp is the candidate's 1-based position in BString and serves as
                            ' its row in FoundCount.
                            Temp = InStr(BString, Mid(Grid(G), I, 1))
                            FoundCount(Temp, 0) = FoundCount(Temp, 0) + 1
                            FoundCount(Temp, 1) = G
                        Next I
                    End If
                Next Y
                FoundOne = False
                For I = 1 To GWidth
                    ' A count of exactly 1 means the candidate has only one possible cell in this
                    ' unit; a count of 0 means no unsolved cell holds it, so it is ignored.
                    If FoundCount(I, 0) = 1 Then
                        ' MethUsed(1) remembers the last method recorded, so a run of finds by the
                        ' same method is counted and passed to AddUsedMeth only once.
                        If MethUsed(1) <> SolveMethod Then
                            MethUsed(0) = MethUsed(0) + 1
                            MethUsed(1) = SolveMethod
                            AddUsedMeth()
                        End If
                        Num = Mid(BString, I, 1)
                        G = FoundCount(I, 1)
                        ' The group is labelled by its first cell: with GWidth 9, cell 31 gives
                        ' Row = Int(30/9) = 3 and C = 30 - 27 = 3, so S = "D4".
                        Temp = Cell(X, 0, 1)
                        Row = Int((Temp - 1) / GWidth)
                        C = Temp - 1 - Row * GWidth
                        S = Chr(65 + Row) & Trim(Str(C + 1))
                        MakeLog(2, "B", G, Num, S, "", "")
                        SolveB = True
                        ' Hint mode stops after logging, before Grid is changed.
                        If GotHint Then Exit Function
                        Grid(G) = Num
                        SetGrid(G)
                        FoundOne = True
                    End If
                    ' The count is cleared for every candidate, found or not, so the next pass or
                    ' unit starts from zero; column 1 is simply overwritten.
                    FoundCount(I, 0) = 0
                Next I
            Loop While FoundOne
        Next X

        'look along grid rows
        For X = 0 To GWmin1
            Do
                For Y = 0 To GWmin1
                    ' Rows use the same counting as groups, but their log entries carry no label.
                    G = Cell(X, Y, 0)
                    If Len(Grid(G)) <> 1 Then
                        For I = 1 To Len(Grid(G))
                            Temp = InStr(BString, Mid(Grid(G), I, 1))
                            FoundCount(Temp, 0) = FoundCount(Temp, 0) + 1
                            FoundCount(Temp, 1) = G
                        Next I
                    End If
                Next Y
                FoundOne = False
                For I = 1 To GWidth
                    If FoundCount(I, 0) = 1 Then
                        If MethUsed(1) <> SolveMethod Then
                            MethUsed(0) = MethUsed(0) + 1
                            MethUsed(1) = SolveMethod
                            AddUsedMeth()
                        End If
                        Num = Mid(BString, I, 1)
                        G = FoundCount(I, 1)
                        MakeLog(2, "R", G, Num, "", "", "")
                        SolveB = True
                        If GotHint Then Exit Function
                        Grid(G) = Num
                        SetGrid(G)
                        FoundOne = True
                    End If
                    FoundCount(I, 0) = 0
                Next I
            Loop While FoundOne
        Next X

        'look along grid columns
        For X = 0 To GWmin1
            Do
                For Y = 0 To GWmin1
                    ' Swapping the Cell arguments walks column X instead of row X.
                    G = Cell(Y, X, 0)
                    If Len(Grid(G)) <> 1 Then
                        For I = 1 To Len(Grid(G))
                            Temp = InStr(BString, Mid(Grid(G), I, 1))
                            FoundCount(Temp, 0) = FoundCount(Temp, 0) + 1
                            FoundCount(Temp, 1) = G
                        Next I
                    End If
                Next Y
                FoundOne = False
                For I = 1 To GWidth
                    If FoundCount(I, 0) = 1 Then
                        If MethUsed(1) <> SolveMethod Then
                            MethUsed(0) = MethUsed(0) + 1
                            MethUsed(1) = SolveMethod
                            AddUsedMeth()
                        End If
                        Num = Mid(BString, I, 1)
                        G = FoundCount(I, 1)
                        MakeLog(2, "C", G, Num, "", "", "")
                        SolveB = True
                        If GotHint Then Exit Function
                        Grid(G) = Num
                        SetGrid(G)
                        FoundOne = True
                    End If
                    FoundCount(I, 0) = 0
                Next I
            Loop While FoundOne
        Next X
    End Function
	''' <summary>
	''' For each row and then each column, finds a candidate whose unsolved cells all lie in a
	''' single group, and removes it from the rest of that group. Returns True once any candidate is
	''' removed; otherwise the result stays False.
	''' </summary>
	Private Function SolveC() As Boolean
		Dim P, Q, T, Y, C, C2 As Integer
        Dim S As String
        Dim G, G2 As Integer
        Dim GF() As String
        Dim C3 As Integer
        Dim R As Integer
        Dim FoundOne As Boolean

        SolveMethod = 3

        'look for any number is only possible in one group square of a row
        For P = 0 To GWmin1
            ' GF(i) collects the distinct group segments, Int(Q/GridSize), in which candidate i
            ' still appears in row P; ReDim clears it for each row.
            ReDim GF(GWidth)
            For Q = 0 To GWmin1
                G = Cell(P, Q, 0)
                If Len(Grid(G)) > 1 Then
                    For C = 1 To Len(Grid(G))
                        S = Mid(Grid(G), C, 1)
                        C2 = InStr(BString, S)
                        ' Q/GridSize is a floating-point division, so with GridSize 3 and Q = 7,
                        ' Int gives 2; a segment is appended only if it is not already present.
                        If InStr(GF(C2), Trim(Str(Int(Q / GridSize)))) = 0 Then
                            GF(C2) = GF(C2) & Trim(Str(Int(Q / GridSize)))
                        End If
                    Next C
                End If
            Next Q

            'look for a group square with only one number possiblity
            For T = 1 To GWidth
                ' A length of 1 means every unsolved cell in the row that holds the candidate lies
                ' in one segment; a candidate with no such cells leaves an empty string and is
                ' skipped.
                If Len(GF(T)) = 1 Then
                    ' Group index example: with GridSize 3, P = 4 and GF = "2", Y = Int(4/3)*3 + 2
                    ' = 5.
                    Y = Int(P / GridSize) * GridSize + CInt(GF(T))
                    FoundOne = False
                    S = Mid(BString, T, 1)

                    'remove that number from every other grid square in that value of Y
                    For Q = 0 To GWmin1
                        G2 = Cell(Y, Q, 1)

                        'only if not same as current row
                        If Int((G2 - 1) / GWidth) <> P Then
                            C3 = InStr(Grid(G2), S)
                            If C3 > 0 Then
                                If MethUsed(1) <> SolveMethod Then
                                    MethUsed(0) = MethUsed(0) + 1
                                    MethUsed(1) = SolveMethod
                                    AddUsedMeth()
                                End If
                                ' FoundOne is reset for each candidate, so the explanatory entry
                                ' is logged once before that candidate's removals.
                                If FoundOne = False Then
                                    'there is one of this number
                                    'but only in a group square
                                    'in this row
                                    MakeLog(3, "R", Cell(Y, 0, 1), S, Chr(65 + P), "", "")
                                    FoundOne = True
                                    SolveC = True
                                End If
                                R = InStr(Grid(G2), S)
                                ' Splices out the character at position R, which is the same
                                ' position as C3.
                                Grid(G2) = LeftChar(Grid(G2), R - 1) & Mid(Grid(G2), R + 1)
                                ' Only a cell left with one candidate is logged and passed to
                                ' SetGrid; in hint mode the function returns here with the removal
                                ' already made.
                                If Len(Grid(G2)) = 1 Then
                                    MakeLog(3, "", G2, S, "", "", "")
                                    If GotHint Then Exit Function
                                    SetGrid(G2)
                                End If
                            End If
                        End If
                    Next Q
                End If
            Next T
        Next P

        'look for any number is only possible in one group square of a column
        For P = 0 To GWmin1
            ReDim GF(GWidth)
            For Q = 0 To GWmin1
                G = Cell(Q, P, 0)
                If Len(Grid(G)) > 1 Then
                    For C = 1 To Len(Grid(G))
                        S = Mid(Grid(G), C, 1)
                        C2 = InStr(BString, S)
                        If InStr(GF(C2), Trim(Str(Int(Q / GridSize)))) = 0 Then
                            GF(C2) = GF(C2) & Trim(Str(Int(Q / GridSize)))
                        End If
                    Next C
                End If
            Next Q

            'look for a group square with only one number possiblity
            For T = 1 To GWidth
                If Len(GF(T)) = 1 Then
                    ' Group index example for columns: with GridSize 3, P = 4 and GF = "2", Y =
                    ' Int(4/3) + 2*3 = 7.
                    Y = Int(P / GridSize) + CInt(GF(T)) * GridSize
                    FoundOne = False
                    S = Mid(BString, T, 1)

                    'remove that number from every other grid square in that value of Y
                    For Q = 0 To GWmin1
                        G2 = Cell(Y, Q, 1)

                        'only if not same as current column
                        If ((G2 - 1) Mod GridSize) <> P Mod GridSize Then
                            C3 = InStr(Grid(G2), S)
                            If C3 > 0 Then
                                If MethUsed(1) <> SolveMethod Then
                                    MethUsed(0) = MethUsed(0) + 1
                                    MethUsed(1) = SolveMethod
                                    AddUsedMeth()
                                End If
                                If FoundOne = False Then
                                    'there is one of this number
                                    'but only in a group square
                                    'in this column
                                    MakeLog(3, "C", Cell(Y, 0, 1), S, Trim(Str(P + 1)), "", "")
                                    FoundOne = True
                                    SolveC = True
                                End If
                                R = InStr(Grid(G2), S)
                                Grid(G2) = LeftChar(Grid(G2), R - 1) & Mid(Grid(G2), R + 1)
                                If Len(Grid(G2)) = 1 Then
                                    MakeLog(3, "", G2, S, "", "", "")
                                    If GotHint Then Exit Function
                                    SetGrid(G2)
                                End If
                            End If
                        End If
                    Next Q
                End If
            Next T
        Next P

	End Function

	''' <summary>
	''' For each group, finds a candidate that lies in only one row or one column of that group, and
	''' removes it from the rest of that line outside the group. Returns True once any candidate is
	''' removed.
	''' </summary>
	Private Function SolveD() As Boolean
        Dim R, Q, X, Pos, R2 As Integer

        SolveMethod = 4

        Dim S As String
        Dim I As Integer
        Dim Temp As Integer
        Dim Row As Integer
        Dim Col As Integer
        Dim G As Integer
        Dim GF() As String
        Dim GF2() As String
        Dim FoundOne As Boolean

        For R = 0 To GWmin1

            ReDim GF(GWidth)
            ReDim GF2(GWidth)

            For Q = 0 To GWmin1

                G = Cell(R, Q, 1)

                If Len(Grid(G)) > 1 Then

                    ' With this numbering, Col holds the row index of G and Row holds its column
                    ' index, so GF collects row indices and GF2 collects column indices for each
                    ' candidate.
                    Col = Int((G - 1) / GWidth)
                    Row = G - 1 - Col * GWidth

                    'save all columns and rows in which the possibilities lie

                    For I = 1 To Len(Grid(G))

                        S = Mid(Grid(G), I, 1)
                        Temp = InStr(BString, S)

                        'column
                        If InStr(GF(Temp), Trim(Str(Col))) = 0 Then
                            GF(Temp) = GF(Temp) & Trim(Str(Col))
                        End If

                        'row
                        If InStr(GF2(Temp), Trim(Str(Row))) = 0 Then
                            GF2(Temp) = GF2(Temp) & Trim(Str(Row))
                        End If

                    Next I

                End If

            Next Q

            'look for a number that appears more than once in a group square for either the
            'rows or the columes.  If a number only appears in one column or row of a group
            'square, then the number can be removed from all other group squares in that
            'column or row, but NOT the original group square.

            For I = 1 To GWidth

                FoundOne = False

                ' A length of 1 means the candidate is confined to one line within this group; its
                ' other occurrences on that line can be removed.
                If Len(GF(I)) = 1 Then ' only one row or column

                    Col = Val(GF(I))

                    ' Example: with group R = 5 and GridSize 3, Row = 2, so positions X = 6 to 8
                    ' on the line are skipped.
                    Row = R Mod GridSize
                    '^^^^ this value in the group determines which cells to ignore when searcing
                    'the column.

                    S = Mid(BString, I, 1)

                    'remove the number in the column from all squares in the column except
                    'for those in the group square

                    For X = 0 To GWmin1

                        'column

                        If (Int(X / GridSize) <> Row) Then

                            ' The line is walked with mode 0, as in the row scan of SolveB, and
                            ' Chr(65 + Col) labels it with the same row letters.
                            G = Cell(Col, X, 0)

                            If Len(Grid(G)) > 1 Then

                                Pos = InStr(Grid(G), S)

                                If Pos > 0 Then

                                    If MethUsed(1) <> SolveMethod Then
                                        MethUsed(0) = MethUsed(0) + 1
                                        MethUsed(1) = SolveMethod
                                        AddUsedMeth()
                                    End If

                                    If FoundOne = False Then MakeLog(4, "R", Cell(R, 0, 1), S, Chr(65 + Col), "", "")

                                    FoundOne = True
                                    SolveD = True
                                    R2 = InStr(Grid(G), S)
                                    Grid(G) = LeftChar(Grid(G), R2 - 1) & Mid(Grid(G), R2 + 1)

                                    ' Every single removal is logged here, unlike SolveC, which
                                    ' logs a cell only when it is left with one candidate.
                                    MakeLog(4, "", G, S, "", "", "")
                                    If Len(Grid(G)) = 1 Then
                                        If GotHint Then Exit Function
                                        SetGrid(G)
                                    End If

                                End If

                            End If

                        End If

                    Next X

                End If
            Next I
            For I = 1 To GWidth

                FoundOne = False

                If Len(GF2(I)) = 1 Then ' only one row or column

                    Col = Val(GF2(I))

                    ' Example: with group R = 5 and GridSize 3, Row = Int(5/3) = 1, so positions X
                    ' = 3 to 5 of the column are skipped.
                    Row = Int(R / GridSize)
                    '^^^^ this value in the group determines which cells to ignore when searcing
                    'the column.

                    S = Mid(BString, I, 1)

                    'remove the number in the column from all squares in the column except
                    'for those in the group square

                    For X = 0 To GWmin1

                        'column

                        If (Int(X / GridSize) <> Row) Then

                            G = Cell(X, Col, 0)

                            If Len(Grid(G)) > 1 Then

                                Pos = InStr(Grid(G), S)

                                If Pos > 0 Then

                                    If MethUsed(1) <> SolveMethod Then
                                        MethUsed(0) = MethUsed(0) + 1
                                        MethUsed(1) = SolveMethod
                                        AddUsedMeth()
                                    End If

                                    ' The column is labelled by its 1-based number, and this entry
                                    ' is logged once per candidate before its removals.
                                    If FoundOne = False Then MakeLog(4, "C", Cell(R, 0, 1), S, Trim(Str(Col + 1)), "", "")

                                    FoundOne = True
                                    SolveD = True
                                    R2 = InStr(Grid(G), S)
                                    Grid(G) = LeftChar(Grid(G), R2 - 1) & Mid(Grid(G), R2 + 1)

                                    MakeLog(4, "", G, S, "", "", "")
                                    If Len(Grid(G)) = 1 Then
                                        If GotHint Then Exit Function
                                        SetGrid(G)
                                    End If

                                End If

                            End If

                        End If

                    Next X
                End If

            Next I

        Next R

	End Function

End Class
