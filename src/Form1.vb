' Hosts a Sudoku game in one Windows Forms window. Main runs the form, and InitializeComponent
' builds its parts: the menus, a toolbar whose right-click menu sets crayon colour and thickness,
' the board and choices picture boxes, two status boxes and a hidden skin panel that both share
' spots with those picture boxes, and five timers. Form1_Load must run its steps in order: it
' makes a beginner Grid before loadSettings, because applySettings reads myGrid.Level, and it
' builds Squares from the loaded skin. It then makes the off-screen bitmaps and calls Init_Sudoku
' before creating a puzzle at the loaded level. Form1_Deactivate saves the settings and, if Save
' on Exit is on, the grid of the current slot.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Application.Run shows the new form and runs its message loop, so Main returns only after the
    ''' window has closed.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' InitializeComponent fills this with File, Tools, Options and Help at indices 0 to 3, then
    ''' makes it the form's Menu.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    ''' <summary>
    ''' txtCreating and txtSolving have the same location (35,304) and size (219x20), and both start
    ''' hidden, so only one should be shown at a time.
    ''' </summary>
    Friend WithEvents txtCreating As System.Windows.Forms.TextBox
    Friend WithEvents txtSolving As System.Windows.Forms.TextBox
    Friend WithEvents mnuClearPencilMarks As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The timer intervals are: scrollTimer 40 ms, transitionTimer 150 ms, hintBlinkTimer and
    ''' revealMistakesTimer 250 ms each, and autoSaveTimer 60000 ms, which is one minute.
    ''' </summary>
    Friend WithEvents scrollTimer As System.Windows.Forms.Timer
    Friend WithEvents myOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuBoldSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The toolbar's ContextMenu is CrayonMenu, so a right-click anywhere on the toolbar opens the
    ''' colour and thickness choices. Its buttons take 16x16 images from ToolbarIcons.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Pencil, Eraser and Crayon all use the ToggleButton style, so each button keeps its own
    ''' pushed state when clicked.
    ''' </summary>
    Friend WithEvents Pencil As System.Windows.Forms.ToolBarButton
    Friend WithEvents Eraser As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolbarIcons As System.Windows.Forms.ImageList
    Friend WithEvents mnuBurnGridAsNewGame As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSeparator As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' lstSkins, picSkinPreview and the OK and Cancel buttons sit inside SkinPanel. That panel has
    ''' the same location (35,44) and size (219x219) as picBoard and starts hidden, so showing it
    ''' covers the board.
    ''' </summary>
    Friend WithEvents lstSkins As System.Windows.Forms.ListBox
    Friend WithEvents btnSkinOK As System.Windows.Forms.Button
    Friend WithEvents btnSkinCancel As System.Windows.Forms.Button
    Friend WithEvents picSkinPreview As System.Windows.Forms.PictureBox
    Friend WithEvents SkinPanel As System.Windows.Forms.Panel
    Friend WithEvents lblChooseSkin As System.Windows.Forms.Label
    Friend WithEvents transitionTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' The eight level items under New Sudoku are RadioCheck items at indices 0 to 7, the same
    ''' order as diff_level.
    ''' </summary>
    Friend WithEvents mnuBeginner As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoad As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The Load and Save As submenus each hold Grid 1 to Grid 5 at indices 0 to 4.
    ''' </summary>
    Friend WithEvents mnuLoadGrid1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadGrid2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadGrid3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadGrid4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoadGrid5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsGrid1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsGrid2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsGrid3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsGrid4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsGrid5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MenuItem2, 3, 5, 6, 7, 9 and 43 have the text "-", which Windows Forms draws as a separator
    ''' line, not as a command.
    ''' </summary>
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The Auto Save items are RadioCheck items at indices 0 to 4: Don't Auto Save, then every 1,
    ''' 5, 10 and 15 minutes.
    ''' </summary>
    Friend WithEvents mnuOneMinute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFiveMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTenMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFifteenMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDontAutoSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveOnExit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Its interval is one minute, which matches the shortest Auto Save choice.
    ''' </summary>
    Friend WithEvents autoSaveTimer As System.Windows.Forms.Timer
    Friend WithEvents revealMistakesTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuAutoPencilMarks As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSeparator2 As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuCreate = New System.Windows.Forms.MenuItem
        Me.mnuBeginner = New System.Windows.Forms.MenuItem
        Me.mnuEasy = New System.Windows.Forms.MenuItem
        Me.mnuMild = New System.Windows.Forms.MenuItem
        Me.mnuModerate = New System.Windows.Forms.MenuItem
        Me.mnuDifficult = New System.Windows.Forms.MenuItem
        Me.mnuHard = New System.Windows.Forms.MenuItem
        Me.mnuHarder = New System.Windows.Forms.MenuItem
        Me.mnuHardest = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuResetSudoku = New System.Windows.Forms.MenuItem
        Me.mnuClearSudoku = New System.Windows.Forms.MenuItem
        Me.mnuBurnGridAsNewGame = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsGrid1 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsGrid2 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsGrid3 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsGrid4 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsGrid5 = New System.Windows.Forms.MenuItem
        Me.mnuLoad = New System.Windows.Forms.MenuItem
        Me.mnuLoadGrid1 = New System.Windows.Forms.MenuItem
        Me.mnuLoadGrid2 = New System.Windows.Forms.MenuItem
        Me.mnuLoadGrid3 = New System.Windows.Forms.MenuItem
        Me.mnuLoadGrid4 = New System.Windows.Forms.MenuItem
        Me.mnuLoadGrid5 = New System.Windows.Forms.MenuItem
        Me.mnuAutoSave = New System.Windows.Forms.MenuItem
        Me.mnuDontAutoSave = New System.Windows.Forms.MenuItem
        Me.mnuOneMinute = New System.Windows.Forms.MenuItem
        Me.mnuFiveMinutes = New System.Windows.Forms.MenuItem
        Me.mnuTenMinutes = New System.Windows.Forms.MenuItem
        Me.mnuFifteenMinutes = New System.Windows.Forms.MenuItem
        Me.mnuSaveOnExit = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuHint = New System.Windows.Forms.MenuItem
        Me.mnuNonSpoilerHints = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuRevealMistakes = New System.Windows.Forms.MenuItem
        Me.mnuSolveSudoku = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuAutoPencilMarks = New System.Windows.Forms.MenuItem
        Me.mnuClearPencilMarks = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuBoldSelected = New System.Windows.Forms.MenuItem
        Me.mnuBoldOriginalGame = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuChooseSkin = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.CrayonMenu = New System.Windows.Forms.ContextMenu
        Me.mnuRed = New System.Windows.Forms.MenuItem
        Me.mnuYellow = New System.Windows.Forms.MenuItem
        Me.mnuGreen = New System.Windows.Forms.MenuItem
        Me.mnuBlue = New System.Windows.Forms.MenuItem
        Me.MenuItem43 = New System.Windows.Forms.MenuItem
        Me.mnuThickness = New System.Windows.Forms.MenuItem
        Me.mnuThin = New System.Windows.Forms.MenuItem
        Me.mnuMedium = New System.Windows.Forms.MenuItem
        Me.mnuThick = New System.Windows.Forms.MenuItem
        Me.mnuClearCrayonMarks = New System.Windows.Forms.MenuItem
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.Pencil = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSeparator = New System.Windows.Forms.ToolBarButton
        Me.Eraser = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.Crayon = New System.Windows.Forms.ToolBarButton
        Me.ToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.picBoard = New System.Windows.Forms.PictureBox
        Me.picChoices = New System.Windows.Forms.PictureBox
        Me.txtCreating = New System.Windows.Forms.TextBox
        Me.txtSolving = New System.Windows.Forms.TextBox
        Me.SkinPanel = New System.Windows.Forms.Panel
        Me.lblChooseSkin = New System.Windows.Forms.Label
        Me.lstSkins = New System.Windows.Forms.ListBox
        Me.picSkinPreview = New System.Windows.Forms.PictureBox
        Me.btnSkinOK = New System.Windows.Forms.Button
        Me.btnSkinCancel = New System.Windows.Forms.Button
        Me.myOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.hintBlinkTimer = New System.Windows.Forms.Timer(Me.components)
        Me.revealMistakesTimer = New System.Windows.Forms.Timer(Me.components)
        Me.scrollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.transitionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.autoSaveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SkinPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTools, Me.mnuOptions, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreate, Me.MenuItem2, Me.mnuResetSudoku, Me.mnuClearSudoku, Me.mnuBurnGridAsNewGame, Me.MenuItem3, Me.mnuSaveAs, Me.mnuLoad, Me.mnuAutoSave, Me.mnuSaveOnExit, Me.MenuItem5, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuCreate
        '
        Me.mnuCreate.Index = 0
        Me.mnuCreate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBeginner, Me.mnuEasy, Me.mnuMild, Me.mnuModerate, Me.mnuDifficult, Me.mnuHard, Me.mnuHarder, Me.mnuHardest})
        Me.mnuCreate.Text = "&New Sudoku"
        '
        'mnuBeginner
        '
        Me.mnuBeginner.Index = 0
        Me.mnuBeginner.RadioCheck = True
        Me.mnuBeginner.Text = "&Beginner"
        '
        'mnuEasy
        '
        Me.mnuEasy.Index = 1
        Me.mnuEasy.RadioCheck = True
        Me.mnuEasy.Text = "&Easy"
        '
        'mnuMild
        '
        Me.mnuMild.Index = 2
        Me.mnuMild.RadioCheck = True
        Me.mnuMild.Text = "M&ild"
        '
        'mnuModerate
        '
        Me.mnuModerate.Index = 3
        Me.mnuModerate.RadioCheck = True
        Me.mnuModerate.Text = "&Moderate"
        '
        'mnuDifficult
        '
        Me.mnuDifficult.Index = 4
        Me.mnuDifficult.RadioCheck = True
        Me.mnuDifficult.Text = "&Difficult"
        '
        'mnuHard
        '
        Me.mnuHard.Index = 5
        Me.mnuHard.RadioCheck = True
        Me.mnuHard.Text = "&Hard"
        '
        'mnuHarder
        '
        Me.mnuHarder.Index = 6
        Me.mnuHarder.RadioCheck = True
        Me.mnuHarder.Text = "Ha&rder"
        '
        'mnuHardest
        '
        Me.mnuHardest.Index = 7
        Me.mnuHardest.RadioCheck = True
        Me.mnuHardest.Text = "Hardes&t"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'mnuResetSudoku
        '
        Me.mnuResetSudoku.Index = 2
        Me.mnuResetSudoku.Text = "&Reset Sudoku"
        '
        'mnuClearSudoku
        '
        Me.mnuClearSudoku.Index = 3
        Me.mnuClearSudoku.Text = "&Clear Sudoku"
        '
        'mnuBurnGridAsNewGame
        '
        Me.mnuBurnGridAsNewGame.Index = 4
        Me.mnuBurnGridAsNewGame.Text = "&Burn Grid as New Game"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Text = "-"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 6
        Me.mnuSaveAs.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSaveAsGrid1, Me.mnuSaveAsGrid2, Me.mnuSaveAsGrid3, Me.mnuSaveAsGrid4, Me.mnuSaveAsGrid5})
        Me.mnuSaveAs.Text = "&Save As"
        '
        'mnuSaveAsGrid1
        '
        Me.mnuSaveAsGrid1.Index = 0
        Me.mnuSaveAsGrid1.Text = "Grid &1"
        '
        'mnuSaveAsGrid2
        '
        Me.mnuSaveAsGrid2.Index = 1
        Me.mnuSaveAsGrid2.Text = "Grid &2"
        '
        'mnuSaveAsGrid3
        '
        Me.mnuSaveAsGrid3.Index = 2
        Me.mnuSaveAsGrid3.Text = "Grid &3"
        '
        'mnuSaveAsGrid4
        '
        Me.mnuSaveAsGrid4.Index = 3
        Me.mnuSaveAsGrid4.Text = "Grid &4"
        '
        'mnuSaveAsGrid5
        '
        Me.mnuSaveAsGrid5.Index = 4
        Me.mnuSaveAsGrid5.Text = "Grid &5"
        '
        'mnuLoad
        '
        Me.mnuLoad.Index = 7
        Me.mnuLoad.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLoadGrid1, Me.mnuLoadGrid2, Me.mnuLoadGrid3, Me.mnuLoadGrid4, Me.mnuLoadGrid5})
        Me.mnuLoad.Text = "&Load"
        '
        'mnuLoadGrid1
        '
        Me.mnuLoadGrid1.Index = 0
        Me.mnuLoadGrid1.Text = "Grid &1"
        '
        'mnuLoadGrid2
        '
        Me.mnuLoadGrid2.Index = 1
        Me.mnuLoadGrid2.Text = "Grid &2"
        '
        'mnuLoadGrid3
        '
        Me.mnuLoadGrid3.Index = 2
        Me.mnuLoadGrid3.Text = "Grid &3"
        '
        'mnuLoadGrid4
        '
        Me.mnuLoadGrid4.Index = 3
        Me.mnuLoadGrid4.Text = "Grid &4"
        '
        'mnuLoadGrid5
        '
        Me.mnuLoadGrid5.Index = 4
        Me.mnuLoadGrid5.Text = "Grid &5"
        '
        'mnuAutoSave
        '
        Me.mnuAutoSave.Index = 8
        Me.mnuAutoSave.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDontAutoSave, Me.mnuOneMinute, Me.mnuFiveMinutes, Me.mnuTenMinutes, Me.mnuFifteenMinutes})
        Me.mnuAutoSave.Text = "&Auto Save"
        '
        'mnuDontAutoSave
        '
        Me.mnuDontAutoSave.Index = 0
        Me.mnuDontAutoSave.RadioCheck = True
        Me.mnuDontAutoSave.Text = "&Don't Auto Save"
        '
        'mnuOneMinute
        '
        Me.mnuOneMinute.Index = 1
        Me.mnuOneMinute.RadioCheck = True
        Me.mnuOneMinute.Text = "Every &1 Minute"
        '
        'mnuFiveMinutes
        '
        Me.mnuFiveMinutes.Index = 2
        Me.mnuFiveMinutes.RadioCheck = True
        Me.mnuFiveMinutes.Text = "Every &5 Minutes"
        '
        'mnuTenMinutes
        '
        Me.mnuTenMinutes.Index = 3
        Me.mnuTenMinutes.RadioCheck = True
        Me.mnuTenMinutes.Text = "Every 1&0 Minutes"
        '
        'mnuFifteenMinutes
        '
        Me.mnuFifteenMinutes.Index = 4
        Me.mnuFifteenMinutes.RadioCheck = True
        Me.mnuFifteenMinutes.Text = "Every 15 &Minutes"
        '
        'mnuSaveOnExit
        '
        Me.mnuSaveOnExit.Index = 9
        Me.mnuSaveOnExit.Text = "Save on E&xit"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 10
        Me.MenuItem5.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 11
        Me.mnuExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 1
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHint, Me.mnuNonSpoilerHints, Me.MenuItem6, Me.mnuRevealMistakes, Me.mnuSolveSudoku, Me.MenuItem9, Me.mnuAutoPencilMarks, Me.mnuClearPencilMarks})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuHint
        '
        Me.mnuHint.Index = 0
        Me.mnuHint.Text = "&Hint"
        '
        'mnuNonSpoilerHints
        '
        Me.mnuNonSpoilerHints.Index = 1
        Me.mnuNonSpoilerHints.Text = "&Non-Spoiler Hints"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'mnuRevealMistakes
        '
        Me.mnuRevealMistakes.Index = 3
        Me.mnuRevealMistakes.Text = "&Reveal Mistakes"
        '
        'mnuSolveSudoku
        '
        Me.mnuSolveSudoku.Index = 4
        Me.mnuSolveSudoku.Text = "&Solve"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 5
        Me.MenuItem9.Text = "-"
        '
        'mnuAutoPencilMarks
        '
        Me.mnuAutoPencilMarks.Index = 6
        Me.mnuAutoPencilMarks.Text = "&Auto Pencil Marks"
        '
        'mnuClearPencilMarks
        '
        Me.mnuClearPencilMarks.Index = 7
        Me.mnuClearPencilMarks.Text = "&Clear Pencil Marks"
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 2
        Me.mnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBoldSelected, Me.mnuBoldOriginalGame, Me.MenuItem7, Me.mnuChooseSkin})
        Me.mnuOptions.Text = "&Options"
        '
        'mnuBoldSelected
        '
        Me.mnuBoldSelected.Index = 0
        Me.mnuBoldSelected.Text = "Bold &Selected"
        '
        'mnuBoldOriginalGame
        '
        Me.mnuBoldOriginalGame.Index = 1
        Me.mnuBoldOriginalGame.Text = "Bold &Original Game"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'mnuChooseSkin
        '
        Me.mnuChooseSkin.Index = 3
        Me.mnuChooseSkin.Text = "Choose S&kin..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "&About"
        '
        'CrayonMenu
        '
        Me.CrayonMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRed, Me.mnuYellow, Me.mnuGreen, Me.mnuBlue, Me.MenuItem43, Me.mnuThickness, Me.mnuClearCrayonMarks})
        '
        'mnuRed
        '
        Me.mnuRed.Checked = True
        Me.mnuRed.Index = 0
        Me.mnuRed.RadioCheck = True
        Me.mnuRed.Text = "&Red"
        '
        'mnuYellow
        '
        Me.mnuYellow.Index = 1
        Me.mnuYellow.RadioCheck = True
        Me.mnuYellow.Text = "&Yellow"
        '
        'mnuGreen
        '
        Me.mnuGreen.Index = 2
        Me.mnuGreen.RadioCheck = True
        Me.mnuGreen.Text = "&Green"
        '
        'mnuBlue
        '
        Me.mnuBlue.Index = 3
        Me.mnuBlue.RadioCheck = True
        Me.mnuBlue.Text = "&Blue"
        '
        'MenuItem43
        '
        Me.MenuItem43.Index = 4
        Me.MenuItem43.Text = "-"
        '
        'mnuThickness
        '
        Me.mnuThickness.Index = 5
        Me.mnuThickness.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuThin, Me.mnuMedium, Me.mnuThick})
        Me.mnuThickness.Text = "&Thickness"
        '
        'mnuThin
        '
        Me.mnuThin.Index = 0
        Me.mnuThin.RadioCheck = True
        Me.mnuThin.Text = "T&hin"
        '
        'mnuMedium
        '
        Me.mnuMedium.Checked = True
        Me.mnuMedium.Index = 1
        Me.mnuMedium.RadioCheck = True
        Me.mnuMedium.Text = "&Medium"
        '
        'mnuThick
        '
        Me.mnuThick.Index = 2
        Me.mnuThick.RadioCheck = True
        Me.mnuThick.Text = "Thi&ck"
        '
        'mnuClearCrayonMarks
        '
        Me.mnuClearCrayonMarks.Index = 6
        Me.mnuClearCrayonMarks.Text = "&Clear Crayon Marks"
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Pencil, Me.ToolBarSeparator, Me.Eraser, Me.ToolBarSeparator2, Me.Crayon})
        Me.ToolBar.ContextMenu = Me.CrayonMenu
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.ToolbarIcons
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(290, 28)
        Me.ToolBar.TabIndex = 0
        Me.ToolBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'Pencil
        '
        Me.Pencil.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.Pencil.Text = "Pencil"
        Me.Pencil.ToolTipText = "Pencil: clicks toggle a pencil mark of the chosen digit"
        '
        'ToolBarSeparator
        '
        Me.ToolBarSeparator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Eraser
        '
        Me.Eraser.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.Eraser.Text = "Eraser"
        Me.Eraser.ToolTipText = "Eraser: clicks clear a square's digit or its pencil marks"
        '
        'ToolBarSeparator2
        '
        Me.ToolBarSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Crayon
        '
        Me.Crayon.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.Crayon.Text = "Crayon"
        Me.Crayon.ToolTipText = "Crayon: drag on the board to draw; right-click the toolbar for colour and thickness"
        '
        'ToolbarIcons
        '
        Me.ToolbarIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolbarIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'picBoard
        '
        Me.picBoard.Location = New System.Drawing.Point(35, 44)
        Me.picBoard.Name = "picBoard"
        Me.picBoard.Size = New System.Drawing.Size(219, 219)
        Me.picBoard.TabIndex = 1
        Me.picBoard.TabStop = False
        '
        'picChoices
        '
        Me.picChoices.Location = New System.Drawing.Point(35, 271)
        Me.picChoices.Name = "picChoices"
        Me.picChoices.Size = New System.Drawing.Size(219, 25)
        Me.picChoices.TabIndex = 2
        Me.picChoices.TabStop = False
        '
        'txtCreating
        '
        Me.txtCreating.Location = New System.Drawing.Point(35, 304)
        Me.txtCreating.Name = "txtCreating"
        Me.txtCreating.ReadOnly = True
        Me.txtCreating.Size = New System.Drawing.Size(219, 20)
        Me.txtCreating.TabIndex = 3
        Me.txtCreating.Text = "Creating a new Sudoku..."
        Me.txtCreating.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCreating.Visible = False
        '
        'txtSolving
        '
        Me.txtSolving.Location = New System.Drawing.Point(35, 304)
        Me.txtSolving.Name = "txtSolving"
        Me.txtSolving.ReadOnly = True
        Me.txtSolving.Size = New System.Drawing.Size(219, 20)
        Me.txtSolving.TabIndex = 4
        Me.txtSolving.Text = "Solving the Sudoku..."
        Me.txtSolving.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSolving.Visible = False
        '
        'SkinPanel
        '
        Me.SkinPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SkinPanel.Controls.Add(Me.btnSkinCancel)
        Me.SkinPanel.Controls.Add(Me.btnSkinOK)
        Me.SkinPanel.Controls.Add(Me.picSkinPreview)
        Me.SkinPanel.Controls.Add(Me.lstSkins)
        Me.SkinPanel.Controls.Add(Me.lblChooseSkin)
        Me.SkinPanel.Location = New System.Drawing.Point(35, 44)
        Me.SkinPanel.Name = "SkinPanel"
        Me.SkinPanel.Size = New System.Drawing.Size(219, 219)
        Me.SkinPanel.TabIndex = 5
        Me.SkinPanel.Visible = False
        '
        'lblChooseSkin
        '
        Me.lblChooseSkin.Location = New System.Drawing.Point(8, 8)
        Me.lblChooseSkin.Name = "lblChooseSkin"
        Me.lblChooseSkin.Size = New System.Drawing.Size(200, 16)
        Me.lblChooseSkin.TabIndex = 0
        Me.lblChooseSkin.Text = "Choose a skin:"
        '
        'lstSkins
        '
        Me.lstSkins.Location = New System.Drawing.Point(8, 28)
        Me.lstSkins.Name = "lstSkins"
        Me.lstSkins.Size = New System.Drawing.Size(160, 147)
        Me.lstSkins.TabIndex = 1
        '
        'picSkinPreview
        '
        Me.picSkinPreview.Location = New System.Drawing.Point(180, 28)
        Me.picSkinPreview.Name = "picSkinPreview"
        Me.picSkinPreview.Size = New System.Drawing.Size(25, 25)
        Me.picSkinPreview.TabIndex = 2
        Me.picSkinPreview.TabStop = False
        '
        'btnSkinOK
        '
        Me.btnSkinOK.Location = New System.Drawing.Point(48, 185)
        Me.btnSkinOK.Name = "btnSkinOK"
        Me.btnSkinOK.Size = New System.Drawing.Size(75, 23)
        Me.btnSkinOK.TabIndex = 3
        Me.btnSkinOK.Text = "OK"
        '
        'btnSkinCancel
        '
        Me.btnSkinCancel.Location = New System.Drawing.Point(131, 185)
        Me.btnSkinCancel.Name = "btnSkinCancel"
        Me.btnSkinCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnSkinCancel.TabIndex = 4
        Me.btnSkinCancel.Text = "Cancel"
        '
        'hintBlinkTimer
        '
        Me.hintBlinkTimer.Interval = 250
        '
        'revealMistakesTimer
        '
        Me.revealMistakesTimer.Interval = 250
        '
        'scrollTimer
        '
        Me.scrollTimer.Interval = 40
        '
        'transitionTimer
        '
        Me.transitionTimer.Interval = 150
        '
        'autoSaveTimer
        '
        Me.autoSaveTimer.Interval = 60000
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(290, 340)
        Me.Controls.Add(Me.SkinPanel)
        Me.Controls.Add(Me.txtSolving)
        Me.Controls.Add(Me.txtCreating)
        Me.Controls.Add(Me.picChoices)
        Me.Controls.Add(Me.picBoard)
        Me.Controls.Add(Me.ToolBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SuperDoku"
        Me.SkinPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

#Region " Form Variables "

    Public version As String
    Public selected As Integer 'Counts selected squares, for mouse clicking and keyboard.
    Public backupSelected As Integer 'Counts selected squares before being set to 0

    ''' <summary>
    ''' This is built from mySettings.skin in Form1_Load, so it can only be created after
    ''' loadSettings has run.
    ''' </summary>
    Public mySquares As Squares
    Public myGrid As Grid
    Public mySettings As Settings

    ''' <summary>
    ''' This and the backup arrays below are indexed by two board coordinates. backupPencilMarks has
    ''' a third index.
    ''' </summary>
    Public BoardPosIsMistake(,) As Boolean
    Public TempBoard(,) As Integer 'This variable is used for a temporary board configuration.
    Public backupBoard(,) As Integer ' Used in burning generated grid as fixed game
    Public backupBoardPosIsEditable(,) As Boolean
    Public backupPencilMarks(,,) As Boolean

    'if Defaults are blue and
    'if alt is blue too, leave as is (only one will be true at a time)
    Public STANDARD_DEF As Integer 'Constant value, do not change
    Public STANDARD_ALT As Integer 'Constant value, do not change
    Public BOLD_DEF As Integer 'Constant value, do not change
    Public BOLD_ALT As Integer 'Constant value, do not change

    Public WRONG As Integer 'The color when a user is wrong.

    Public winArray(,) As Boolean 'Gets if the space is colored in or not (True=Colored In)
    Public displayImg(,) As Boolean 'Displays if color is true (Used for scrolling)

    Public scrollCount As Integer

    Public tickCount As Integer

    Public transitionOrder(,) As Integer

    Public maxTransitionOrder As Integer

    Public cheatCode As String
    Public cheatAttempt As String

    Public usedHint As Boolean
    Public finalizeTimers As Boolean

    Public saveIndex As Integer
    Public changedSinceSave As Boolean


    ''' <summary>
    ''' Each Bitmap is paired with a Graphics made by Graphics.FromImage, so drawing goes into the
    ''' bitmap and not the screen. Form1_Load sizes the bitmaps to picBoard (219x219) and picChoices
    ''' (219x25).
    ''' </summary>
    Public choicesBuffer As Bitmap
    Public choicesGraphics As Graphics
    Public boardBuffer As Bitmap
    Public boardGraphics As Graphics
    Public crayonMarksBuffer As Bitmap
    Public crayonMarksGraphics As Graphics

    Public oldCrayonX As Integer
    Public oldCrayonY As Integer
    Public restartCrayonMarks As Boolean

    ''' <summary>
    ''' This is the program's folder with a trailing separator, so a file name can be appended
    ''' straight onto it.
    ''' </summary>
    Public gamePath As String

    ''' <summary>
    ''' Red is the crayon colour checked by default.
    ''' </summary>
    Friend WithEvents mnuRed As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSolveSudoku As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGreen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEasy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModerate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBlue As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuThickness As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents picChoices As System.Windows.Forms.PictureBox
    Friend WithEvents mnuThin As System.Windows.Forms.MenuItem
    Friend WithEvents picBoard As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Medium is the crayon thickness checked by default.
    ''' </summary>
    Friend WithEvents mnuMedium As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuThick As System.Windows.Forms.MenuItem
    Friend WithEvents mnuYellow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearCrayonMarks As System.Windows.Forms.MenuItem
    Friend WithEvents Crayon As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuRevealMistakes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuResetSudoku As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearSudoku As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNonSpoilerHints As System.Windows.Forms.MenuItem
    Friend WithEvents hintBlinkTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuMild As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDifficult As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This menu is opened from the toolbar. It holds four colours, a separator, the Thickness
    ''' submenu and Clear Crayon Marks, at indices 0 to 6.
    ''' </summary>
    Friend WithEvents CrayonMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuHarder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHardest As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChooseSkin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBoldOriginalGame As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
#End Region

#Region " Game Variables "
    ''''''''''''''''''''''''''''''''''''''''
    ' Common Variables
    ''''''''''''''''''''''''''''''''''''''''
    Public GridSize As Integer    '9x9 10x10
    Public GWidth As Integer      'square of gridsize
    Public GWmin1 As Integer      'Gwidth-1
    Public GNum As Integer        'Number of positions on the board
    Public Cell(,,) As Integer    'Game for Solving/Generate
    Public BString As String      'Symbols a position can hold
    Public UseGuessing As Boolean 'T/F during solving/generating process
    ''''''''''''''''''''''''''''''''''''''''
    ' Vars to Create/Solve Puzzle.
    ''''''''''''''''''''''''''''''''''''''''
    Private StartGrid() As String   'Solved grid. Also Start of Create game
    Public Grid() As String         'Candidates left at each position
    Public MethUsed() As Integer    'Count of method changes, last method used
    Public UsedMeth As String       'String of Meths used for most puzzle diffic
    Public TPoints As Long          'Difficulty points of the solution
    Private HintOn As Boolean       'Toggle to get hint when solving
    Private GotHint As Boolean      'If hint successful MarkClues omitted
    Private ToGo As Integer         'Stop solving routine at 0
    Private ResetGrid As String     'Save Grid after removing clues
    ''''''''''''''''''''''''''''''''''''''''
    ' Length of Storage Arrays
    Private ExtSolved() As Integer  'Length, ExtSolved(Gwidth-1)
    ' Solving knobs
    Private UsedUseGues As Boolean  '=1 if required to Use Guess in solve
    Private MinPossibilities As Long 'For Guess when solving - nPossibles
    Private SolveMethod As Integer  'Set which solving method to use
    Private LastMethod As Integer   'Require higher method for guess backup
    ' Counters to record all squares with only one possibility
    Private RC() As Integer         'R,C Row,Col Position
    Private RV As String            'RV is String of squares with 1 possibility
    'For guess backup
    Private BackGrid() As String    'Array of Strings
    Private BuTPoints As Long       'Save Level
    Private BuToGo As Integer       'Number Squares to fill in solve
    Private BUMinPos As Long        'Min Possibility Level
    Private blinkCount As Integer
    Private hintX As Integer
    Private hintY As Integer
    Private hintVal As Integer
    ''''''''''''''''''''''''''''''''''''''''
#End Region

    ''' <summary>
    ''' The difficulty levels, numbered as updateLevelChecked and the sections of Sudokubook.sbk
    ''' number them.
    ''' </summary>
    Public Enum diff_level
        ''' <summary>
        ''' Each value is also the menu index of its level item, from mnuBeginner at 0 to mnuHardest
        ''' at 7.
        ''' </summary>
        beginner = 0
        easy = 1
        mild = 2
        moderate = 3
        difficult = 4
        hard = 5
        harder = 6
        hardest = 7
    End Enum

    '********************************************************************************************
    ' Name: Sub Form1_Load
    ' Inputs: Object sender, EventArgs e
    ' Outputs: none
    ' Calls: loadSettings, Init_Sudoku, createNewGrid, updatePicChoices
    ' Called by: the form, before it is first shown
    ' Purpose: Loads the settings and the skin, makes the drawing buffers and starts a puzzle at
    '	the level the menu shows checked
    '********************************************************************************************
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Location is the full path of the running assembly. GetDirectoryName removes the file
        ' name, so the line below adds back only the separator.
        Dim thePathOfTheRunningProgram As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        gamePath = IO.Path.GetDirectoryName(thePathOfTheRunningProgram) & IO.Path.DirectorySeparatorChar

        ' applySettings, which loadSettings calls, reads myGrid.Level
        myGrid = New Grid(diff_level.beginner)
        ' mySettings must exist after this call, because the next line reads mySettings.skin.
        loadSettings()
        mySquares = New Squares(mySettings.skin)

        ' The board and crayon buffers are the same size, so the crayon layer lines up pixel for
        ' pixel with the board.
        boardBuffer = New Bitmap(picBoard.Width, picBoard.Height)
        boardGraphics = Graphics.FromImage(boardBuffer)
        crayonMarksBuffer = New Bitmap(picBoard.Width, picBoard.Height)
        crayonMarksGraphics = Graphics.FromImage(crayonMarksBuffer)
        ' The crayon layer starts fully transparent, so only strokes drawn later cover the board.
        crayonMarksGraphics.Clear(Color.Transparent)
        choicesBuffer = New Bitmap(picChoices.Width, picChoices.Height)
        choicesGraphics = Graphics.FromImage(choicesBuffer)

        ' Both counters start at 1, with backupSelected keeping a copy for when selected is later
        ' set to 0.
        selected = 1
        backupSelected = selected

        ' This runs after the buffers exist and before createNewGrid.
        Init_Sudoku()
        ' applySettings checked the menu item of myGrid.Level
        createNewGrid(myGrid.Level)
        ' This runs last, once choicesBuffer and the new puzzle exist.
        updatePicChoices()
    End Sub '**** SUB Form1_Load ****

    '********************************************************************************************
    ' Name: Sub Form1_Deactivate
    ' Inputs: Object sender, EventArgs e
    ' Outputs: none
    ' Calls: saveSettings, saveGrid
    ' Called by: the form, when the user leaves or closes it
    ' Purpose: Keeps the settings and, with Save on Exit, the grid of the current slot
    '********************************************************************************************
    Private Sub Form1_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Deactivate fires each time the form loses activation, not only when it closes. So
        ' settings are saved every time the user switches away.
        saveSettings()
        If mySettings.saveOnExit Then
            ' The slot comes from mySettings.saveIndex, so the grid is written to whichever slot
            ' the settings hold at that moment.
            saveGrid(mySettings.saveIndex)
        End If
    End Sub '**** SUB Form1_Deactivate ****

End Class
