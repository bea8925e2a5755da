''' <summary>
''' Lists ODBC data sources in a grid and lets the user add, remove or configure one, then choose
''' one to open in DetailForm. The grid is filled by ReloadRecords, which reads the shared
''' OdbcRegistry table, and each add, delete or update handler calls it afterwards so the grid shows
''' the change. Each of those handlers makes a new DsnConfigurator and picks its Access, Excel or
''' CSV method from DataSourceService.DatabaseIndex. OK passes the chosen row to DetailForm through
''' OdbcRegistry's shared fields, while Cancel shows the first form in AppState.CachedItems.
''' Exceptions in load, delete and OK are written to the ErrorLogger log under the startup path
''' instead of being shown.
''' </summary>
Public Class RecordListForm
    ''' <summary>
    ''' Replaced by a new DsnConfigurator in each add, delete and update click, so it holds only the
    ''' last one used.
    ''' </summary>
    Private dsnSetup As DsnConfigurator
    ''' <summary>
    ''' Stays True unless Cancel hands off to another window, so any other close, such as the
    ''' title-bar X, ends the whole application in Exchange_Closed. OK only hides this form, which
    ''' DetailForm's Back shows again.
    ''' </summary>
    Private exitOnClose As Boolean = True
    ''' <summary>
    ''' Made once with this form and reused on every OK, so returning and choosing again fills the
    ''' same DetailForm instance.
    ''' </summary>
    Dim detailForm As New DetailForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Exchange_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReloadRecords()
            ' Widths are set only when rows exist, and this assumes the table has at least three
            ' columns.
            If dgExchange.RowCount > 0 Then
                dgExchange.Columns.Item(0).Width = 100
                dgExchange.Columns.Item(1).Width = 100
                dgExchange.Columns.Item(2).Width = 200
            End If
            AppState.PendingItems.Add(Me)
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try

    End Sub

    Private Sub BtnAddExchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddExchange.Click
        dsnSetup = New DsnConfigurator()
        ' Index 3 is Access, 2 is Excel and 1 is CSV; any other value calls nothing, but the grid
        ' is still reloaded. The Excel call takes the window handle as an Int32 instead of the
        ' form.
        If DataSourceService.DatabaseIndex = 3 Then
            dsnSetup.AddAccessDsn("", "", Me)
        End If
        If DataSourceService.DatabaseIndex = 2 Then
            dsnSetup.AddExcelDsn("", "", Me.Handle.ToInt32)
        End If
        If DataSourceService.DatabaseIndex = 1 Then
            dsnSetup.AddCsvDsn("", "", Me)
        End If
        ReloadRecords()
    End Sub

    Private Sub BtnDeleteExchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDeleteExchange.Click
        Try
            If dgExchange.RowCount = 0 Then
                MessageBox.Show(StringTable.NoRowSelectedDelete, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                BtnAddExchange.Focus()
            ElseIf dgExchange.RowCount > 0 Then
                ' A row with an empty name is skipped silently, with no prompt.
                If dgExchange.CurrentRow.Cells(0).Value.ToString = "" Then
                Else
                    If MessageBox.Show(StringTable.DeleteQuestion, OdbcDsnInfo.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim sourceName As String = dgExchange.CurrentRow.Cells(0).Value.ToString
                        dsnSetup = New DsnConfigurator()
                        If DataSourceService.DatabaseIndex = 3 Then
                            dsnSetup.RemoveAccessDsn(sourceName, "", Me)
                        End If
                        If DataSourceService.DatabaseIndex = 2 Then
                            dsnSetup.RemoveExcelDsn(sourceName, "", Me)
                        End If
                        If DataSourceService.DatabaseIndex = 1 Then
                            dsnSetup.RemoveCsvDsn(sourceName, "", Me)
                        End If
                        ReloadRecords()
                    End If
                End If
            End If
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' GetUserDataSources fills OdbcRegistry.DataSourceTable, which is bound to the grid and then
    ''' cleared together with DataSourceNames and TableInitialized. Clearing the shared field does
    ''' not unbind the grid, which keeps its own reference to the table.
    ''' </summary>
    Public Sub ReloadRecords()
        OdbcRegistry.GetUserDataSources()
        dgExchange.DataSource = OdbcRegistry.DataSourceTable
        dgExchange.Focus()
        OdbcRegistry.DataSourceTable = Nothing
        OdbcRegistry.DataSourceNames = Nothing
        OdbcRegistry.TableInitialized = False
    End Sub

    Private Sub BtnUpDateExchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpDateExchange.Click
        If dgExchange.RowCount = 0 Then
            MessageBox.Show(StringTable.NoRowSelectedEdit, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            BtnAddExchange.Focus()
        ElseIf dgExchange.RowCount > 0 Then
            ' Unlike delete, this does not check for an empty name before passing name and path
            ' on.
            Dim sourceName As String = dgExchange.CurrentRow.Cells(0).Value.ToString
            Dim sourcePath As String = dgExchange.CurrentRow.Cells(1).Value.ToString
            dsnSetup = New DsnConfigurator()
            If DataSourceService.DatabaseIndex = 3 Then
                dsnSetup.ConfigureAccessDsn(sourceName, sourcePath, Me)
            End If
            If DataSourceService.DatabaseIndex = 2 Then
                dsnSetup.ConfigureExcelDsn(sourceName, sourcePath, Me)
            End If
            If DataSourceService.DatabaseIndex = 1 Then
                dsnSetup.ConfigureCsvDsn(sourceName, sourcePath, Me)
            End If
            ReloadRecords()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If dgExchange.RowCount = 0 Then
                MessageBox.Show(StringTable.NoRowSelected, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                BtnAddExchange.Focus()
            ElseIf dgExchange.RowCount > 0 Then
                ' Column 1 holds the path; a row without one cannot be opened, so the user is sent
                ' to the update button to set it.
                If dgExchange.CurrentRow.Cells(1).Value.ToString = "" Then
                    MessageBox.Show(StringTable.NoInfrSelected, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    BtnUpDateExchange.Focus()
                Else
                    ' SourceName and SourcePath are set before the detail window is shown, so
                    ' it can read the chosen entry.
                    OdbcRegistry.SourceName = dgExchange.CurrentRow.Cells(0).Value.ToString
                    OdbcRegistry.SourcePath = dgExchange.CurrentRow.Cells(1).Value.ToString()

                    ' Added again on each OK, so the list can hold this form more than once.
                    ' DetailForm is placed at this form's position so the swap appears in place.
                    AppState.CachedItems.Add(Me)
                    detailForm.Location = New Point(Location.X, Location.Y)
                    ' LoadTables runs before the form is shown, after SourceName and SourcePath
                    ' are set.
                    detailForm.LoadTables()
                    detailForm.Visible = True
                    Me.Visible = False
                End If
            End If
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The window to return to is item 0 of CachedItems, so that list must not be empty; there
        ' is no Try here, and an empty list throws.
        Dim firstForm As Form = CType(AppState.CachedItems.Item(0), Form)
        firstForm.Location = New Point(Location.X, Location.Y)
        firstForm.Visible = True
        exitOnClose = False
        Me.Visible = False
    End Sub

    Private Sub dgExchange_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgExchange.KeyDown
        If dgExchange.RowCount > 0 Then
            ' Enter acts as OK only on a row with a path, so on a path-less row the key does
            ' nothing instead of showing OK's message.
            If dgExchange.CurrentRow.Cells(1).Value.ToString <> "" Then
                If e.KeyCode = Keys.Return Then
                    btnOK_Click(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing that did not follow Cancel exits the application.
    ''' </summary>
    Private Sub Exchange_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If exitOnClose = True Then
            Application.Exit()
        End If
    End Sub

End Class
