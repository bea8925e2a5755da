' Builds a search-criteria screen: on load it fills the combo boxes in optionsGroup with values
' fetched by RecordFetcher for the current DatabaseIndex and disables the combos tied to the
' DataSourceService key attributes. OK reads each combo moved off its first entry, records the
' picked names and values in AppState and in a DirectoryMapper, then pushes this form onto
' AppState.CachedItems and shows MainForm2 in its place. Cancel takes the last cached form and
' shows it again, so CachedItems acts as a back stack shared between screens. Exit and closing the
' form both end the application.
Partial Public Class SearchCriteriaForm
    Private dataService As DataSourceService
    Private directoryMapper As DirectoryMapper
    Private recordFetcher As RecordFetcher

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SearchCriteriaForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Registers this form in AppState.PendingItems before any data work, so it is listed even
        ' if the fetch below fails.
        AppState.PendingItems.Add(Me)

        dataService = New DataSourceService
        Dim attribute2 As String = dataService.KeyAttribute2
        ' A null second key attribute becomes empty so the ToLower comparison on the control names
        ' below cannot throw.
        If attribute2 Is Nothing Then attribute2 = ""

        Try
            ' Index 0 fetches values with a query built from SearchBaseQueryStart, the table name
            ' and a closing bracket; indexes 1 to 3 pass only the table name to FetchValues and
            ' share FillFilterCombos. Any other index leaves the combos empty.
            If DataSourceService.DatabaseIndex = 0 Then
                dataService = New DataSourceService
                Dim query As String = ""
                query = StringTable.SearchBaseQueryStart + dataService.TableName + "]"

                recordFetcher = New RecordFetcher
                Dim values As ArrayList = recordFetcher.FetchValues(query, DataSourceService.DatabaseIndex)

                Dim ctrl As Control

                For Each ctrl In optionsGroup.Controls
                    If ctrl.GetType().Name.ToLower() = StringTable.ComboBoxTypeName Then
                        recordFetcher = New RecordFetcher
                        Dim combo As ComboBox = CType(ctrl, ComboBox)
                        For Each value As String In values
                            combo.Items.Add(value)
                        Next
                        ' Selecting index 0 makes the first value the default; btnOk_Click counts
                        ' a combo only when its index is above 0, so an untouched combo adds no
                        ' criterion.
                        If combo.Items.Count > 0 Then
                            combo.SelectedIndex = 0
                        End If
                        ' A combo whose name matches one of these prefixes plus a key attribute is
                        ' disabled, so the user cannot map an attribute that finds the user.
                        If ctrl.Name.ToLower() = StringTable.AdNameControlPrefix + dataService.KeyAttribute1.ToLower() OrElse ctrl.Name.ToLower() = StringTable.ServerControlPrefix + attribute2.ToLower() OrElse ctrl.Name.ToLower() = StringTable.DnControlPrefix + dataService.KeyAttribute3.ToLower() Then
                            ctrl.Enabled = False
                        End If

                    End If
                Next
            End If
            If DataSourceService.DatabaseIndex = 3 Then
                dataService = New DataSourceService
                Dim table As String = dataService.TableName
                recordFetcher = New RecordFetcher
                Dim columns As ArrayList = recordFetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                Call FillFilterCombos(columns)

            End If
            If DataSourceService.DatabaseIndex = 2 Then
                dataService = New DataSourceService
                Dim table As String = dataService.TableName
                recordFetcher = New RecordFetcher
                Dim columns As ArrayList = recordFetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                Call FillFilterCombos(columns)
            End If
            If DataSourceService.DatabaseIndex = 1 Then
                dataService = New DataSourceService
                Dim table As String = dataService.TableName
                recordFetcher = New RecordFetcher
                Dim columns As ArrayList = recordFetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                Call FillFilterCombos(columns)
            End If
        Catch ex As Exception
            ' Failures in fetching or filling are logged with the startup folder and the message
            ' only, and the form stays open with whatever combos were already filled.
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills every combo in the group with the same list and disables those tied to the key
    ''' attributes.
    ''' </summary>
    Private Sub FillFilterCombos(ByVal items As ArrayList)
        Dim ctrl As Control
        For Each ctrl In optionsGroup.Controls
            If ctrl.GetType().Name.ToLower() = StringTable.ComboTypeName Then
                Dim combo As ComboBox = CType(ctrl, ComboBox)
                For Each item As String In items
                    combo.Items.Add(item)
                Next
                If combo.Items.Count > 0 Then
                    combo.SelectedIndex = 0
                End If
                ' Same disabling rule as the load path but with its own set of prefixes; a null
                ' KeyAttribute2 is turned into an empty string inline before ToLower.
                If ctrl.Name.ToLower() = StringTable.EmpTypeControlPrefix + dataService.KeyAttribute1.ToLower() OrElse ctrl.Name.ToLower() = StringTable.DepartmentControlPrefix + If(dataService.KeyAttribute2, "").ToLower() OrElse ctrl.Name.ToLower() = StringTable.DnFilterPrefix + dataService.KeyAttribute3.ToLower() Then
                    ctrl.Enabled = False
                End If
            End If
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The wait cursor is reset after the Try block, so it is restored whether the work
        ' succeeds or an exception is logged.
        Cursor.Current = Cursors.WaitCursor

        dataService = New DataSourceService
        directoryMapper = New DirectoryMapper
        Try
            Dim comboNames As String = ""
            Dim columnNames As String = ""
            Dim comboName As String = ""
            Dim filterCount As Integer = 0
            ' Example: if two combos named cmbA and cmbB have "dept" and "title" picked,
            ' comboNames becomes "cmbA,cmbB,", columnNames "dept,title," and filterCount 2.
            For Each ctrl As Control In optionsGroup.Controls
                If ctrl.GetType().Name.ToLower() = StringTable.ComboControlType.ToLower() Then
                    If CType(ctrl, ComboBox).SelectedIndex > 0 Then
                        filterCount += 1
                        comboName = CType(ctrl, ComboBox).Name
                        comboNames += CType(ctrl, ComboBox).Name + ","
                        columnNames &= CStr(CType(ctrl, ComboBox).SelectedItem) & ","
                        ' BracketedPicks is appended to and never cleared here, so picks from
                        ' earlier visits to this form stay in it.
                        AppState.BracketedPicks &= "[" & CStr(CType(ctrl, ComboBox).SelectedItem) & StringTable.FilterValueClose

                        Dim selectedValue As String = CType(ctrl, ComboBox).SelectedItem.ToString()
                        ' The mapper receives each picked combo's name together with its selected
                        ' text, one call per counted combo.
                        directoryMapper.SetCmbSelecteItem(comboName, selectedValue)
                    End If
                End If
            Next
            ' PickCount grows by this visit's count rather than being replaced.
            AppState.PickCount += filterCount
            AppState.CriteriaKeys = comboNames
            AppState.CriteriaColumns = columnNames

            comboNames = comboNames.TrimEnd(","c)
            columnNames = columnNames.TrimEnd(","c)

            Dim mainForm As New MainForm2
            ' This form is pushed before MainForm2 is shown, so Cancel on the next screen finds it
            ' as the last cached item.
            AppState.CachedItems.Add(Me)

            ' The next screen opens at this form's position, so the move between screens keeps the
            ' window in place.
            mainForm.Location = New Point(Me.Location.X, Me.Location.Y)
            mainForm.Show(Me)
            Me.Visible = False
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Needs at least one cached form; with an empty list the index is -1 and the Item lookup
        ' throws.
        Dim lastIndex As Integer = AppState.CachedItems.Count - 1
        Dim previousForm As Form = CType(AppState.CachedItems.Item(lastIndex), Form)
        previousForm.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
        previousForm.Show()
        ' The shown form is removed from the stack, so a later Cancel returns one screen further
        ' back.
        AppState.CachedItems.RemoveAt(lastIndex)
        Me.Visible = False
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Application.Exit()
    End Sub

    Private Sub SearchCriteriaForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Closing this form ends the whole application, not only this window.
        Application.Exit()

    End Sub


End Class
