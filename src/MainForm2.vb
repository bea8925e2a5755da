' Fills the combo boxes of one form in a chain of column-mapping forms and records the user's
' picks. RecordFetcher builds the combo list from the source chosen by
' DataSourceService.DatabaseIndex: for 0 it holds the first-column values of a SQL Server query,
' and for 1 to 3 it holds the column names of an ODBC source. Each list starts with a placeholder,
' so SelectedIndex 0 means no pick. On OK the picks are joined with the keys and columns that
' earlier forms left in AppState, stored on DataSourceService, and DetailForm2 opens.
' AppState.CachedItems works as a back stack between the forms.
Imports System.Data.SqlClient
Imports System.Data.Odbc

Public Class RecordFetcher
    Private s_FirstValue As String
    Private s_ThirdValue As String
    Private s_FifthValue As String
    Private s_SecondValue As String
    Private s_FourthValue As String
    Private s_SixthValue As String
    Private s_SeventhValue As String
    Public Property SeventhValue() As String
        Get
            Return s_SeventhValue
        End Get
        Set(ByVal value As String)
            s_SeventhValue = value
        End Set
    End Property

    Public Property FirstValue() As String
        Get
            Return s_FirstValue
        End Get
        Set(ByVal value As String)
            s_FirstValue = value
        End Set
    End Property
    Public Property SecondValue() As String
        Get
            Return s_SecondValue
        End Get
        Set(ByVal value As String)
            s_SecondValue = value
        End Set
    End Property
    Public Property ThirdValue() As String
        Get
            Return s_ThirdValue
        End Get
        Set(ByVal value As String)
            s_ThirdValue = value
        End Set
    End Property
    Public Property FourthValue() As String
        Get
            Return s_FourthValue
        End Get
        Set(ByVal value As String)
            s_FourthValue = value
        End Set
    End Property
    Public Property FifthValue() As String
        Get
            Return s_FifthValue
        End Get
        Set(ByVal value As String)
            s_FifthValue = value
        End Set
    End Property
    Public Property SixthValue() As String
        Get
            Return s_SixthValue
        End Get
        Set(ByVal value As String)
            s_SixthValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the combo list for one source kind. When index is 0, str is run as SQL text. When
    ''' index is 1, 2 or 3, str is a table name that is bracket-quoted into an ODBC query. Any other
    ''' index returns an empty list.
    ''' </summary>
    Friend Function FetchValues(ByVal str As String, ByVal index As Integer) As ArrayList
        Dim list As ArrayList = New ArrayList()
        Try
            If index = 0 Then
                Dim dataService As New DataSourceService()

                ' The Using blocks dispose the connection and command even when opening or reading
                ' throws.
                Using connection As New SqlClient.SqlConnection(dataService.ConnectionString)
                    Using command As New SqlClient.SqlCommand(str, connection)
                        command.Connection.Open()
                        Dim dReader As SqlClient.SqlDataReader = command.ExecuteReader()
                        ' This skips the first result set of the batch, so the rows read come from
                        ' the query's second result set. If there is no second set, Read returns
                        ' False and the list holds only the placeholder.
                        dReader.NextResult()
                        list.Clear()
                        ' The placeholder sits at position 0, which is why callers treat
                        ' SelectedIndex 0 as "no pick".
                        list.Add(StringTable.strNone)
                        While dReader.Read()
                            list.Add(dReader(0).ToString())
                        End While
                        dReader.Close()
                    End Using
                End Using
            End If
            If index = 3 Then
                Dim constring As String = StringTable.accessCONStr + OdbcRegistry.SourceName
                Using conWorld As New OdbcConnection(constring)
                    Using cmdWorld As New OdbcCommand()
                        conWorld.Open()
                        ' Each "]" in the name is doubled so that a bracket inside it cannot close
                        ' the identifier early, and Nothing becomes an empty name. For example,
                        ' "a]b" is appended as "a]]b]".
                        cmdWorld.CommandText = StringTable.accessSOStr + If(str, String.Empty).Replace("]", "]]") + "]"
                        cmdWorld.Connection = conWorld
                        Dim corder As OdbcDataReader = cmdWorld.ExecuteReader()
                        ' Only the reader's schema is used here; no rows are read, so the list
                        ' holds column names rather than data.
                        LoadColumnNames(corder, list)
                        corder.Close()
                    End Using
                End Using
            End If
            If index = 2 Then
                Dim constring As String = StringTable.excelCONStr + OdbcRegistry.SourceName
                Using conWorld As New OdbcConnection(constring)
                    Using cmdWorld As New OdbcCommand()
                        conWorld.Open()
                        cmdWorld.CommandText = StringTable.excelSOStr + If(str, String.Empty).Replace("]", "]]") + "]"
                        cmdWorld.Connection = conWorld
                        Dim corder As OdbcDataReader = cmdWorld.ExecuteReader()
                        LoadColumnNames(corder, list)
                        corder.Close()
                    End Using
                End Using
            End If
            If index = 1 Then
                Dim constring As String = StringTable.csvCONStr + OdbcRegistry.SourceName
                Using conWorld As New OdbcConnection(constring)
                    Using cmdWorld As New OdbcCommand()
                        conWorld.Open()
                        cmdWorld.CommandText = StringTable.csvSOStr + If(str, String.Empty).Replace("]", "]]") + "]"
                        cmdWorld.Connection = conWorld
                        Dim corder As OdbcDataReader = cmdWorld.ExecuteReader()
                        LoadColumnNames(corder, list)
                        corder.Close()
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' A failure is logged by its message only, and the list built so far is returned, so
            ' callers get a short or empty list instead of an exception.
            Dim logger As New ErrorLogger
            logger.AppendLogLine(DataSourceService.LogFilePath, ex.Message.ToString())
        End Try

        Return list
    End Function
    ''' <summary>
    ''' Replaces the list's contents with a placeholder followed by the reader's column names,
    ''' keeping their order. Names that are blank after trimming are skipped, and kept names are
    ''' added untrimmed. For example, the columns "Id", " " and "Name" give [strNoneColumn, "Id",
    ''' "Name"].
    ''' </summary>
    Private Sub LoadColumnNames(ByVal reader As OdbcDataReader, ByVal list As ArrayList)
        list.Clear()
        list.Add(StringTable.strNoneColumn)
        For i As Integer = 0 To reader.FieldCount - 1
            If reader.GetName(i).ToString().Trim() <> "" Then
                list.Add(reader.GetName(i).ToString())
            End If

        Next

    End Sub
End Class
Public Class MainForm2
    ''' <summary>
    ''' Load and BtnOk_Click each replace this field. fillComboboxItems reads key attributes from
    ''' it, so Load must set it before calling that method.
    ''' </summary>
    Dim dataService As DataSourceService
    Dim mapper As DirectoryMapper
    Dim fetcher As RecordFetcher

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub MainForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registers this form in AppState's shared list when it loads.
        AppState.PendingItems.Add(Me)

        dataService = New DataSourceService
        Dim attribute2 As String = dataService.KeyAttribute2
        ' Stands in an empty string when the second key attribute is Nothing, so the ToLower call
        ' below does not throw.
        If attribute2 Is Nothing Then
            attribute2 = ""
        End If
        Try
            If DataSourceService.DatabaseIndex = 0 Then
                dataService = New DataSourceService

                Dim query As String = ""

                ' The table name is bracket-escaped the same way FetchValues escapes ODBC names.
                ' For a table named "a]b", the query is SC2 followed by "a]]b]".
                query = StringTable.SC2 + If(dataService.TableName, String.Empty).Replace("]", "]]") + "]"


                fetcher = New RecordFetcher()

                ' The list is fetched once, and every matching combo gets its own copy of the same
                ' items.
                Dim BindList As ArrayList = fetcher.FetchValues(query, DataSourceService.DatabaseIndex)
                For Each c As Control In FilterGroup.Controls
                    If (c.GetType().Name.ToLower() = StringTable.combo) Then
                        fetcher = New RecordFetcher()

                        Dim cbo As ComboBox = CType(c, ComboBox)
                        For Each names As String In BindList
                            cbo.Items.Add(names)
                        Next

                        If cbo.Items.Count > 0 Then
                            ' This starts each combo on the placeholder, so nothing counts as
                            ' picked until the user chooses a value.
                            cbo.SelectedIndex = 0
                        End If
                        ' Combos whose name is a prefix plus one of the key attributes are
                        ' disabled.
                        If c.Name.ToLower() = StringTable.ComN + dataService.KeyAttribute1.ToLower() OrElse c.Name.ToLower() = StringTable.ComL + attribute2.ToLower() OrElse c.Name.ToLower() = StringTable.ComT + dataService.KeyAttribute3.ToLower() Then
                            c.Enabled = False
                        End If
                    End If
                Next
            End If
            If DataSourceService.DatabaseIndex = 3 Then
                dataService = New DataSourceService

                Dim table As String = dataService.TableName

                fetcher = New RecordFetcher()

                ' Only the bare table name is passed here, because FetchValues does the quoting
                ' for ODBC sources.
                Dim bindList As ArrayList = fetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                fillComboboxItems(bindList)
            End If
            If DataSourceService.DatabaseIndex = 2 Then
                dataService = New DataSourceService

                Dim table As String = dataService.TableName

                fetcher = New RecordFetcher()

                Dim bindList As ArrayList = fetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                fillComboboxItems(bindList)
            End If
            If DataSourceService.DatabaseIndex = 1 Then
                dataService = New DataSourceService

                Dim table As String = dataService.TableName
                fetcher = New RecordFetcher()

                Dim bindList As ArrayList = fetcher.FetchValues(table, DataSourceService.DatabaseIndex)
                fillComboboxItems(bindList)
            End If


        Catch ex As Exception
            Dim logger As New ErrorLogger
            ' Load errors go to Application.StartupPath, while FetchValues logs to
            ' DataSourceService.LogFilePath.
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)

        End Try

    End Sub
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Cursor.Current = Cursors.WaitCursor

        dataService = New DataSourceService

        mapper = New DirectoryMapper()
        Try
            Dim strCriteria As String = ""
            Dim strCriteriaName As String = ""
            Dim CriteriaFieldName As String = ""
            Dim pickCount As Integer = 0

            For Each c As Control In FilterGroup.Controls
                If c.GetType().Name.ToLower() = StringTable.ComboType.ToLower() Then
                    ' Index 0 is the placeholder, so only real values are counted and recorded.
                    If (CType(c, ComboBox)).SelectedIndex > 0 Then
                        pickCount += 1
                        CriteriaFieldName = (CType(c, ComboBox)).Name
                        ' Both strings are comma-terminated, such as "ComboLevel3,ComboLevel5,".
                        ' The trailing comma is trimmed only after the lists of all forms are
                        ' joined.
                        strCriteria += (CType(c, ComboBox)).Name + ","
                        strCriteriaName += (CType(c, ComboBox)).SelectedItem & ","
                        ' AppState.BracketedPicks is appended to on every click and is never reset here.
                        AppState.BracketedPicks &= "[" & (CType(c, ComboBox)).SelectedItem & StringTable.RS

                        Dim selectedValue As String = (CType(c, ComboBox)).SelectedItem.ToString()
                        mapper.SetCmbSelecteItem(CriteriaFieldName, selectedValue)

                        ' pickCount is a running count within this loop, and its current value is
                        ' added on every pick. With three picks, AppState.PickCount grows by
                        ' 1+2+3=6.
                        AppState.PickCount += pickCount
                    End If
                End If
            Next

            ' This checks the shared AppState total, so picks added on earlier clicks still count
            ' toward it.
            If AppState.PickCount = 0 Then
                MessageBox.Show(StringTable.LowLevel, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The picks of all three mapping forms, in form order.
            AppState.FilterKeys = strCriteria
            AppState.FilterColumns = strCriteriaName

            ' This concatenates the comma-terminated lists so the keys and columns stay aligned by
            ' position.
            AppState.AllKeys = AppState.MainFormKeys + AppState.CriteriaKeys + AppState.FilterKeys
            AppState.AllColumns = AppState.MainFormColumns + AppState.CriteriaColumns + AppState.FilterColumns

            If AppState.AllColumns = "" Then
                MessageBox.Show(StringTable.LowCr, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' TrimEnd removes the final comma, so "A,B,C," is stored as "A,B,C".
            dataService.MappingKeys = (AppState.AllKeys.TrimEnd(","c))
            dataService.MappedColumns = (AppState.AllColumns.TrimEnd(","c))


            Dim nextForm As New DetailForm2
            ' This pushes the form onto the back stack before it is hidden, which lets DetailForm2
            ' return to it the same way BtnCancel_Click returns here.
            AppState.CachedItems.Add(Me)
            nextForm.Location = New Point(Me.Location.X, Me.Location.Y)
            nextForm.Show(Me)
            Me.Visible = False
        Catch ex As Exception
            Dim logger As New ErrorLogger
            logger.AppendLogLine(Application.StartupPath, ex.Message.ToString)
        End Try

        Cursor.Current = Cursors.Default
    End Sub
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' This pops the last cached form and reshows it in this form's position.
        ' AppState.CachedItems must not be empty here, because index -1 would throw.
        Dim lastIndex As Integer = AppState.CachedItems.Count - 1
        Dim previousForm As Form = DirectCast(AppState.CachedItems(lastIndex), Form)
        previousForm.Location = New Point(Me.Location.X, Me.Location.Y)
        previousForm.Show()
        AppState.CachedItems.RemoveAt(lastIndex)
        Me.Visible = False

    End Sub
    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        ' This ends the whole application, not just this form.
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Does for ODBC sources what Load does inline for SQL Server. Each combo gets the list, starts
    ''' on the placeholder, and is disabled if its name matches a key attribute.
    ''' </summary>
    Private Sub fillComboboxItems(ByVal bindList1 As ArrayList)
        For Each c As Control In FilterGroup.Controls
            If c.GetType().Name.ToLower() = StringTable.OBC Then
                Dim cbo1 As ComboBox = CType(c, ComboBox)
                For Each names As String In bindList1
                    cbo1.Items.Add(names)
                Next
                If cbo1.Items.Count > 0 Then
                    cbo1.SelectedIndex = 0
                End If
                If c.Name.ToLower() = StringTable.ooname + dataService.KeyAttribute1.ToLower() OrElse c.Name.ToLower() = StringTable.uname + If(dataService.KeyAttribute2, "").ToLower() OrElse c.Name.ToLower() = StringTable.cname + dataService.KeyAttribute3.ToLower() Then
                    c.Enabled = False
                End If
            End If
        Next
    End Sub
    Private Sub ComboLevel5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLevel5.SelectedIndexChanged
        ' ComboLevel4 and ComboLevel5 cannot both hold a pick, so choosing in ComboLevel5 resets
        ' ComboLevel4 to its placeholder.
        If ComboLevel4.SelectedIndex > 0 Then
            MessageBox.Show(StringTable.OBL1, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ComboLevel4.SelectedIndex = 0
        End If
    End Sub
    Private Sub ComboLevel3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLevel3.SelectedIndexChanged
        If ComboLevel4.SelectedIndex > 0 Then
            MessageBox.Show(StringTable.OBL2, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ComboLevel4.SelectedIndex = 0
            ' Resetting ComboLevel3 raises this handler again. By then ComboLevel4 is already 0,
            ' so the second call does nothing.
            ComboLevel3.SelectedIndex = 0
        End If
    End Sub

    Private Sub MainForm2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing this form ends the application instead of returning to an earlier form.
        Application.Exit()
    End Sub
End Class
