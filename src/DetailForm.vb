''' <summary>
''' Second step: the table to read and up to three key pairs (directory attribute and column) that
''' find each row's user. The pairs are kept in DataSourceService for the update.
''' </summary>
Public Class DetailForm
    Private dataService As New DataSourceService

    Public Sub New()
        InitializeComponent()
        CboAttribute1.Items.AddRange(dataService.GetSupportedFields().ToArray())
        Dim options() As Object = dataService.GetFieldOptions().ToArray()
        CboAttribute2.Items.AddRange(options)
        CboAttribute3.Items.AddRange(options)
        CboAttribute1.SelectedIndex = 0
        CboAttribute2.SelectedIndex = 0
        CboAttribute3.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Fills the table list of the chosen source. Index 0 is the placeholder, so no table is chosen
    ''' until the user picks one.
    ''' </summary>
    Public Sub LoadTables()
        CboTable.Items.Clear()
        CboTable.Items.AddRange(dataService.LoadDataSourceNames("select TABLE_NAME from INFORMATION_SCHEMA.TABLES where TABLE_TYPE = 'BASE TABLE'", DataSourceService.DatabaseIndex).ToArray())
        If CboTable.Items.Count > 0 Then
            CboTable.SelectedIndex = 0
        End If
    End Sub

    Private Sub DetailForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppState.PendingItems.Add(Me)
        ' A form shown by a caller that did not fill the list fills it here.
        If CboTable.Items.Count = 0 Then
            LoadTables()
        End If
    End Sub

    ''' <summary>
    ''' A chosen table becomes the TableName the next forms read, and its columns fill the three
    ''' key-column lists, as MainForm2 reads them.
    ''' </summary>
    Private Sub CboTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboTable.SelectedIndexChanged
        Dim columns As New ArrayList
        If CboTable.SelectedIndex > 0 Then
            dataService.TableName = CboTable.Text
            Dim query As String = dataService.TableName
            If DataSourceService.DatabaseIndex = 0 Then
                query = StringTable.SC2 + query.Replace("]", "]]") + "]"
            End If
            columns = New RecordFetcher().FetchValues(query, DataSourceService.DatabaseIndex)
        End If
        For Each combo As ComboBox In New ComboBox() {CboColumn1, CboColumn2, CboColumn3}
            combo.Items.Clear()
            combo.Items.AddRange(columns.ToArray())
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = 0
            End If
        Next
    End Sub

    Private Sub BtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        If CboTable.SelectedIndex <= 0 Then
            MessageBox.Show("Choose the table to read.", OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            CboTable.Focus()
            Return
        End If
        If CboAttribute1.SelectedIndex < 0 OrElse CboColumn1.SelectedIndex <= 0 Then
            MessageBox.Show("Choose the first key's attribute and column.", OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            CboColumn1.Focus()
            Return
        End If
        ' A pair is used only when both its attribute and its column are chosen. An unused pair is
        ' stored as "", since the mapping forms call ToLower on these values.
        Dim secondUsed As Boolean = CboAttribute2.Text <> "" AndAlso CboColumn2.SelectedIndex > 0
        Dim thirdUsed As Boolean = CboAttribute3.Text <> "" AndAlso CboColumn3.SelectedIndex > 0
        dataService.KeyAttribute1 = CboAttribute1.Text
        dataService.KeyColumn1 = CboColumn1.Text
        dataService.KeyAttribute2 = If(secondUsed, CboAttribute2.Text, "")
        dataService.KeyColumn2 = If(secondUsed, CboColumn2.Text, "")
        dataService.KeyAttribute3 = If(thirdUsed, CboAttribute3.Text, "")
        dataService.KeyColumn3 = If(thirdUsed, CboColumn3.Text, "")

        Dim nextForm As New MainForm
        AppState.CachedItems.Add(Me)
        nextForm.Location = New Point(Me.Location.X, Me.Location.Y)
        nextForm.Show(Me)
        Me.Visible = False
    End Sub

    Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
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

    Private Sub DetailForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub
End Class
