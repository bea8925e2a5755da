''' <summary>
''' All fields are Shared, so the whole process reads and writes one copy of each. MaxRows starts at
''' 20.
''' </summary>
Public Class AppState
    Public Shared Tokens As String()
    Public Shared ErrorCount As Integer
    Public Shared Title As String
    Public Shared Message As String
    Public Shared Footer As String
    Public Shared Header As String
    Public Shared Prefix As String
    Public Shared Suffix As String
    Public Shared Separator As String
    Public Shared Caption As String
    Public Shared Label As String
    Public Shared RowCount As Integer
    Public Shared MaxRows As Integer = 20
    Public Shared CachedItems As ArrayList = Nothing
    Public Shared PendingItems As ArrayList = Nothing
    Public Shared DefaultFilter As String = StringTable.qd

    Public Sub ClearState()
    End Sub
End Class
