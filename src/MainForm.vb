''' <summary>
''' A form that fills every combo box in CriteriaGroup with values fetched by RecordFetcher,
''' choosing the source by DataSourceService.DatabaseIndex, and disables the combos tied to the key
''' attributes. On OK, the combos that have a pick are recorded in AppState and in a fresh
''' DirectoryMapper. The form then pushes itself onto AppState.CachedItems, opens SearchCriteriaForm
''' at the same position and hides. Cancel pops the last cached form and shows it again, while Clear
''' or closing the form ends the application. Exceptions in load and OK are only written through
''' ErrorLogger to the startup folder.
''' </summary>
Public Class MainForm

    Private mapper As DirectoryMapper
    Private fetcher As RecordFetcher
    Private dataSource As DataSourceService

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The name must match the manifest resource exactly, since GetManifestResourceStream
        ' returns Nothing for an unknown name and the Icon constructor does not accept that.
        Dim ico = Me.GetType().Assembly.GetManifestResourceStream("Active_Directory_2._0.Form1.ico")
        Me.Icon = New Icon(ico)
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The cursor is reset after the Try block, and the Catch swallows errors, so the wait
        ' cursor is cleared on failure too.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        dataSource = New DataSourceService
        mapper = New DirectoryMapper
        Try

            Dim fieldNames, fieldValues, fieldName As String
            Dim selectedCount As Integer
            fieldNames = ""
            fieldValues = ""
            fieldName = ""
            selectedCount = 0
            Dim selectedValue As String
            AppState.BracketedPicks = ""
            ' Only direct children of CriteriaGroup are scanned. Their lowercased type name is
            ' compared with StringTable.ComboBoxTypeName, so that value must be lowercase to match
            ' anything.
            For Each ctl As Control In CriteriaGroup.Controls
                If ctl.GetType.Name.ToLower = StringTable.ComboBoxTypeName Then
                    Dim combo As ComboBox = CType(ctl, ComboBox)
                    ' Index 0 is the default set at load and -1 means an empty list, so neither
                    ' counts as a pick.
                    If combo.SelectedIndex > 0 Then
                        selectedCount = selectedCount + 1
                        fieldName = combo.Name
                        fieldNames = fieldNames & combo.Name & ","
                        fieldValues = String.Concat(fieldValues, combo.SelectedItem, ",")
                        ' For example, picks "cn" then "mail" build "[cn].[" and then
                        ' "[cn].[[mail].[".
                        AppState.BracketedPicks = String.Concat(AppState.BracketedPicks, "[", combo.SelectedItem.ToString, "].[")
                        selectedValue = combo.SelectedItem.ToString
                        ' The mapper is recreated on every click, so it holds only this click's
                        ' name and value pairs.
                        mapper.SetCmbSelecteItem(fieldName, selectedValue)
                    End If
                End If
            Next
            ' Zero picks still go on to the next form.
            AppState.PickCount = selectedCount
            ' MainFormKeys and MainFormColumns are stored before the trailing commas are trimmed,
            ' so they keep them. For example, picks in displayName and title give MainFormKeys of
            ' "displayName,title,".
            AppState.MainFormKeys = fieldNames
            AppState.MainFormColumns = fieldValues
            fieldNames = fieldNames.TrimEnd(","c)
            fieldValues = fieldValues.TrimEnd(","c)
            ' This form becomes the last entry of CachedItems, the same list that
            ' CancelFormButton_Click pops to go back.
            AppState.CachedItems.Add(Me)
            Dim criteriaForm As SearchCriteriaForm = New SearchCriteriaForm
            criteriaForm.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
            ' Show(Me) makes this form the owner. Hiding it instead of closing keeps the instance
            ' alive for a later Show.
            criteriaForm.Show(Me)
            Me.Visible = False
        Catch ex As Exception
            Dim logger As New ErrorLogger
            ' An exception before the hide leaves this form visible, and only the message text is
            ' logged.
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#Region "ផ្នែកផ្ទុក ពត៌មាននៅក្នុង comM "
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each load adds another entry to PendingItems.
        AppState.PendingItems.Add(Me)
        dataSource = New DataSourceService

        Dim attribute2 As String = dataSource.KeyAttribute2
        ' A missing second key attribute becomes "" so the ToLower call in the name check cannot
        ' throw on Nothing.
        If attribute2 Is Nothing Then
            attribute2 = ""
        End If
        Dim values As System.Collections.ArrayList
        Dim ctl As System.Windows.Forms.Control
        Dim combo As System.Windows.Forms.ComboBox
        Dim item As String
        Dim table3 As String
        Dim results3 As System.Collections.ArrayList
        Dim table2 As String
        Dim results2 As System.Collections.ArrayList
        Dim table1 As String
        Dim results1 As System.Collections.ArrayList
        Try
            ' DatabaseIndex picks the source. With 0 the values come from a query string, and with
            ' 1 to 3 they come from TableName.
            If DataSourceService.DatabaseIndex = 0 Then
                dataSource = New DataSourceService
                Dim query As String
                query = StringTable.SearchBaseQueryStart & dataSource.TableName & "]"
                fetcher = New RecordFetcher
                ' One fetch serves all combos, so each combo gets the same list of values.
                values = fetcher.FetchValues(query, DataSourceService.DatabaseIndex)
                For Each ctl In CriteriaGroup.Controls
                    If ctl.GetType.Name.ToLower = StringTable.ComboBoxTypeName Then
                        fetcher = New RecordFetcher
                        combo = CType(ctl, ComboBox)
                        For Each item In values
                            combo.Items.Add(item)
                        Next
                        ' With no values the combo stays at -1, which OK treats as no pick.
                        If combo.Items.Count > 0 Then
                            combo.SelectedIndex = 0
                        End If
                        ' Combos named "cbo" plus a key attribute are disabled, so the attributes
                        ' that find the user cannot be mapped.
                        If ctl.Name.ToLower = "cbo" & dataSource.KeyAttribute1.ToLower OrElse ctl.Name.ToLower = "cbo" & attribute2.ToLower OrElse ctl.Name.ToLower = "cbo" & dataSource.KeyAttribute3.ToLower Then
                            ctl.Enabled = False
                        End If
                    End If
                Next
            End If
            ' Each branch recreates dataSource before FillCombos, which reads its key attributes.
            ' An index outside 0 to 3 leaves every combo empty.
            If DataSourceService.DatabaseIndex = 3 Then
                dataSource = New DataSourceService
                table3 = dataSource.TableName
                fetcher = New RecordFetcher
                results3 = fetcher.FetchValues(table3, DataSourceService.DatabaseIndex)
                FillCombos(results3)
            End If
            If DataSourceService.DatabaseIndex = 2 Then
                dataSource = New DataSourceService
                table2 = dataSource.TableName
                fetcher = New RecordFetcher
                results2 = fetcher.FetchValues(table2, DataSourceService.DatabaseIndex)
                FillCombos(results2)
            End If
            If DataSourceService.DatabaseIndex = 1 Then
                dataSource = New DataSourceService
                table1 = dataSource.TableName
                fetcher = New RecordFetcher
                results1 = fetcher.FetchValues(table1, DataSourceService.DatabaseIndex)
                FillCombos(results1)
            End If
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
    End Sub
#End Region
#Region "ផ្នែក exit form"
    Private Sub CancelFormButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This needs at least one entry in CachedItems. The last one added is treated as the
        ' previous form and must be a Form.
        Dim lastIndex As Integer = AppState.CachedItems.Count - 1
        Dim previousForm As Form = CType(AppState.CachedItems(lastIndex), Form)
        previousForm.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
        previousForm.Show()
        ' The entry is removed only after the previous form is shown. This form is hidden, not
        ' disposed.
        AppState.CachedItems.RemoveAt(lastIndex)
        Me.Visible = False
    End Sub
#End Region

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Application.Exit closes all forms, including the hidden ones held in CachedItems.
        System.Windows.Forms.Application.Exit()
    End Sub

#Region "ផ្នែកcallផុងCom"
    ''' <summary>
    ''' This repeats the fill-and-disable logic of the DatabaseIndex 0 branch for whatever list the
    ''' caller fetched.
    ''' </summary>
    Private Sub FillCombos(ByVal items As System.Collections.ArrayList)
        Dim ctl As System.Windows.Forms.Control
        Dim combo As System.Windows.Forms.ComboBox
        For Each ctl In CriteriaGroup.Controls
            If ctl.GetType.Name.ToLower = StringTable.ComboBoxTypeName Then
                combo = CType(ctl, ComboBox)
                ' Each element is converted to String as it is read, so the list must hold
                ' strings.
                For Each item As String In items
                    combo.Items.Add(item)
                Next
                If combo.Items.Count > 0 Then
                    combo.SelectedIndex = 0
                End If
                ' Both sides are lowercased, so a combo named cboMail is disabled when
                ' KeyAttribute1 is "MAIL". Only KeyAttribute2 is guarded against Nothing here.
                If ctl.Name.ToLower = "cbo" & dataSource.KeyAttribute1.ToLower OrElse ctl.Name.ToLower = "cbo" & If(dataSource.KeyAttribute2, "").ToLower OrElse ctl.Name.ToLower = "cbo" & dataSource.KeyAttribute3.ToLower Then
                    ctl.Enabled = False
                End If
            End If
        Next
    End Sub
#End Region

    Private Sub MainForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Closing this form ends the whole application, not just this window.
        System.Windows.Forms.Application.Exit()
    End Sub

End Class
