' Handles the main window's menu commands: board edits, five numbered save slots, autosave,
' persisted settings, pencil-mark filling and freehand crayon drawing. The handlers share
' form-level state: mySettings, myGrid, changedSinceSave, gamePath and the crayon and board
' bitmaps with their Graphics objects. Most handlers change that state, update the menu checkmarks
' and then call updatePicBoard to refresh the display. saveGrid and loadGrid write and read
' Grid{n}.txt under gamePath, and loadSettings reads Settings.txt before applySettings copies the
' values onto the menus. Crayon strokes are drawn segment by segment into crayonMarksGraphics, and
' each changed rectangle is then copied onto boardBuffer.
Imports System.Drawing, System.Drawing.Imaging, System.Threading, System.Math, System.Windows.Forms
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Function to check if any timers are enabled
    Public Function anyTimersAreEnabled() As Boolean
        ' Reports True when at least one of these four timers is running. autoSaveTimer is not
        ' part of the check. Or rather than OrElse means all four Enabled properties are read,
        ' which does no harm because reading them has no side effects.
        If revealMistakesTimer.Enabled Or _
        hintBlinkTimer.Enabled Or _
        scrollTimer.Enabled Or _
        transitionTimer.Enabled Then


            Return True
        Else
            Return False
        End If
    End Function

#Region "Menu Click Event Handlers"

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Closing the form raises its normal closing events, so any close-time work runs through
        ' them rather than here.
        Me.Close()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' version is a form-level value; it is only shown here.
        MsgBox("SuperDoku" & vbCrLf & "Version " & version, MsgBoxStyle.Information, "About SuperDoku")
    End Sub

    'Switches the value of the checkmark and redraws every square in its new style
    Private Sub mnuBoldSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoldSelected.Click
        switchChecked(mnuBoldSelected)
        ' The toggle must come first because the new Checked state is read back into the setting.
        ' Reversing the two lines would store the old value.
        mySettings.boldSelected = mnuBoldSelected.Checked
        updatePicBoard(True)
    End Sub

    Private Sub mnuBoldOriginalGame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoldOriginalGame.Click
        switchChecked(mnuBoldOriginalGame)
        mySettings.boldOriginalGame = mnuBoldOriginalGame.Checked
        updatePicBoard(True)
    End Sub

    Private Sub mnuClearPencilMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearPencilMarks.Click
        ' Clears every pencil mark on all 81 cells. The digit index runs from 1 to 9, so index 0
        ' of the third dimension is never touched. Board values stay as they are.
        For x As Integer = 0 To 8
            For y As Integer = 0 To 8
                For z As Integer = 1 To 9
                    myGrid.PencilMarks(x, y, z) = False
                Next
            Next
        Next
        updatePicBoard(False)
    End Sub

    'Takes the puzzle back to its original squares
    Private Sub mnuResetSudoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetSudoku.Click
        For x As Integer = 0 To 8
            For y As Integer = 0 To 8
                ' Only cells the player may edit lose their value and marks, so the given clues
                ' survive the reset.
                If myGrid.BoardPosIsEditable(x, y) Then
                    myGrid.Board(x, y) = 0
                    For z As Integer = 1 To 9
                        myGrid.PencilMarks(x, y, z) = False
                    Next
                End If
            Next
        Next
        updatePicBoard(False)
    End Sub

    'Empties the board so the user can enter a puzzle of their own
    Private Sub mnuClearSudoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearSudoku.Click
        ' boardIsSolved is cleared after Init_Sudoku so the emptied board is not treated as
        ' finished.
        Init_Sudoku()
        myGrid.boardIsSolved = False
        updatePicBoard(True)
    End Sub

    'The squares now filled in become the fixed squares of a new game
    Private Sub mnuBurnGridAsNewGame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBurnGridAsNewGame.Click
        For x As Integer = 0 To 8
            For y As Integer = 0 To 8
                ' A filled cell becomes fixed and an empty one becomes editable. For example,
                ' Board(2,3)=5 gives BoardPosIsEditable(2,3)=False. Clearing usedHint below makes
                ' the new game start with no hint recorded.
                myGrid.BoardPosIsEditable(x, y) = (myGrid.Board(x, y) = 0)
            Next
        Next
        myGrid.boardIsSolved = False
        usedHint = False
        updatePicBoard(True)
    End Sub


    Private Sub mnuSaveAsGrid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsGrid1.Click
        saveGrid(1)
    End Sub

    Private Sub mnuSaveAsGrid2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsGrid2.Click
        saveGrid(2)
    End Sub

    Private Sub mnuSaveAsGrid3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsGrid3.Click
        saveGrid(3)
    End Sub

    Private Sub mnuSaveAsGrid4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsGrid4.Click
        saveGrid(4)
    End Sub

    Private Sub mnuSaveAsGrid5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsGrid5.Click
        saveGrid(5)
    End Sub

    ''' <summary>
    ''' Clears all ten save and load checkmarks, then checks the pair for saveIndex. If saveIndex
    ''' lies outside 1 to 5, no item ends up checked.
    ''' </summary>
    Private Sub updateSaveAndLoadChecked()
        mnuSaveAsGrid1.Checked = False
        mnuSaveAsGrid2.Checked = False
        mnuSaveAsGrid3.Checked = False
        mnuSaveAsGrid4.Checked = False
        mnuSaveAsGrid5.Checked = False

        mnuLoadGrid1.Checked = False
        mnuLoadGrid2.Checked = False
        mnuLoadGrid3.Checked = False
        mnuLoadGrid4.Checked = False
        mnuLoadGrid5.Checked = False

        Select Case mySettings.saveIndex
            Case 1
                mnuSaveAsGrid1.Checked = True
                mnuLoadGrid1.Checked = True
            Case 2
                mnuSaveAsGrid2.Checked = True
                mnuLoadGrid2.Checked = True
            Case 3
                mnuSaveAsGrid3.Checked = True
                mnuLoadGrid3.Checked = True
            Case 4
                mnuSaveAsGrid4.Checked = True
                mnuLoadGrid4.Checked = True
            Case 5
                mnuSaveAsGrid5.Checked = True
                mnuLoadGrid5.Checked = True
        End Select
    End Sub

#End Region

#Region "Save and Load"

    'Saves the current grid
    Private Sub saveGrid(ByVal index As Integer)

        'set saveIndex to what the user clicked
        mySettings.saveIndex = index

        'put a checkmark next to the name of the saved grid
        updateSaveAndLoadChecked()

        'write to file
        Try
            ' For slot 3 the path is gamePath + "Grid3.txt". The StreamWriter overwrites any
            ' existing file, and Using closes it even if Write throws.
            Using myFile As New IO.StreamWriter(gamePath + "Grid" + mySettings.saveIndex.ToString + ".txt")
                myFile.Write(myGrid.ToString)
            End Using
            ' Only a write that succeeded clears changedSinceSave.
            changedSinceSave = False
        Catch
            ' Any exception ends up here. changedSinceSave keeps its old value, but saveIndex and
            ' the checkmarks have already moved to the new slot.
            MsgBox("Error writing to Grid" + CStr(mySettings.saveIndex) + ".txt. Try reinstalling the program.")
        End Try

    End Sub

    Private Sub mnuLoadGrid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGrid1.Click
        loadGrid(1)
    End Sub

    Private Sub mnuLoadGrid2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGrid2.Click
        loadGrid(2)
    End Sub

    Private Sub mnuLoadGrid3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGrid3.Click
        loadGrid(3)
    End Sub

    Private Sub mnuLoadGrid4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGrid4.Click
        loadGrid(4)
    End Sub

    Private Sub mnuLoadGrid5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadGrid5.Click
        loadGrid(5)
    End Sub

    'Loads the grid, taking into account whether or not the last grid was changed and/or saved
    Private Sub loadGrid(ByVal index As Integer)

        'If the game was changed since the last save...
        If changedSinceSave And index <> mySettings.saveIndex Then

            'ask if the user wants to save
            If MsgBox("Grid " + mySettings.saveIndex.ToString + " has changed since your last save. Do you want to save it before loading Grid " + CStr(index) + "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The prompt appears only when the board changed and a different slot is
                ' requested. Reloading the current slot discards the changes without asking.
                saveGrid(mySettings.saveIndex)
            End If
        End If

        ' The slot is switched before the read, so the new index stays selected even when loading
        ' fails. Later saves and autosaves will write to this slot.
        mySettings.saveIndex = index

        'load grid
        Try
            Using myFile As New System.IO.StreamReader(gamePath + "Grid" + mySettings.saveIndex.ToString + ".txt")
                ' The whole file text goes to the Grid constructor, which builds the board from
                ' it.
                myGrid = New Grid(myFile.ReadToEnd())
            End Using

            updateLevelChecked(myGrid.Level)

            'update board
            updatePicBoard(True)
        Catch
            ' A missing file and a parse failure both land here, and a fresh beginner grid
            ' replaces the board. The level menu and display are refreshed the same way as on
            ' success.
            myGrid = New Grid(diff_level.beginner)
            updateLevelChecked(myGrid.Level)

            updatePicBoard(True)
        End Try
        ' This runs on both paths, so the checkmarks always follow the new saveIndex.
        updateSaveAndLoadChecked()
    End Sub

#End Region

#Region "Auto Save"

    'Uncheck the autosave items before applying checkmark to clicked autosave interval
    Private Sub mnuDontAutoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDontAutoSave.Click
        uncheckAllAutoSave()
        ' autoSave stores a code from 0 to 4: off, 1, 5, 10 or 15 minutes. applySettings reads the
        ' same codes.
        mySettings.autoSave = 0
        mnuDontAutoSave.Checked = True
        autoSaveTimer.Enabled = False
    End Sub

    Private Sub mnuOneMinute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOneMinute.Click
        uncheckAllAutoSave()
        mySettings.autoSave = 1
        mnuOneMinute.Checked = True
        ' Timer intervals are in milliseconds: 1000 * 60 = 60000 is one minute.
        autoSaveTimer.Interval = 1000 * 60
        autoSaveTimer.Enabled = True
    End Sub

    Private Sub mnuFiveMinutes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFiveMinutes.Click
        uncheckAllAutoSave()
        mySettings.autoSave = 2
        mnuFiveMinutes.Checked = True
        ' 1000 * 60 * 5 = 300000 ms, five minutes.
        autoSaveTimer.Interval = 1000 * 60 * 5
        autoSaveTimer.Enabled = True
    End Sub

    Private Sub mnuTenMinutes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTenMinutes.Click
        uncheckAllAutoSave()
        mySettings.autoSave = 3
        mnuTenMinutes.Checked = True
        autoSaveTimer.Interval = 1000 * 60 * 10
        autoSaveTimer.Enabled = True
    End Sub

    Private Sub mnuFifteenMinutes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFifteenMinutes.Click
        uncheckAllAutoSave()
        mySettings.autoSave = 4
        mnuFifteenMinutes.Checked = True
        autoSaveTimer.Interval = 1000 * 60 * 15
        autoSaveTimer.Enabled = True
    End Sub

    Private Sub uncheckAllAutoSave()
        mnuDontAutoSave.Checked = False
        mnuOneMinute.Checked = False
        mnuFiveMinutes.Checked = False
        mnuTenMinutes.Checked = False
        mnuFifteenMinutes.Checked = False
    End Sub

    'Switches the value of the checkmark of a menu item
    Private Sub switchChecked(ByVal item As MenuItem)
        ' Callers read item.Checked after this call to store the new value in mySettings.
        item.Checked = Not item.Checked
    End Sub

    'Switches the value of the checkmark
    Private Sub mnuSaveOnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveOnExit.Click
        switchChecked(mnuSaveOnExit)
        mySettings.saveOnExit = mnuSaveOnExit.Checked
    End Sub

    'Occurs whenever the autosave timer reaches the interval
    Private Sub autoSaveTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles autoSaveTimer.Tick
        ' Each tick overwrites the current slot. If the write fails, saveGrid shows its message
        ' box again on every tick.
        saveGrid(mySettings.saveIndex)
    End Sub

#End Region

#Region "General Settings"

    'Save Settings 
    Private Sub saveSettings()
        Try
            ' Settings.txt is replaced with the text form of mySettings.
            Using myFile As New IO.StreamWriter(gamePath + "Settings.txt")
                myFile.Write(mySettings.ToString)
            End Using
        Catch
            MsgBox("Error writing to Settings.txt. Try reinstalling the program.")
        End Try

    End Sub

    'Load Settings
    Private Sub loadSettings()
        Try
            Using myFile As New System.IO.StreamReader(gamePath + "Settings.txt")
                mySettings = New Settings(myFile.ReadToEnd)
            End Using
        Catch
            ' If the first parse throws, the file is read again with ",False" appended to its
            ' text. If that also throws, a default Settings object is used.
            Try
                Using myFile As New System.IO.StreamReader(gamePath + "Settings.txt")
                    mySettings = New Settings(myFile.ReadToEnd + ",False")
                End Using
            Catch
                mySettings = New Settings
            End Try
        End Try
        ' applySettings runs after every one of the three outcomes, so the menus always match
        ' mySettings.
        applySettings()
    End Sub

    Private Sub applySettings()
        'Bold Settings
        mnuBoldSelected.Checked = mySettings.boldSelected
        mnuBoldOriginalGame.Checked = mySettings.boldOriginalGame
        ' The level menu below reads myGrid.Level, so myGrid must be assigned before applySettings
        ' runs.
        mnuNonSpoilerHints.Checked = mySettings.nonSpoilerHints

        'Level
        updateLevelChecked(myGrid.Level)

        'AutoSave Settings
        uncheckAllAutoSave()

        ' Uses the same codes as the autosave click handlers. A value outside 0 to 4 leaves every
        ' autosave item unchecked and the timer's Enabled state unchanged.
        Select Case mySettings.autoSave
            Case 0
                mnuDontAutoSave.Checked = True
                autoSaveTimer.Enabled = False
            Case 1
                mnuOneMinute.Checked = True
                autoSaveTimer.Enabled = True
            Case 2
                mnuFiveMinutes.Checked = True
                autoSaveTimer.Enabled = True
            Case 3
                mnuTenMinutes.Checked = True
                autoSaveTimer.Enabled = True
            Case 4
                mnuFifteenMinutes.Checked = True
                autoSaveTimer.Enabled = True
        End Select

        mnuSaveOnExit.Checked = mySettings.saveOnExit
        updateSaveAndLoadChecked()
        ' Every create-level item is disabled first. The nested checks then enable the first
        ' highestLevel items in order. For example, highestLevel 3 enables Easy, Mild and
        ' Moderate; 0 or less enables none, and 7 or more enables all seven.
        disableAllCreate()
        Dim highestLevel As Integer = mySettings.highestLevel
        If highestLevel > 0 Then
            mnuEasy.Enabled = True
            If highestLevel > 1 Then
                mnuMild.Enabled = True
                If highestLevel > 2 Then
                    mnuModerate.Enabled = True
                    If highestLevel > 3 Then
                        mnuDifficult.Enabled = True
                        If highestLevel > 4 Then
                            mnuHard.Enabled = True
                            If highestLevel > 5 Then
                                mnuHarder.Enabled = True
                                If highestLevel > 6 Then
                                    mnuHardest.Enabled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        mnuAutoPencilMarks.Checked = mySettings.autoPencilMarks
    End Sub

    ''' <summary>
    ''' Resetting all seven items means levels above highestLevel stay disabled after a settings
    ''' reload.
    ''' </summary>
    Private Sub disableAllCreate()
        mnuEasy.Enabled = False
        mnuMild.Enabled = False
        mnuModerate.Enabled = False
        mnuDifficult.Enabled = False
        mnuHard.Enabled = False
        mnuHarder.Enabled = False
        mnuHardest.Enabled = False
    End Sub


    'Switches the value of the checkmark
    Private Sub mnuAutoPencilMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoPencilMarks.Click
        switchChecked(mnuAutoPencilMarks)
        mySettings.autoPencilMarks = mnuAutoPencilMarks.Checked
        ' Marks are filled only when the option is switched on. Switching it off leaves the
        ' existing marks in place.
        If mnuAutoPencilMarks.Checked = True Then
            fillPencilmarks()
            updatePicBoard(False)
        End If
    End Sub

    'Fills all Pencil Marks on board
    Private Sub mnuFillPencilMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fillPencilmarks()
        updatePicBoard(False)
    End Sub

    ''' <summary>
    ''' Each of the 729 cell-and-digit marks is first cleared, then set only if the digit is absent
    ''' from the cell's row, column and 3x3 block. Any marks the user placed are therefore
    ''' overwritten. Filled cells get marks too, but never for their own value, because that value
    ''' is already in their row.
    ''' </summary>
    Private Sub fillPencilmarks()
        For x As Integer = 0 To 8
            For y As Integer = 0 To 8
                For z As Integer = 1 To 9
                    myGrid.PencilMarks(x, y, z) = False
                    If notInRow(y, z) Then
                        If notInCol(x, z) Then
                            If notInBlock(x, y, z) Then
                                'Turn on pencil mark
                                myGrid.PencilMarks(x, y, z) = True
                            End If
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    'Checks that the number is not already in the row
    Private Function notInRow(ByVal y As Integer, ByVal z As Integer) As Boolean
        For x As Integer = 0 To 8
            ' Board is indexed (column, row), so scanning row y means varying x. Empty cells hold
            ' 0 and never match a digit from 1 to 9.
            If myGrid.Board(x, y) = z Then
                Return False
            End If
        Next
        Return True
    End Function

    'Checks that the number is not already in the column
    Private Function notInCol(ByVal x As Integer, ByVal z As Integer) As Boolean
        For y As Integer = 0 To 8
            If myGrid.Board(x, y) = z Then
                Return False
            End If
        Next
        Return True
    End Function

    'Checks that the number is not already in the 3x3 block
    Private Function notInBlock(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer) As Boolean
        Dim i, j As Integer
        ' Int takes the floor of the division. For example, x=7 gives 7/3≈2.33, so blockX=2 and
        ' the block covers columns 6 to 8.
        Dim blockX As Integer = Int(x / 3)
        Dim blockY As Integer = Int(y / 3)
        For i = 0 To 2
            For j = 0 To 2
                Dim cellX As Integer = blockX * 3 + i
                Dim cellY As Integer = blockY * 3 + j
                If myGrid.Board(cellX, cellY) = z Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function


#End Region

#Region "Crayon Mark Menu Handlers"

    Private Sub mnuRed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRed.Click
        ' Clearing all four items first leaves exactly one crayon color checked.
        uncheckAllCrayonColors()
        mnuRed.Checked = True
    End Sub

    Private Sub mnuYellow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuYellow.Click
        uncheckAllCrayonColors()
        mnuYellow.Checked = True
    End Sub

    Private Sub mnuGreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGreen.Click
        uncheckAllCrayonColors()
        mnuGreen.Checked = True
    End Sub

    Private Sub mnuBlue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBlue.Click
        uncheckAllCrayonColors()
        mnuBlue.Checked = True
    End Sub

    Private Sub uncheckAllCrayonColors()
        mnuRed.Checked = False
        mnuYellow.Checked = False
        mnuGreen.Checked = False
        mnuBlue.Checked = False
    End Sub

#End Region

#Region "Crayon Marks"

    Private Sub updateCrayonMarks(ByVal x As Integer, ByVal y As Integer)

        ' A Pen created from a color alone is one pixel wide. Thickness comes from drawing extra
        ' offset lines below.
        Dim pen As New Pen(getCurrentCrayonColor)

        ' At the start of a new stroke the previous point is set to the current one. The first
        ' segment therefore starts and ends here instead of joining the last stroke.
        If restartCrayonMarks Then
            oldCrayonX = x
            oldCrayonY = y
            restartCrayonMarks = False
        End If

        If mnuThin.Checked Then
            ' Thin draws one line. Medium adds copies shifted one pixel right and one down. Thick
            ' adds copies shifted one pixel in each of the four directions. If no thickness is
            ' checked, nothing is drawn, but the rectangle below is still copied.
            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY, x, y)


        ElseIf mnuMedium.Checked Then
            'draw several lines
            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY, x, y)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX + 1, oldCrayonY, x + 1, y)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY + 1, x, y + 1)
        ElseIf mnuThick.Checked Then

            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY, x, y)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX - 1, oldCrayonY, x - 1, y)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY - 1, x, y - 1)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX + 1, oldCrayonY, x + 1, y)
            crayonMarksGraphics.DrawLine(pen, oldCrayonX, oldCrayonY + 1, x, y + 1)
        End If

        pen.Dispose()

        '----- figure out which one is less.
        Dim newXLoc As Integer
        ' The smaller X and Y of the two endpoints form the top-left corner of the segment's
        ' bounding box.
        If oldCrayonX > x Then
            newXLoc = x
        Else
            newXLoc = oldCrayonX
        End If
        Dim newYLoc As Integer
        If oldCrayonY > y Then
            newYLoc = y
        Else
            newYLoc = oldCrayonY
        End If
        ' The +2 here and the -1 and +1 on the Rectangle widen the box by a pixel on every side,
        ' enough for the thick offsets. For example, old (10,20) and new (14,18) give
        ' Rectangle(9,17,7,5), which covers x 9 to 15 and y 17 to 21.
        Dim width As Integer = Abs(oldCrayonX - x) + 2
        Dim height As Integer = Abs(oldCrayonY - y) + 2

        Dim rectToRedraw As New Rectangle(newXLoc - 1, newYLoc - 1, width + 1, height + 1)
        drawCrayonMarks(rectToRedraw)


        ' The current point becomes the start of the next segment.
        oldCrayonX = x
        oldCrayonY = y
    End Sub

    'draw into the bg, then transfer to form level bmp
    Private Sub drawCrayonMarks(ByVal rectToRedraw As Rectangle)
        ' The color key makes transparent crayon pixels drop out, so only the strokes cover the
        ' board beneath them.
        Dim attributes As New Imaging.ImageAttributes
        attributes.SetColorKey(Color.Transparent, Color.Transparent)

        ' The source and destination rectangles are identical, so the crayon buffer and
        ' boardBuffer must share one pixel coordinate space.
        boardGraphics.DrawImage(crayonMarksBuffer, rectToRedraw, _
                                  rectToRedraw.X, rectToRedraw.Y, rectToRedraw.Width, rectToRedraw.Height, GraphicsUnit.Pixel, _
                                  attributes)
        ' boardBuffer now includes the new strokes and is handed to picBoard for display.
        picBoard.Image = boardBuffer

    End Sub


    Private Sub mnuThin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuThin.Click
        uncheckAllThickness()
        mnuThin.Checked = True
    End Sub

    Private Sub mnuMedium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMedium.Click
        uncheckAllThickness()
        mnuMedium.Checked = True
    End Sub

    Private Sub mnuThick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuThick.Click
        uncheckAllThickness()
        mnuThick.Checked = True
    End Sub

    Private Sub uncheckAllThickness()
        mnuThin.Checked = False
        mnuMedium.Checked = False
        mnuThick.Checked = False
    End Sub

    Private Sub mnuClearCrayonMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearCrayonMarks.Click
        ' Clearing to Transparent wipes every stroke. The full board redraw that follows removes
        ' them from the display as well.
        crayonMarksGraphics.Clear(Color.Transparent)
        updatePicBoard(True)

    End Sub

    ''' <summary>
    ''' Returns the color of the checked crayon item; green maps to Color.Lime. If no item is
    ''' checked, the default Color value is returned.
    ''' </summary>
    Function getCurrentCrayonColor() As Color
        Dim crayonColor As Color
        If mnuRed.Checked Then
            crayonColor = Color.Red
        ElseIf mnuYellow.Checked Then
            crayonColor = Color.Yellow
        ElseIf mnuGreen.Checked Then
            crayonColor = Color.Lime
        ElseIf mnuBlue.Checked Then
            crayonColor = Color.Blue
        End If
        Return crayonColor
    End Function

#End Region

End Class
