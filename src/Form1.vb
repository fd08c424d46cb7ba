Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Application.Run blocks on this thread's message loop and returns only once this form closes,
    ''' so the program ends when Form1 does.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    Friend WithEvents txtCreating As System.Windows.Forms.TextBox
    Friend WithEvents txtSolving As System.Windows.Forms.TextBox
    Friend WithEvents mnuClearPencilMarks As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so the handlers of this and the other
    ''' timers below can touch controls without Invoke, but a long handler stalls painting and
    ''' input.
    ''' </summary>
    Friend WithEvents scrollTimer As System.Windows.Forms.Timer
    Friend WithEvents myOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuBoldSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents Pencil As System.Windows.Forms.ToolBarButton
    Friend WithEvents Eraser As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolbarIcons As System.Windows.Forms.ImageList
    Friend WithEvents mnuBurnGridAsNewGame As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSeparator As System.Windows.Forms.ToolBarButton
    Friend WithEvents lstSkins As System.Windows.Forms.ListBox
    Friend WithEvents btnSkinOK As System.Windows.Forms.Button
    Friend WithEvents btnSkinCancel As System.Windows.Forms.Button
    Friend WithEvents picSkinPreview As System.Windows.Forms.PictureBox
    Friend WithEvents SkinPanel As System.Windows.Forms.Panel
    Friend WithEvents lblChooseSkin As System.Windows.Forms.Label
    Friend WithEvents transitionTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuBeginner As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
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
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOneMinute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFiveMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTenMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFifteenMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDontAutoSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveOnExit As System.Windows.Forms.MenuItem
    Friend WithEvents autoSaveTimer As System.Windows.Forms.Timer
    Friend WithEvents revealMistakesTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuAutoPencilMarks As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSeparator2 As System.Windows.Forms.ToolBarButton

#End Region

#Region " Form Variables "

    Public version As String
    Public selected As Integer 'Counts selected squares, for mouse clicking and keyboard.
    Public backupSelected As Integer 'Counts selected squares before being set to 0

    Public mySquares As Squares
    Public myGrid As Grid
    Public mySettings As Settings

    Public BoardPosIsMistake(,) As Boolean
    Public TempBoard(,) As Integer 'This variable is used for a temporary board configuration.
    ''' <summary>
    ''' backupBoard, backupBoardPosIsEditable and backupPencilMarks form one snapshot of the board;
    ''' refresh them together, or a restore mixes values, editability and pencil marks from
    ''' different moments.
    ''' </summary>
    Public backupBoard(,) As Integer ' Used in burning generated grid as fixed game
    Public backupBoardPosIsEditable(,) As Boolean
    Public backupPencilMarks(,,) As Boolean

    'if Defaults are blue and
    'if alt is blue too, leave as is (only one will be true at a time)
    Public STANDARD_DEF As Integer 'Constant value, do not change
    ''' <summary>
    ''' These are Public fields rather than Const, so nothing enforces the rule, and each reads as 0
    ''' until it is assigned.
    ''' </summary>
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
    ''' Each buffer Bitmap sits beside the Graphics that draws into it. A Graphics keeps drawing to
    ''' the image it was made from, so replacing a bitmap needs a new Graphics for it.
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

    Public gamePath As String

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
    ''' <summary>
    ''' For a GWidth of 9 this is 8, the top index of a zero-based array sized as in the ExtSolved
    ''' note below.
    ''' </summary>
    Public GWmin1 As Integer      'Gwidth-1
    Public GNum As Integer        'Number of Grids/Games buffered
    ''' <summary>
    ''' Cell is the working copy for both solving and generating, so a generate run and a solve run
    ''' share it.
    ''' </summary>
    Public Cell(,,) As Integer    'Game for Solving/Generate
    Public BString As String      'Board that user sees
    Public UseGuessing As Boolean 'T/F during solving/generating process
    ''''''''''''''''''''''''''''''''''''''''
    ' Vars to Create/Solve Puzzle.
    ''''''''''''''''''''''''''''''''''''''''
    Private StartGrid() As String   'Solved grid. Also Start of Create game
    Public Grid() As String         'Most puzzleGridToEditable solution
    Public MethUsed() As Integer    'Most puzzleGridToEditable solution
    Public UsedMeth As String       'String of Meths used for most puzzle diffic
    ''' <summary>
    ''' TPoints is a Long, and BuTPoints below matches it so a restore can't narrow the value.
    ''' </summary>
    Public TPoints As Long          'Most puzzleGridToEditable solution
    Private HintOn As Boolean       'Toggle to get hint when solving
    Private GotHint As Boolean      'If hint successful MarkClues omitted
    Private ToGo As Integer         'Stop solving routine at 0
    Private ResetGrid As String     'Save Grid after removing clues
    ''''''''''''''''''''''''''''''''''''''''
    ' Length of Storage Arrays
    Private ExtSolved() As Integer  'Length, ExtSolved(Gwidth-1)
    ' Solving knobs
    Private UsedUseGues As Boolean  '=1 if required to Use Guess in solve
    ''' <summary>
    ''' MinPossibilities is a Long, and BUMinPos matches it so the guess backup keeps the same
    ''' range.
    ''' </summary>
    Private MinPossibilities As Long 'For Guess when solving - nPossibles
    Private SolveMethod As Integer  'Set which solving method to use
    Private LastMethod As Integer   'Require higher method for guess backup
    ' Counters to record all squares with only one possibility
    Private RC() As Integer         'R,C Row,Col Position
    Private RV As String            'RV is String of squares with 1 possibility
    'For guess backup
    Private BackGrid() As String    'Array of Strings
    ''' <summary>
    ''' BuTPoints, BuToGo and BUMinPos shadow TPoints, ToGo and MinPossibilities with the same
    ''' types. Save and restore all three as a set so a guess backup leaves the counters in step.
    ''' </summary>
    Private BuTPoints As Long       'Save Level
    ''' <summary>
    ''' Matches ToGo, the count of squares still to fill, at which solving stops on 0.
    ''' </summary>
    Private BuToGo As Integer       'Number Squares to fill in solve
    Private BUMinPos As Long        'Min Possibility Level
    Private blinkCount As Integer
    Private hintX As Integer
    Private hintY As Integer
    Private hintVal As Integer
    ''''''''''''''''''''''''''''''''''''''''
#End Region

End Class
