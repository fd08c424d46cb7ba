' Sets up the form's starting state: the constructor assigns the form's fields and allocates its 9
' by 9 board arrays before the designer builds the controls, and Dispose releases the designer's
' component container.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        version = "1.1"
        ' VB array bounds give the highest index, not the count, so (8, 8) makes 9 by 9 cells
        ' indexed 0 to 8, and (8, 8, 9) adds ten slots per cell.
        BoardPosIsMistake = New Boolean(8, 8) {}
        TempBoard = New Integer(8, 8) {}
        backupBoard = New Integer(8, 8) {}
        backupBoardPosIsEditable = New Boolean(8, 8) {}
        backupPencilMarks = New Boolean(8, 8, 9) {}
        STANDARD_DEF = 0
        STANDARD_ALT = 1
        BOLD_DEF = 2
        BOLD_ALT = 3
        WRONG = 4
        displayImg = New Boolean(26, 26) {}
        scrollCount = 0
        tickCount = 0
        transitionOrder = New Integer(8, 8) {}
        cheatCode = "3261987"
        cheatAttempt = ""
        usedHint = False
        finalizeTimers = False
        saveIndex = 1
        changedSinceSave = False
        restartCrayonMarks = True
        gamePath = ""
        ' GWidth is GridSize squared (3 × 3 = 9), GWmin1 is its highest index (8), and GNum is 9 ×
        ' 9 = 81 cells.
        GridSize = 3
        GWidth = 9
        GWmin1 = 8
        GNum = 81
        Cell = New Integer(8, 8, 1) {}
        BString = "123456789"
        UseGuessing = True
        MethUsed = New Integer(1) {}
        RC = New Integer(1) {}

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is true and it exists, but MyBase.Dispose
        ' runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


#End Region
End Class
