Imports System.IO

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	'********************************************************************************************
	' Name: Sub OnPaint
	' Inputs: PaintEventArgs
	' Outputs: none
	' Calls: GridToPos
	' Called by: Reset button, hint button, mouseMove, mouseUp
	' Purpose: Draw the first board, centered in the center of the form
	'********************************************************************************************
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		Const PADDING As Integer = 8 '8 pixels buffer between game board and choices board

		Dim xMaxPos, yMaxPos As Integer 'Max length of the game board
		Dim centerX, centerY As Integer 'Center coords for the two boards
		Dim gameBoardCenter, choicesBoardCenter As Point
		'Get the coordinates for both boards
		centerX = (Me.Width - picBoard.Width) / 2
		' Assigning a "/" result to an Integer rounds half to even, so a leftover of 2.5 becomes 2
		' and 3.5 becomes 4. The boards can sit one pixel off center.
		centerY = (Me.Height - picBoard.Height - picChoices.Height - PADDING) / 2
		gameBoardCenter = New Point(centerX, centerY)
		' The choices bar sits PADDING pixels under the game board, and the centerY calculation
		' subtracts the same PADDING, so the pair is centered as one unit.
		choicesBoardCenter = New Point(centerX, centerY + picBoard.Height + PADDING)
		'Set the coordinates for both pictureBoxes
		picBoard.Location = gameBoardCenter
		picChoices.Location = choicesBoardCenter
		'Now paint the background in
		xMaxPos = Me.Width / 25
		yMaxPos = Me.Height / 25 'Determine the max positions
		Dim startX, startY As Integer
		' Tiles are placed at the GridToPos pitch and the loops include Width / 25, so the last
		' tile reaches past the edge. With a width of 800 the last tile starts at 778 and ends at
		' 803.
		For startX = 0 To xMaxPos
			For startY = 0 To yMaxPos
				e.Graphics.DrawImage(mySquares.getSquare(10, 2), GridToPos(startX), GridToPos(startY))
			Next
		Next
	End Sub '**** SUB OnPaint ****

	'********************************************************************************************
	' Name: Sub PicBoard_MouseUp
	' Inputs: MouseEventArgs e
	' Outputs: none
	' Calls: updatePos, updatePicBoard, PosToGrid, myGrid.isFull, 
	' Called by: From the press of the mouse
	' Purpose: Controls mouse button. Sends x and y to updatePos as the following column and row
	'	on the grid.
	'********************************************************************************************
	Private Sub PicBoard_mouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoard.MouseUp
		' restarts the crayon drawing timer when the user stops pressing the mouse
		restartCrayonMarks = True

		' Releasing the mouse in crayon mode changes nothing on the board. restartCrayonMarks is
		' set before this test, so it applies in every mode.
		If Not Crayon.Pushed Then
			If anyTimersAreEnabled() Then
				finalizeTimers = True
			End If

			' This is set on every non-crayon click, even one on a fixed cell that changes
			' nothing.
			changedSinceSave = True

			Dim xGridPos As Integer = PosToGrid(e.X) 'The current x-value on the game board
			Dim yGridPos As Integer = PosToGrid(e.Y) 'The current y-value on the game board

			'If pencil and eraser are BOTH clicked, just look at them like a pencil
			'God forbid you click BOTH of them
			If Pencil.Pushed Then
				' Pencil mode takes priority over Eraser. It toggles the mark for the selected
				' digit without checking BoardPosIsEditable, but updatePicBoard draws marks only
				' on empty cells.
				changePencilMark(xGridPos, yGridPos, selected, Not myGrid.PencilMarks(xGridPos, yGridPos, selected))
			Else
				If myGrid.BoardPosIsEditable(xGridPos, yGridPos) Then
					If Eraser.Pushed Then
						' On an empty cell the eraser clears all nine pencil marks. On a filled
						' cell it clears only the value and leaves the pencil marks, which
						' reappear once the cell is empty.
						If myGrid.Board(xGridPos, yGridPos) = 0 Then
							Dim noPencilMarkExists As Boolean = True
							For n As Integer = 1 To 9
								If myGrid.PencilMarks(xGridPos, yGridPos, n) Then
									noPencilMarkExists = False
								End If
								'While we're in here...
								myGrid.PencilMarks(xGridPos, yGridPos, n) = False
							Next
							' if all of the pencil marks added up to zero (no marks in the square),
							' then determine if the eraser should be active, and alert a user if so
							If noPencilMarkExists Then
								' The prompt appears only when the eraser was used on a cell that
								' was already completely clear.
								If MsgBox("Eraser Mode is activated. Deactivate?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
									Me.Eraser.Pushed = False
								End If
							End If
						Else
							myGrid.Board(xGridPos, yGridPos) = 0 'Erase
						End If
					Else
						' updateBoardPos toggles: clicking the selected digit on a cell that
						' already holds it empties the cell.
						updateBoardPos(xGridPos, yGridPos, selected)
						' Auto pencil marks count as a hint, so usedHint is set on every entry
						' while the option is on.
						If Me.mnuAutoPencilMarks.Checked Then
							fillPencilmarks()
							usedHint = True
						End If
					End If 'If Eraser Mode
				End If 'If editable
			End If 'If Pencil mode


			' The redraw comes before the completion check, so the last entry is visible behind
			' the message boxes.
			updatePicBoard()

			' Mistakes are judged only by repeated digits in a row, column or block; SolvedBoard
			' is not compared.
			If myGrid.isFull() Then
				If Not myGrid.boardIsSolved Then
					solveGrid()
				End If
				' A correct finish after a hint gets only a message and a new puzzle at the same
				' level; youWinSequence is reached only when no hint was used.
				If usedHint Then
					If finishedBoardContainsMistakes() Then
						MsgBox("I'd congratulate you on completing the Sudoku, but you seem to have made a few mistakes. " & _
								"Check the board and try again.")
					Else
						MsgBox("Correct! Try the next one without using hints (this includes Auto Pencil Marks " & _
								"and Reveal Mistakes if any mistakes are revealed). Good luck!")
						createNewGrid(myGrid.Level)
					End If
					'The board is done.
				Else 'If not, the board could be solved without using a guess that was wrong.
					If finishedBoardContainsMistakes() Then
						' Setting usedHint here sends a later correct finish of this puzzle down
						' the hinted path.
						usedHint = True
						MsgBox("I'd congratulate you on completing the Sudoku, but you seem to have made a few mistakes. " & _
								"Check the board and try again.")
					Else
						youWinSequence(1)
					End If
				End If
			End If 'If full
		End If 'If not using Crayon

	End Sub '**** SUB PicBoard_mouseUp ****

	'********************************************************************************************
	' Name: Sub picBoard_MouseMove
	' Inputs: MouseEventArgs e
	' Outputs: none
	' Calls: updateCrayonMarks
	' Called by: From the movement of the mouse
	' Purpose: Updates the crayon marks if the Crayon is being used and the mouse button is held
	'********************************************************************************************
	Private Sub picBoard_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoard.MouseMove
		If Crayon.Pushed And e.Button = MouseButtons.Left Then
			updateCrayonMarks(e.X, e.Y)
		End If
	End Sub '**** SUB picBoard_MouseMove ****

	'********************************************************************************************
	' Name: Function finishedBoardContainsMistakes
	' Inputs: none
	' Outputs: Returns a Boolean indicating whether there are errors on the board
	' Calls: allRowsAreGood, allColsAreGood, allBlocksAreGood
	' Called by: PicBoard_mouseUp
	' Purpose: Call all of these functions and determine if the board has errors
	'********************************************************************************************
	Private Function finishedBoardContainsMistakes() As Boolean
		' Any failed check returns True at once, and the later checks are skipped.
		If allRowsAreGood() Then
			If allColsAreGood() Then
				If allBlocksAreGood() Then
					Return False
				End If
			End If
		End If

		Return True
	End Function '**** FUNCTION finishedBoardContainsMistakes ****

	'********************************************************************************************
	' Name: Function allRowsAreGood
	' Inputs: none
	' Outputs: Returns a Boolean indicating whether the rows contain errors.
	' Calls: none
	' Called by: finishedBoardContainsMistakes
	' Purpose: If the board contains no errors, allRowsAreGood returns true; otherwise it returns false.
	'********************************************************************************************
	Private Function allRowsAreGood() As Boolean
		Dim currentRow As String = ""
		Dim x, y As Integer
		' go through each row ... (x coordinate)
		For x = 0 To 8
			For y = 0 To 8
				' Board values are single digits, so the string holds one character per cell seen
				' and IndexOf finds a repeat. Two empty cells also count as a repeat.
				If currentRow.IndexOf(myGrid.Board(x, y)) > -1 Then
					Return False
				End If
				currentRow &= myGrid.Board(x, y)
			Next
			currentRow = ""
		Next
		Return True

	End Function '**** FUNCTION allRowsAreGood ****

	'********************************************************************************************
	' Name: Function allColsAreGood
	' Inputs: none
	' Outputs: Returns a Boolean indicating whether the columns contain errors.
	' Calls: none
	' Called by: finishedBoardContainsMistakes
	' Purpose: If the board contains no errors, allColsAreGood returns true; otherwise it returns false.
	'********************************************************************************************
	Private Function allColsAreGood() As Boolean
		Dim currentRow As String = ""
		Dim x, y As Integer
		' go through each column ... (y coordinate)
		For y = 0 To 8
			For x = 0 To 8
				If currentRow.IndexOf(myGrid.Board(x, y)) > -1 Then
					Return False
				End If
				currentRow &= myGrid.Board(x, y)
			Next
			currentRow = ""
		Next
		Return True
	End Function '**** FUNCTION allColsAreGood ****

	'********************************************************************************************
	' Name: Function allBlocksAreGood
	' Inputs: none
	' Outputs: Returns a Boolean indicating whether the blocks contain errors.
	' Calls: none
	' Called by: finishedBoardContainsMistakes
	' Purpose: If the board contains no errors, allBlocksAreGood returns true; otherwise it returns false.
	'********************************************************************************************
	Private Function allBlocksAreGood() As Boolean
		Dim x, y, startX, startY As Integer
		Dim currentNumbers As String = ""
		' Blocks start at 0, 3 and 6 on each axis; block (1, 2) covers x 3 to 5 and y 6 to 8.
		For blockGridX As Integer = 0 To 2
			startX = blockGridX * 3
			For blockGridY As Integer = 0 To 2
				startY = blockGridY * 3
				For x = startX To startX + 2
					For y = startY To startY + 2
						If currentNumbers.IndexOf(myGrid.Board(x, y)) > -1 Then
							Return False
						End If
						currentNumbers &= myGrid.Board(x, y)
					Next
				Next
				currentNumbers = ""
			Next
		Next
		Return True
	End Function '**** FUNCTION allBlocksAreGood ****

	'********************************************************************************************
	' Name: Sub updateBoardPos
	' Inputs: x, y, selected
	' Outputs: none
	' Calls: none
	' Called by: mouse_Up
	' Purpose: Updates the board at position x, y, updating Selected at that point, run
	' at a user-click
	'********************************************************************************************
	Private Sub updateBoardPos(ByVal x As Integer, ByVal y As Integer, ByVal selected As Integer)
		'Sets the board x,y equal to selected. If it's the same, set it to 0.
		If myGrid.Board(x, y) = selected Then
			myGrid.Board(x, y) = 0
		Else
			myGrid.Board(x, y) = selected
		End If
	End Sub '*** SUB UpdateBoardpos ****

	'********************************************************************************************
	' Name: Sub changePencilMark
	' Inputs: x, y, z, value
	' Outputs: none
	' Calls: none
	' Called by: PicBoard_mouseUp, arrayToPencilMarks
	' Purpose: Sets pencil mark z of the square at x, y to value; the callers redraw the board
	'********************************************************************************************
	Private Sub changePencilMark(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal value As Boolean)
		myGrid.PencilMarks(x, y, z) = value
	End Sub '**** SUB changePencilMark ****

	'********************************************************************************************
	' Name: Sub updatePicBoard
	' Inputs: none
	' Outputs: none
	' Calls: many things
	' Called by: Many things
	' Purpose: Draws the picboard
	'********************************************************************************************
	Private Sub updatePicBoard(Optional ByVal updateAll As Boolean = False)
		Dim x, y As Integer
		Dim thisValue As Integer
		Dim gridBlockNum As Integer
		Dim alt As Integer 'Alt is 2 if the square will be drawn bold
		Dim pencilXOffset, pencilYOffset As Integer 'offsets
		Const pencilMaxSquaresPerSide As Integer = 3
		Dim square As Integer 'Which of the pencil marks in the square was being considered
		Dim markValue As Integer

		'Check the whole board; only update the squares that need to be

		For x = 0 To 8
			For y = 0 To 8
				thisValue = myGrid.Board(x, y)

				' gridBlockNum is 1 when exactly one of Int(x / 3) and Int(y / 3) is 1. This gives
				' the four edge-middle blocks a different background from the corners and the
				' center. Example: x = 4, y = 7 gives 1 and 2, so 1; x = 4, y = 4 gives 0.
				gridBlockNum = 0
				If Int(x / 3) = 1 Then
					gridBlockNum = 1
				End If
				If Int(y / 3) = 1 Then
					If gridBlockNum = 1 Then
						gridBlockNum = 0
					Else
						gridBlockNum = 1
					End If
				End If

				' alt is 0 or 2 and is added to gridBlockNum, so getSquare receives a background
				' index from 0 to 3.
				alt = 0

				If mySettings.boldOriginalGame Then
					If Not myGrid.BoardPosIsEditable(x, y) Then
						alt = BOLD_DEF
					End If
				End If
				If mySettings.boldSelected Then
					If myGrid.Board(x, y) = selected Then
						alt = BOLD_DEF
					End If
				End If

				' has the selected state changed?
				Dim boldStateChanged As Boolean = False
				' When the selected digit changes, cells holding the old or the new digit must be
				' redrawn even though their value did not change, so their bold state matches.
				' Empty cells are skipped.
				If selected <> backupSelected Then
					If myGrid.Board(x, y) <> 0 Then
						If myGrid.Board(x, y) = selected Or myGrid.Board(x, y) = backupSelected Then
							boldStateChanged = True
						End If
					End If
				End If

				' isNowEmpty is set only when the cell was redrawn this pass as empty. The
				' pencil-mark loop then redraws all nine marks, because the new cell image covers
				' them.
				Dim isNowEmpty As Boolean = False

				'Only update the square if it needs it (if it's changed since the last move)
				If myGrid.Board(x, y) <> backupBoard(x, y) Or updateAll Or boldStateChanged Then
					'mySquares.getSquare with ( value, background color )
					If myGrid.Board(x, y) = 0 Then
						isNowEmpty = True
					End If
					boardGraphics.DrawImage(mySquares.getSquare(thisValue, gridBlockNum + alt), _
						GridToPos(x), GridToPos(y))
					drawCrayonMarks(New Rectangle(GridToPos(x), GridToPos(y), 25, 25))
				End If

				' determine if the pencil marks need to be redrawn
				pencilXOffset = 0
				pencilYOffset = 0
				markValue = 1
				square = 1
				Do
					If myGrid.Board(x, y) = 0 Then
						If myGrid.PencilMarks(x, y, square) <> backupPencilMarks(x, y, square) Or updateAll Or isNowEmpty Then
							' Marks fill a 3x3 layout inside the cell. Column = (square + 2) Mod 3
							' and row = Int((square - 1) / 3), so mark 1 is top-left, mark 6 is at
							' the right of the middle row, and mark 7 is bottom-left.
							Dim pencilMarkXCount As Integer = (square + 2) Mod pencilMaxSquaresPerSide
							Dim pencilMarkYCount As Integer = Int((square - 1) / pencilMaxSquaresPerSide)
							' count * 8 + (2 - count) * count gives offsets of 0, 9 and 16 pixels
							' for counts 0, 1 and 2.
							pencilXOffset = pencilMarkXCount * 8 + (2 - pencilMarkXCount) * pencilMarkXCount
							pencilYOffset = pencilMarkYCount * 8 + (2 - pencilMarkYCount) * pencilMarkYCount
							' CInt of a Boolean is -1 for True and 0 for False, so markValue is 1
							' for a set mark and 0 for a clear one.
							markValue = CInt(myGrid.PencilMarks(x, y, square) <> False) * -1
							boardGraphics.DrawImage(mySquares.getPencilMark(square, gridBlockNum, markValue), _
														GridToPos(x) + pencilXOffset, GridToPos(y) + pencilYOffset)
							drawCrayonMarks(New Rectangle(GridToPos(x), GridToPos(y), 25, 25))
						End If
					End If
					' This is updated for filled cells too. Marks changed under a value are
					' therefore not drawn until the cell becomes empty, when isNowEmpty forces the
					' redraw.
					backupPencilMarks(x, y, square) = myGrid.PencilMarks(x, y, square)
					square += 1
				Loop While square <= 9

				' backupBoard records what was drawn; the next call redraws only cells that differ
				' from it.
				backupBoard(x, y) = myGrid.Board(x, y)

			Next

		Next

		picBoard.Image = boardBuffer
	End Sub '**** SUB updatePicBoard ****

	'********************************************************************************************
	' Name: Sub picChoices_MouseUp
	' Inputs: MouseEventArgs e
	' Outputs: none
	' Calls: updatePicChoices
	' Called by: From the press of the mouse
	' Purpose: Determines the selected image for the picChoices picturebox
	'********************************************************************************************
	Private Sub PicChoices_mouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picChoices.MouseUp
		' PosToGrid gives 0 to 8 across the choices bar, so x is the digit 1 to 9.
		Dim x As Integer = PosToGrid(e.X) + 1
		' backupSelected takes the old digit even when it does not change; the next updatePicBoard
		' then sees no change in bold state.
		backupSelected = selected
		If x <> selected Then 'If not already selected
			selected = x
			updatePicChoices()
			If mySettings.boldSelected Then
				updatePicBoard()
			End If
		End If

		' compare the current entry against the cheat code
		If x = CInt(cheatCode.Substring(cheatAttempt.Length, 1)) Then
			cheatAttempt &= x
		Else
			cheatAttempt = ""
		End If
		If cheatAttempt = cheatCode Then
			cheatAttempt = ""
			Dim x2, y As Integer
			For x2 = 0 To 8
				For y = 0 To 8
					myGrid.Board(x2, y) = CInt((Rnd() * 8) + 1)
				Next
			Next
			youWinSequence(1)
		End If

	End Sub '**** SUB PicChoices_mouseUp ****

	'********************************************************************************************
	' Name: Sub updatePicChoices
	' Inputs: none
	' Outputs: none
	' Calls: GridToPos
	' Called by: PicChoices_mouseUp
	' Purpose: Updates the pic board after a click event
	'********************************************************************************************
	Private Sub updatePicChoices()
		Dim x As Integer
		For x = 1 To 9
			' Every digit is first drawn plain, then the selected one is drawn bold on top.
			' selected must be 1 to 9 for the bold tile to land on the bar.
			choicesGraphics.DrawImage(mySquares.getSquare(x, STANDARD_ALT), GridToPos(x - 1), 0)
		Next

		choicesGraphics.DrawImage(mySquares.getSquare(selected, BOLD_ALT), GridToPos(selected - 1), 0)
		picChoices.Image = choicesBuffer
	End Sub '**** SUB updatePicChoices ****

	'********************************************************************************************
	' Name: Function MakeRect
	' Inputs: x,y,width,height : the top-lefthand coordinates and the width and height
	' Outputs: none
	' Calls: none
	' Called by: lstSkins_SelectedIndexChanged
	' Purpose: Creates a rectangle for use in the skin preview.
	'********************************************************************************************
	Private Function MakeRect(ByVal x As Integer, ByVal y As Integer, _
								ByVal width As Integer, ByVal height As Integer) As Rectangle
		Dim tempRect As Rectangle
		tempRect.X = x
		tempRect.Y = y
		tempRect.Width = width
		tempRect.Height = height
		Return tempRect
	End Function 'MakeRect

	'********************************************************************************************
	' Name: Function PosToGrid
	' Inputs: int posVal
	' Outputs: Integer
	' Calls: none
	' Called by: updateBoardPos
	' Purpose: Coverts from pixel values to index values
	'********************************************************************************************
	Private Function PosToGrid(ByVal posVal As Integer) As Integer
		' Inverse of GridToPos. Subtracting Int(posVal / 73) removes one pixel per full 73-pixel
		' block (three 24-pixel cells plus a one-pixel gap) before dividing by the 24-pixel pitch.
		' Example: 73 gives (73 - 1) / 24 = 3 and 194 gives (194 - 2) / 24 = 8. The second step
		' pulls a raw 9 back to 8, so 219 gives 9, then 8.
		Dim grdVal As Integer 'Value to be returned (as a game board index value)

		'Complicated, but... basically finds out the index value that posVal "belongs" to
		grdVal = Int((posVal - Int(posVal / 73)) / 24)

		'Then subtracts a value to account for the horizontal block lines
		grdVal = grdVal - Int(grdVal / 9)

		Return grdVal 'Return the decoded value
	End Function '**** FUNCTION PosToGrid ****

	'********************************************************************************************
	' Name: Function GridToPos
	' Inputs: int gridVal
	' Outputs: int
	' Calls: none
	' Called by: OnPaint(), updatePicBoard(), updatePicChoices()
	' Purpose: Converts from index values to pixel values
	'********************************************************************************************
	Private Function GridToPos(ByVal gridVal As Integer) As Integer
		Dim posVal As Integer
		' Cells sit 24 pixels apart with one extra pixel after every third cell. Example: cell 3
		' starts at 72 + 1 = 73 and cell 8 at 192 + 2 = 194. PosToGrid uses the same constants, so
		' change both together.
		posVal = gridVal * 24 + Int(gridVal / 3)
		Return posVal
	End Function '**** FUNCTION GridToPos ****

	'********************************************************************************************
	' Name: Sub mnuChooseSkin_Click
	' Inputs: none
	' Outputs: none
	' Calls: none
	' Called by: main menu
	' Purpose: Initializes and updates the listbox skin with all of the skins in the directory;
	' once a user hits a skin in this directory a preview is displayed and once one is selected
	' it is set to mySettings.skin
	'********************************************************************************************
	Private Sub mnuChooseSkin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChooseSkin.Click
		' add items to the list box
		Me.lstSkins.Items.Clear()
		Dim di As New IO.DirectoryInfo(gamePath + "Skin Files/")
		Dim aryFi As IO.FileInfo() = di.GetFiles()
		Dim fi As IO.FileInfo
		For Each fi In aryFi
			Me.lstSkins.Items.Add(fi.Name)
		Next
		' The blank entry and the help entry follow the files. btnSkinOK_Click ignores both, and
		' lstSkins_SelectedIndexChanged shows the help text for the second.
		Me.lstSkins.Items.Add("")
		Me.lstSkins.Items.Add("How do I make my own skins?")
		Me.SkinPanel.Visible = True
	End Sub

	'********************************************************************************************
	' Name: Sub btnSkinCancel_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: none
	' Called by: Cancel button of the skin panel
	' Purpose: Hides the skin panel
	'********************************************************************************************
	Private Sub btnSkinCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkinCancel.Click
		Me.SkinPanel.Visible = False
	End Sub

	'********************************************************************************************
	' Name: Sub lstSkins_SelectedIndexChanged
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: MakeRect
	' Called by: Selected index change
	' Purpose: Shows a preview of the selected skin, or explains how to make a skin
	'********************************************************************************************
	Private Sub lstSkins_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSkins.SelectedIndexChanged
		If lstSkins.SelectedItem Is Nothing Then
			Exit Sub
		End If
		' when you click an option in the list box the preview should update
		If lstSkins.SelectedItem.ToString = "How do I make my own skins?" Then
			Dim dir As String = "Using Windows Paint, model your skin after " & _
				"one of the images in the \Program Files\SuperDoku\Skin Files folder. Save your " & _
				"new skin file into that directory, and it will automatically show up in the list. " & _
				"If you have any questions, email me:"
			dir &= vbCrLf & vbCrLf & "skinmaker@mail.example"
			dir &= vbCrLf & vbCrLf & "Also, send your completed skin files there so I can put " & _
				"them on the website and release them in future versions!"
			MsgBox(dir, 0, "Creating Custom Skin Files")
			Exit Sub
		End If

		Dim gr As Graphics
		Dim bmp As Bitmap
		Dim rect As Rectangle
		Dim skinbmp As Bitmap
		Try
			skinbmp = New Bitmap(gamePath + "Skin Files/" & Me.lstSkins.SelectedItem.ToString)
		Catch ex As Exception
			' Anything that fails to load as an image, including the blank entry, gets an empty
			' 275 by 125 bitmap, so the preview shows a blank tile instead of an error.
			skinbmp = New Bitmap(275, 125)
		End Try

		Randomize()
		bmp = New Bitmap(25, 25)
		' Rnd() * 8 + 1 lies in [1, 9) and CInt rounds it, so the preview shows the 25-pixel tile
		' at x = 25 to 225, never the one at 0. Example: 0.95 gives 8.6, which rounds to 9, so x =
		' 225.
		rect = MakeRect(25 * CInt((Rnd() * 8 + 1)), 0, 25, 25)
		gr = Graphics.FromImage(bmp)
		gr.DrawImage(skinbmp, 0, 0, rect, GraphicsUnit.Pixel)
		gr.Dispose()
		skinbmp.Dispose()
		Me.picSkinPreview.Image = bmp
	End Sub

	'********************************************************************************************
	' Name: Sub btnSkinOK_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updatePicBoard, updatePicChoices
	' Called by: OK button of the skin panel
	' Purpose: Applies the selected skin and redraws the boards
	'********************************************************************************************
	Private Sub btnSkinOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkinOK.Click
		Dim value As String = ""
		If Not Me.lstSkins.SelectedItem Is Nothing Then
			value = Me.lstSkins.SelectedItem.ToString
		End If
		If value <> "" And value <> "How do I make my own skins?" Then
			mySettings.skin = value
			' After the skin changes, updatePicBoard(True) is needed because a partial redraw
			' repaints only changed cells. Refresh repaints the background through OnPaint.
			mySquares = New Squares(mySettings.skin)
			' redraw
			updatePicBoard(True)
			updatePicChoices()
			Me.Refresh()
		End If
		Me.SkinPanel.Visible = False
	End Sub

	'********************************************************************************************
	' Name: Sub MnuBeginner_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Beginner puzzle
	'********************************************************************************************
	Private Sub mnuBeginner_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBeginner.Click
		' Each menu handler must pass the number that updateLevelChecked maps to its own menu
		' item; Beginner is 0.
		updateLevelChecked(diff_level.beginner)
		createNewGrid(diff_level.beginner)
	End Sub '**** SUB MnuBeginner_Click****

	'********************************************************************************************
	' Name: Sub mnuEasy_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Easy puzzle
	'********************************************************************************************
	Private Sub mnuEasy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEasy.Click
		updateLevelChecked(diff_level.easy)
		createNewGrid(diff_level.easy)
	End Sub '**** SUB MnuEasy_Click****

	'********************************************************************************************
	' Name: Sub mnuMild_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Mild puzzle
	'********************************************************************************************
	Private Sub mnuMild_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMild.Click
		updateLevelChecked(diff_level.mild)
		createNewGrid(diff_level.mild)
	End Sub '**** SUB MnuMild_Click****

	'********************************************************************************************
	' Name: Sub mnuModerate_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Moderate puzzle
	'********************************************************************************************
	Private Sub mnuModerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuModerate.Click
		updateLevelChecked(diff_level.moderate)
		createNewGrid(diff_level.moderate)
	End Sub '**** SUB MnuModerate_Click****

	'********************************************************************************************
	' Name: Sub mnuDifficult_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Difficult puzzle
	'********************************************************************************************
	Private Sub mnuDifficult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDifficult.Click
		updateLevelChecked(diff_level.difficult)
		createNewGrid(diff_level.difficult)
	End Sub '**** SUB MnuDifficult_Click****

	'********************************************************************************************
	' Name: Sub mnuHard_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Hard puzzle
	'********************************************************************************************
	Private Sub mnuHard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHard.Click
		updateLevelChecked(diff_level.hard)
		createNewGrid(diff_level.hard)
	End Sub '**** SUB MnuHard_Click****

	'********************************************************************************************
	' Name: Sub mnuHarder_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Harder puzzle
	'********************************************************************************************
	Private Sub mnuHarder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHarder.Click
		updateLevelChecked(diff_level.harder)
		createNewGrid(diff_level.harder)
	End Sub '**** SUB MnuHarder_click ****

	'********************************************************************************************
	' Name: Sub mnuHardest_Click
	' Inputs: Object sender, EventArgs e
	' Outputs: none
	' Calls: updateLevelChecked, createNewGrid
	' Called by: main menu
	' Purpose: Starts a new Hardest puzzle
	'********************************************************************************************
	Private Sub mnuHardest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHardest.Click
		updateLevelChecked(diff_level.hardest)
		createNewGrid(diff_level.hardest)
	End Sub '**** SUB MnuHardest_click ****

	'********************************************************************************************
	' Name: Sub updateLevelChecked
	' Inputs: Integer level
	' Outputs: none
	' Calls: anyTimersAreEnabled
	' Called by: the difficulty menu items
	' Purpose: Checks the chosen difficulty and sets all of the others to false
	'********************************************************************************************
	Private Sub updateLevelChecked(ByVal level As Integer)
		' when a timer is still enabled and a new puzzle is created, a flag must be set
		' so that the timers stop enabling individually
		If anyTimersAreEnabled() Then
			finalizeTimers = True
		End If

		mnuBeginner.Checked = False
		mnuEasy.Checked = False
		mnuMild.Checked = False
		mnuModerate.Checked = False
		mnuDifficult.Checked = False
		mnuHard.Checked = False
		mnuHarder.Checked = False
		mnuHardest.Checked = False
		' Levels 0 to 7 match the eight menu items; any other value leaves all of them unchecked.
		Select Case level
			Case diff_level.beginner
				mnuBeginner.Checked = True
			Case diff_level.easy
				mnuEasy.Checked = True
			Case diff_level.mild
				mnuMild.Checked = True
			Case diff_level.moderate
				mnuModerate.Checked = True
			Case diff_level.difficult
				mnuDifficult.Checked = True
			Case diff_level.hard
				mnuHard.Checked = True
			Case diff_level.harder
				mnuHarder.Checked = True
			Case diff_level.hardest
				mnuHardest.Checked = True

		End Select

	End Sub '**** SUB updateLevelChecked ****

	'********************************************************************************************
	' Name: Sub createNewGrid
	' Inputs: int level - the level to create the new puzzle (determines prefilled squares)
	' Outputs: none
	' Calls: Many - all the initialization functions, GetField, etc.
	' Called by: Form1_Load, the difficulty menu items, PicBoard_mouseUp, youWinSequence
	' Purpose: Creates a new puzzle in the myGrid structure in accordance to the specified level.
	'********************************************************************************************
	Private Sub createNewGrid(ByVal level As Integer)
		'Erase crayon marks from the graphics object
		crayonMarksGraphics.Clear(Color.Transparent)
		usedHint = False

		' Clearing boardIsSolved makes solveGrid run again for this puzzle.
		myGrid.boardIsSolved = False

		'Get a new grid to work with
		txtCreating.Visible = True
		' DoEvents lets txtCreating paint before the blocking work below; other queued input can
		' also run here.
		Application.DoEvents()
		Dim TmpStr As String
		' GetField reads GWidth and GWmin1 and Scramble_Field reads Cell, all of which Init_Sudoku
		' sets. Init_Sudoku is called only after them, so this relies on an earlier Init_Sudoku
		' run. Init_Sudoku must still come before the loop below, because it clears the board and
		' every pencil mark.
		TmpStr = GetField(level)
		TmpStr = Scramble_Field(TmpStr)
		Init_Sudoku()

		Dim i As Integer
		i = 1
		Dim x, y As Integer
		Dim c As String
		' y changes fastest: Board(x, y) takes character 9 * x + y + 1, so Board(1, 0) takes
		' character 10.
		For x = 0 To GWmin1
			For y = 0 To GWmin1
				'get a character
				c = Mid(TmpStr, i, 1)
				i = i + 1
				myGrid.Board(x, y) = Int(c)
				' Every given digit becomes fixed; zeros become editable cells.
				If Int(c) <> 0 Then
					myGrid.BoardPosIsEditable(x, y) = False
				Else
					myGrid.BoardPosIsEditable(x, y) = True
				End If
			Next
		Next

		myGrid.Level = level

		' reset the pencil marks here
		If mnuAutoPencilMarks.Checked Then
			fillPencilmarks()
		End If

		'...and redraw the grid
		txtCreating.Visible = False

		updatePicBoard(True)

	End Sub '**** SUB createNewGrid ****

	'********************************************************************************************
	' Name: Sub Init_Sudoku
	' Inputs: none
	' Outputs: none
	' Calls: none
	' Called by: Form1_Load, MnuNewPuzzle_Click, MnuSolveSudoku_Click
	' Purpose: Initializes the "cell" array
	'********************************************************************************************	

	Sub Init_Sudoku()
		Dim rowcounter, colcounter As Integer
		Dim tmpcntr, j, i, counter, tmp As Integer
		' GWidth is the side length and GWmin1 its last index; with a GridSize of 3 these are 9
		' and 8.
		GWidth = GridSize * GridSize
		GWmin1 = GWidth - 1

		'--- dimension arrays based on real GWidth (since maybe sudoku is 16x16 cells)
		ReDim Grid(GNum)
		ReDim StartGrid(GNum)
		ReDim Cell(GWmin1, GWmin1, 1)
		ReDim BackGrid(GNum)
		ReDim ExtSolved(GNum)

		' Fill first array dimension with cell-numbers
		For rowcounter = 0 To GWmin1
			For colcounter = 0 To GWmin1
				' Cell(r, c, 0) is the 1-based string position of row r, column c. For example,
				' Cell(2, 4, 0) = 2 * 9 + 1 + 4 = 23 on a 9-wide grid.
				Cell(rowcounter, colcounter, 0) = rowcounter * GWidth + 1 + colcounter
			Next
		Next
		' Now fill second array dimension with row/column-numbers
		' these numbers calculate the cells which belong to the same row,
		' same column, or same block
		tmpcntr = -1
		For rowcounter = 0 To GridSize - 1
			For colcounter = 0 To GridSize - 1
				' tmp is the position of the top-left cell of block tmpcntr, with blocks counted
				' row by row. Cell(b, k, 1) then holds the position of the k-th cell of block b.
				' Example: block 4 starts at 27 + 3 + 1 = 31, and its last cell is 31 + 2 + 18 =
				' 51.
				tmp = rowcounter * GWidth * GridSize + colcounter * GridSize + 1
				tmpcntr = tmpcntr + 1
				counter = -1
				For i = 0 To GridSize - 1
					For j = 0 To GridSize - 1
						counter += 1
						Cell(tmpcntr, counter, 1) = tmp + j + i * GWidth
					Next
				Next
			Next
		Next

		'--- Init the board
		For rowcounter = 0 To 8
			For colcounter = 0 To 8
				myGrid.Board(rowcounter, colcounter) = 0
				myGrid.SolvedBoard(rowcounter, colcounter) = 0
				myGrid.BoardPosIsEditable(rowcounter, colcounter) = True
				'  loop through every pencil mark.
				For i = 1 To 9
					myGrid.PencilMarks(rowcounter, colcounter, i) = False
				Next
			Next
		Next

	End Sub

	'********************************************************************************************
	' Name: Function GetField
	' Inputs: Integer Lev Determines Difficulty
	' Outputs: String
	' Calls: GetKeyVal, GWidth, GWmin1, GWmin1
	' Called by: createNewGrid()
	' Purpose:
	' Get the Sudokupuzzle specified by Lev(Difficulty) and Key (Number of Puzzle)
	'********************************************************************************************
	Function GetField(ByVal Lev As Integer) As String
		Dim Key As Integer
		Dim retVal As Boolean
		Dim Val As String
		Dim ExVals(GWmin1) As Integer        ' holds the real random values for used numbers

		Dim c1, c2 As Integer

		'get new random grid from key 1 - 15

		Randomize()         ' Randomize by intialising Rnd.
		' 15 * Rnd() + 1 lies in [1, 16), so Key is 1 to 15.
		Key = Int((15 * Rnd()) + 1)
		Val = GetKeyVal(Lev, Key)

		For c1 = 0 To GWmin1
			' Draws a value from 1 to GWidth and retries while it matches an earlier pick, so
			' ExVals ends up as a permutation of 1 to GWidth.
			Do
				retVal = True
				Randomize()  ' Randomize by intialising Rnd.
				Key = Int(GWidth * Rnd()) + 1
				If Key = (GWidth + 1) Then retVal = False
				For c2 = 0 To c1
					If ExVals(c2) = Key Then retVal = False
				Next
				ExVals(c1) = Key
			Loop Until retVal = True
		Next c1

		For c1 = 0 To GWmin1
			' The puzzle file writes each digit as one of the nine letters starting at Chr(72),
			' and empty cells as x. Each letter becomes the digit at position ExVals(c1) of
			' BString, so the same puzzle comes out with its digits relabeled.
			Val = Replace(Val, Chr(72 + c1), Mid(BString, ExVals(c1), 1))
		Next c1
		Val = Replace(Val, "x", "0")
		Return (Val)
	End Function

	'*********************************************************************************************************	
	' Purpose:
	'	 Get the key string from sudokubook.sbk
	' Inputs:
	'	 Integers representing the level and specific puzzle number
	' Return Value:	
	'	 returns the specific key string
	'**********************************************************************************************************
	Function GetKeyVal(ByVal Level As Integer, ByVal Key As Integer) As String
		Dim F As New StreamReader(gamePath + "Sudokubook.sbk")
		Const LVL_STRING_LENGTH As Integer = 1284
		Dim Val As String = ""
		Try
			Dim LVL_STRING As String
			Dim fileContent As String = F.ReadToEnd
			' The level section starts at its "[Level]" header and must fit in the next 1284
			' characters. A missing header makes Substring throw, and the Catch turns that into
			' the message and an empty result.
			LVL_STRING = fileContent.Substring(fileContent.IndexOf("[" & Level & "]"), LVL_STRING_LENGTH)
			Dim valName As String = Key & "="
			' IndexOf takes the first match, and "1=" also occurs inside "11=", so each level's
			' entries must list key 1 before keys 11 to 15. Each entry must hold exactly 81
			' characters after the equals sign.
			Val = LVL_STRING.Substring(LVL_STRING.IndexOf(valName) + valName.Length, 81)

		Catch ex As Exception
			'Didn't get val.
			MsgBox("Error reading Sudokubook.sbk. Try reinstalling the program.")
		Finally
			' The reader is closed on both the success and the failure path.
			F.Close()
		End Try

		Return Val
	End Function

	'********************************************************************************************
	' Name: Sub Scramble_Field
	' Inputs: Variable holds Sudoku Grid
	' Outputs: String
	' Purpose: Shuffles rows and cols randomly
	'********************************************************************************************
	Public Function Scramble_Field(ByVal Sud As String) As String
		Dim ret, help As Integer
		Dim x As Double
		Dim y As Double
		Dim blockSize As Integer = 3
		Dim ln, c1 As Integer
		Dim caVar, caVar2, blk, hlp As Integer
		Dim pre, h As String

		pre = Sud
		ln = blockSize

		' Forty random swaps. Each one swaps two rows or columns inside one band or stack, or two
		' whole bands or stacks. All of these keep every row, column and block valid.
		For c1 = 1 To 40
			Randomize()                                                             'The lines x = Rnd:If x > 0.5 Then x = 1 Else x = 0.
			x = Rnd()
			If x > 0.5 Then x = 1 Else x = 0            '(random numbers between 0 and 1)
			Randomize() ' are important for the following Randomize.
			y = Rnd()
			If y > 0.5 Then y = 1 Else y = 0
			Randomize()                                                             'take two random numbers:
			' Int(Rnd() * ln) is 0 to 2. The loop below keeps help different from ret, so every
			' swap changes something.
			ret = Int(Rnd() * ln)                                              ' use the first to switch with
			If ret = ln Then ret = ret - 1
			Do
				Randomize()
				help = Int(Rnd() * ln)                                       ' the second
				If help = ln Then help = help - 1
			Loop While help = ret   ' until the random numbers are different

			Select Case x
				Case 0
					Randomize()      'switch two staples (x and y determine which one)...
					caVar = Int(Rnd() * ln)    ' get a random staple
					If caVar = ln Then caVar = caVar - 1
					' caVar becomes the first line of a band or stack: 0, 3 or 6.
					caVar = caVar * ln
					' When y = 1 this swaps rows caVar + ret and caVar + help; otherwise it swaps
					' the same two columns.
					If y = 1 Then
						For hlp = 0 To (ln * ln - 1)
							h = Mid(pre, Cell(caVar + ret, hlp, 0), 1)                 ' and switch it with another one
							' The Mid statement overwrites one character of pre in place.
							Mid(pre, Cell(caVar + ret, hlp, 0), 1) = Mid(pre, Cell(caVar + help, hlp, 0), 1)
							Mid(pre, Cell(caVar + help, hlp, 0), 1) = h
						Next
					Else
						For hlp = 0 To (ln * ln - 1)                                    ' and again through the whole staple
							h = Mid(pre, Cell(hlp, caVar + ret, 0), 1)
							Mid(pre, Cell(hlp, caVar + ret, 0), 1) = Mid(pre, Cell(hlp, caVar + help, 0), 1)
							Mid(pre, Cell(hlp, caVar + help, 0), 1) = h
						Next
					End If

				Case 1
					For blk = 0 To (ln - 1)    'switch two blocks (x and y determine which one)...
						If y = 1 Then
							' When y = 1, block ret * 3 + blk pairs with block help * 3 + blk,
							' which swaps two bands. Otherwise ret + blk * 3 pairs with help + blk
							' * 3, which swaps two stacks. Cells are swapped by their position
							' inside the block, so the blocks move intact.
							caVar = ret * ln + blk
							caVar2 = help * ln + blk
						Else
							caVar = ret + blk * ln
							caVar2 = help + blk * ln
						End If
						For hlp = 0 To (ln * ln - 1)                        'and again through the blocks
							h = Mid(pre, Cell(caVar, hlp, 1), 1)
							Mid(pre, Cell(caVar, hlp, 1), 1) = Mid(pre, Cell(caVar2, hlp, 1), 1)
							Mid(pre, Cell(caVar2, hlp, 1), 1) = h
						Next
					Next
			End Select
		Next

		Return pre
	End Function

	'********************************************************************************************
	' Name: Mnu_SolveSudoku_Click
	' Purpose: It just Solves Sudoku
	'********************************************************************************************
	Private Sub mnuSolveSudoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSolveSudoku.Click
		' Cells the solver could not settle keep a SolvedBoard value of 0, so this copy empties
		' them. Editability is not changed.
		solveGrid()
		Dim x, y As Integer

		For x = 0 To 8
			For y = 0 To 8
				myGrid.Board(x, y) = myGrid.SolvedBoard(x, y)
			Next
		Next

		updatePicBoard()
	End Sub
	Private Sub solveGrid()
		' The result is cached. Once boardIsSolved is True the solver does not run again until
		' createNewGrid clears it, and it is set even when solving fails.
		If Not myGrid.boardIsSolved Then
			' show the user that the solver is running
			txtSolving.Visible = True

			Init_Solver()
			Dim TmpStr As String
			'define grid
			Dim x, y, nr As Integer
			For x = 0 To 8
				For y = 0 To 8
					' Cells are numbered 1 to 81 row by row, with y as the row: (x = 2, y = 1) is
					' cell 12. The same formula copies the results back, so the two loops must
					' stay in step.
					nr = x + 1 + (y * 9)
					' Don't overwrite the 'predefined' squares with updates
					If Not myGrid.BoardPosIsEditable(x, y) Then
						' Only the fixed givens go to the solver, so player entries, right or
						' wrong, do not affect SolvedBoard.
						DefGrid(nr, CStr(myGrid.Board(x, y)))
					End If
				Next
			Next

			' Solve the grid and tell the user if that fails
			If Not SolveSudoku() Then
				txtSolving.Visible = False
				TmpStr = "Could not solve this puzzle" & vbCrLf
				MsgBox(TmpStr)
			End If

			' Copy the grid into the 'solved board'
			For x = 0 To 8
				For y = 0 To 8
					nr = x + 1 + (y * 9)
					' Grid(nr) holds a cell's remaining candidates. Only cells down to one
					' candidate are copied, so a failed solve still fills in what it settled.
					If Len(Grid(nr)) = 1 Then
						' load the solved grid into the 'solved board'
						myGrid.SolvedBoard(x, y) = Int(Grid(nr))
					End If
				Next
			Next

			txtSolving.Visible = False
			' This is also set after a failed solve, so the failure message appears at most once
			' per puzzle.
			myGrid.boardIsSolved = True
		End If
	End Sub

	'********************************************************************************************
	' Name: Sub Init_Solver
	' Inputs: none
	' Outputs: none
	' Calls: none
	' Called by: solveGrid
	' Purpose: Initialize Values For Solving Algorithm
	'********************************************************************************************
	Public Sub Init_Solver()
		' set grid to all unknown
		Dim c As Integer
		For c = 1 To GNum
			StartGrid(c) = ""
			' Every cell starts with BString as its candidates, and an empty StartGrid entry means
			' no given.
			Grid(c) = BString
		Next

		' reset some values
		MethUsed(0) = 0
		MethUsed(1) = 0
		UsedMeth = ""
		TPoints = 0
		HintOn = False
		ToGo = GNum

		' ResetGrid has one character per cell. DefGrid overwrites the givens in place, so it must
		' stay 81 characters long.
		ResetGrid = "000000000000000000000000000000000000000000000000000000000000000000000000000000000"
	End Sub

	'********************************************************************************************
	' Name: Sub DefGrid
	' Inputs: int field - the number of the cell, 
	'			 string value - the value of the cell,
	' Outputs: none
	' Calls: none
	' Called by: solveGrid
	' Purpose: Define The Grid from Input
	'********************************************************************************************
	Public Sub DefGrid(ByVal Field As Integer, ByVal Value As String)
		StartGrid(Field) = Value
		' Field is a 1-based position and Value is one character; the Mid statement never changes
		' the string's length.
		Mid(ResetGrid, Field, 1) = Value
	End Sub

	'********************************************************************************************
	' Name: function SolveSuduku
	' Inputs: none
	' Outputs: Boolean
	' Calls: All the Solve(a-h) methods
	' Called by: solveGrid
	' Purpose: Solves A Single Suduku
	'********************************************************************************************
	Public Function SolveSudoku() As Boolean
		' LastEmpty is the cell being guessed, LastSelect counts how many of its candidates have
		' been tried, and LastGuess records whether a backup exists.
		Dim LastGuess, LastSelect, LastEmpty As Integer
		Dim tt As Boolean
		' DoEvents lets the form repaint during the solve; queued clicks can also run their
		' handlers here.
		System.Windows.Forms.Application.DoEvents()
		ExtSolved(0) = 0
		LastGuess = 0
		LastSelect = 0
		LastEmpty = 0
		UsedUseGues = False
		MinPossibilities = 1
		SolveA()

		' the solution is 'locked' until the user says otherwise (click "Reveal Mistakes" again)
		'   this keeps the hints from using the solved/revealed squares as helps.
		Do
			' Returns False early once a hint is found in hint mode, skipping the final log entry.
			If HintOn And GotHint Then
				System.Windows.Forms.Application.DoEvents()
				Exit Function
			End If
			If IsSolved() Then
				' This is the only place the result becomes True; every other exit returns the
				' default False.
				SolveSudoku = True
				Exit Do
			End If
			Dim counter3 As Integer
			' The methods are tried in order, and the loop starts again from SolveB after any
			' success. The later methods therefore run only when all the earlier ones are stuck.
			tt = SolveB()           'Only allow the algorithm
			If tt = False Then      'to use the other solve
				tt = SolveC()       'methods if the other solve
				If tt = False Then  'methods fail
					tt = SolveD()
					If tt = False Then
						tt = SolveE()
						If tt = False Then
							tt = SolveF()
							If tt = False Then
								tt = SolveG()
								If tt = False Then
									tt = SolveH()
									If tt = False Then
										' unable to make a move without guessing
										' the hint algorithm should NEVER guess
										' if can only possibly happen when HintOn = False
										If UseGuessing = True Then
											Dim minColNr As Integer   ' the position of the selected square
											UsedUseGues = True
											' LastEmpty reaching GNum + 1 means every cell's
											' candidates have been tried.
											If LastEmpty = GNum + 1 Then
												' Unable to solve even with guessing
												' This should Never happen!
												Exit Do
											End If

											SolveMethod = 99

											' The first guess saves the grid. Every later guess
											' restores that one snapshot before trying the next
											' candidate, so only one guessed cell is in force at a
											' time.
											If LastGuess = 0 Then
												CopyToBackup()
												LastSelect = 0
											Else
												CopyFromBackup()
											End If
											LastGuess = 1

											' let the computer make a 'guess'
											Do
												counter3 = Len(Grid(LastEmpty))
												If counter3 > 1 Then
													minColNr = LastEmpty
													MakeLog(99, "", minColNr, Mid(Grid(LastEmpty), LastSelect + 1, 1), "", "", "")
													' let the computer make the guess (save it to the grid)
													Grid(LastEmpty) = Mid(Grid(LastEmpty), LastSelect + 1, 1)
													LastSelect = LastSelect + 1   ' increment selected guess
													' index of selected guess > number of possible guesses
													If LastSelect = counter3 Then
														LastSelect = 0
														' reset exhausted guesses
														' and make a new guess on the next square
														LastEmpty = LastEmpty + 1
													End If
													SetGrid(minColNr)
													Exit Do
												End If
												LastEmpty = LastEmpty + 1
											Loop While LastEmpty < GNum + 1
										Else
											Exit Do
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If

		Loop

		SolveMethod = 0
		MakeLog(0, "", 1, "1", "", "", "")
		' TPoints is restored from BuTPoints only when guessing ran out of cells.
		If LastEmpty = GNum + 1 Then
			TPoints = BuTPoints
		End If
		System.Windows.Forms.Application.DoEvents()
	End Function
End Class
