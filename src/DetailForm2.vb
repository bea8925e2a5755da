Imports System.Data.SqlClient
Imports System.Data.Odbc

''' <summary>
''' Last step: shows what will be done, then reads every row of the chosen table and hands each one
''' to DirectoryMapper, which writes the mapped columns to the user the keys find.
''' </summary>
Public Class DetailForm2
    ''' <summary>
    ''' DetailForm2 reads the table name, the key pairs, the mapped columns, the server and the
    ''' connection string from this DataSourceService. DatabaseIndex is read through the class
    ''' itself.
    ''' </summary>
    Private dataService As New DataSourceService

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DetailForm2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppState.PendingItems.Add(Me)
        ' When a key pair is unused, its attribute and column are both empty text, so that pair
        ' shows as a bare " = ".
        LblSummary.Text = "Table: " & dataService.TableName & vbCrLf & _
            "Keys: " & dataService.KeyAttribute1 & " = " & dataService.KeyColumn1 & "  " & dataService.KeyAttribute2 & " = " & dataService.KeyColumn2 & "  " & dataService.KeyAttribute3 & " = " & dataService.KeyColumn3 & vbCrLf & _
            "Columns written: " & dataService.MappedColumns & vbCrLf & vbCrLf & _
            "Update writes these columns to every user the keys find in " & dataService.DirectoryServer & "."
    End Sub

    ''' <summary>
    ''' Mode 0 reads the table through SqlClient with the connection Next built; modes 1 to 3 read it
    ''' through the chosen DSN, with the connection and select RecordFetcher uses.
    ''' </summary>
    Private Sub BtnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRun.Click
        Cursor.Current = Cursors.WaitCursor
        TxtResult.Clear()
        Dim mapper As New DirectoryMapper
        ' Every "]" is doubled and a closing bracket is added. The opening bracket comes from the
        ' select text that goes before this value. For example, a]b becomes a]]b], which gives
        ' "select * from [a]]b]" in mode 0. A null name becomes "]" alone.
        Dim table As String = If(dataService.TableName, String.Empty).Replace("]", "]]") + "]"
        Try
            ' This runs before any row is read and sits inside the Try. If it fails, the failure
            ' is logged and no row is mapped.
            dataService.DiscoverDomain()
            If DataSourceService.DatabaseIndex = 0 Then
                Using connection As New SqlConnection(dataService.ConnectionString), command As New SqlCommand("select * from [" + table, connection)
                    connection.Open()
                    Using reader As SqlDataReader = command.ExecuteReader()
                        While reader.Read()
                            ' Each row's text is added as soon as the row is mapped. If a later
                            ' row fails, the text from earlier rows stays in the box, and the loop
                            ' stops at the failing row.
                            TxtResult.AppendText(mapper.CreateDuplicatebyDataReader(reader))
                        End While
                    End Using
                End Using
            Else
                ' The element at index 0 is never used, because mode 0 takes the SqlClient branch.
                ' An index above 3 throws out of range here, and the Catch only logs that failure.
                Dim connections() As String = {"", StringTable.csvCONStr, StringTable.excelCONStr, StringTable.accessCONStr}
                Dim selects() As String = {"", StringTable.csvSOStr, StringTable.excelSOStr, StringTable.accessSOStr}
                Using connection As New OdbcConnection(connections(DataSourceService.DatabaseIndex) + OdbcRegistry.SourceName), command As New OdbcCommand(selects(DataSourceService.DatabaseIndex) + table, connection)
                    connection.Open()
                    Using reader As OdbcDataReader = command.ExecuteReader()
                        While reader.Read()
                            TxtResult.AppendText(mapper.CreateDuplicatebyDataReaderODBC(reader))
                        End While
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Every failure goes to the log file in the startup folder. No message box is shown,
            ' so the user sees only the text added before the failure.
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
        ' This is placed after the Try block, so the cursor is reset whether or not the run fails.
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
        ' The last item added to CachedItems is the form that opened this one, and it is removed
        ' once it is shown again. If CachedItems is empty, this index is -1.
        Dim last As Integer = AppState.CachedItems.Count - 1
        Dim previousForm As Form = CType(AppState.CachedItems(last), Form)
        previousForm.Location = New Point(Me.Location.X, Me.Location.Y)
        previousForm.Show()
        AppState.CachedItems.RemoveAt(last)
        Me.Visible = False
    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Application.Exit()
    End Sub

    Private Sub DetailForm2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing this window ends the whole application, including the earlier forms that are
        ' only hidden.
        Application.Exit()
    End Sub
End Class
