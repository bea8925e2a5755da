''' <summary>
''' Keeps program-wide state in Shared fields, so every caller sees one copy. It holds column and
''' key strings for several screens, counters, a row limit starting at 20, two lists starting as
''' Nothing and a default filter from StringTable. ClearState has an empty body.
''' </summary>
Public Class AppState
    Public Shared Tokens As String()
    Public Shared ErrorCount As Integer
    Public Shared AllColumns As String
    Public Shared AllKeys As String
    Public Shared MainFormColumns As String
    Public Shared MainFormKeys As String
    Public Shared CriteriaColumns As String
    Public Shared CriteriaKeys As String
    Public Shared FilterColumns As String
    Public Shared FilterKeys As String
    Public Shared BracketedPicks As String
    Public Shared PickCount As Integer
    Public Shared MaxRows As Integer = 20
    Public Shared CachedItems As ArrayList = Nothing
    Public Shared PendingItems As ArrayList = Nothing
    Public Shared DefaultFilter As String = StringTable.qd

    Public Sub ClearState()
    End Sub
End Class
