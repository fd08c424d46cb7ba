''' <summary>
''' Holds user preferences and round-trips them through one comma-separated line: ToString writes
''' nine fields in a fixed order, the text constructor reads them back by position, and the
''' parameterless constructor supplies defaults.
''' </summary>
Public Class Settings
    Public skin As String
    Public boldSelected As Boolean
    Public boldOriginalGame As Boolean
    Public nonSpoilerHints As Boolean
    Public autoSave As Integer
    Public saveOnExit As Boolean
    Public saveIndex As Integer
    Public highestLevel As Integer
    Public autoPencilMarks As Boolean


    Public Sub New(ByVal txt As String)
        Dim ln() As String
        ' Fields are positional, so a comma inside skin would shift every later value; Booleans
        ' arrive as the True or False text ToString writes and convert implicitly.
        ln = Split(txt, ",")
        skin = ln(0)
        boldSelected = ln(1)
        boldOriginalGame = ln(2)
        nonSpoilerHints = ln(3)
        autoSave = ln(4)
        saveOnExit = ln(5)
        saveIndex = ln(6)
        highestLevel = ln(7)
        autoPencilMarks = ln(8)
    End Sub
    Public Sub New()
        skin = "plain.png"
        boldSelected = True
        boldOriginalGame = False
        nonSpoilerHints = True
        autoSave = 0
        saveOnExit = True
        saveIndex = 1
        highestLevel = 0
        autoPencilMarks = False
    End Sub

    Public Overrides Function ToString() As String
        Dim result As String
        result = skin & "," & boldSelected & "," & boldOriginalGame & "," & nonSpoilerHints & "," & autoSave & "," & saveOnExit & "," & saveIndex & "," & highestLevel & "," & autoPencilMarks
        Return result
    End Function
End Class
