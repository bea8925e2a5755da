Imports System.Reflection

<Assembly: Apartment(System.Threading.ApartmentState.STA)>

''' <summary>
''' Drives the program's forms as a user would, without waiting on a dialog: private controls and
''' handlers are reached by name, and message boxes are answered and their texts kept.
''' </summary>
Public Module Ui
    Private Const Members As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A private field of the form (a control or a value).</summary>
    Public Function Field(Of T)(ByVal target As Object, ByVal name As String) As T
        ' A WithEvents field is kept under its name with a leading underscore.
        Dim found As FieldInfo = If(target.GetType().GetField(name, Members), target.GetType().GetField("_" & name, Members))
        Return CType(found.GetValue(target), T)
    End Function

    Public Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, Members).SetValue(target, value)
    End Sub

    ''' <summary>Calls a private event handler as the control would.</summary>
    Public Sub Raise(ByVal target As Object, ByVal handler As String, Optional ByVal args As EventArgs = Nothing)
        target.GetType().GetMethod(handler, Members).Invoke(target, New Object() {target, If(args, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Runs the action; each form of type T that opens meanwhile (a modal one too) is handed to
    ''' the handler once, and each message box is answered with the given result. Returns the
    ''' message boxes' texts in order.
    ''' </summary>
    Public Function Run(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK, Optional ByVal handler As Action(Of Form) = Nothing, Optional ByVal formType As Type = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim handled As New List(Of Form)
        Dim timer As New Timer With {.Interval = 40}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not f.Visible OrElse handled.Contains(f) Then Continue For
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           handled.Add(f)
                                           texts.Add(CStr(f.GetType().GetField("msgbox_text", Members).GetValue(f)))
                                           f.DialogResult = answer
                                           Exit For
                                       ElseIf handler IsNot Nothing AndAlso f.GetType() Is formType Then
                                           handled.Add(f)
                                           handler(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
            Pump()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Lets the forms handle their pending messages (Load, layout, timers).</summary>
    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>
    ''' Starts the program's first window and signs in through its sign-in window; the mode list
    ''' is filled when the directory takes the sign-in.
    ''' </summary>
    Public Function SignIn(ByVal user As String, ByVal domain As String, Optional ByVal password As String = "Pa55word.2026") As DirectoryForm
        Dim main As New DirectoryForm
        Run(Sub() main.Show(), handler:=Sub(login)
                                            Field(Of TextBox)(login, "txtUser").Text = user
                                            Field(Of TextBox)(login, "txtDomain").Text = domain
                                            Field(Of TextBox)(login, "_passwordTextBox").Text = password
                                            Raise(login, "btnOk_Click")
                                        End Sub, formType:=GetType(LoginForm))
        Return main
    End Function

    ''' <summary>Signs in as the Administrator and chooses the mode in the first window.</summary>
    Public Function ModePage(ByVal mode As Integer) As DirectoryForm
        Dim main As DirectoryForm = SignIn("Administrator@ad.test", "")
        Field(Of ComboBox)(main, "cboMode").SelectedIndex = mode
        Return main
    End Function

    ''' <summary>The form of that type the program opened last.</summary>
    Public Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>The length of the program's error log (0 while there is none).</summary>
    Public Function LogSize() As Long
        Dim log As String = DataSourceService.LogFilePath & StringTable.zk
        Return If(IO.File.Exists(log), New IO.FileInfo(log).Length, 0L)
    End Function

    ''' <summary>Clears the program's shared state before a test.</summary>
    Public Sub Reset(ByVal databaseIndex As Integer)
        AppState.CachedItems = New ArrayList
        AppState.PendingItems = New ArrayList
        AppState.PickCount = 0
        AppState.BracketedPicks = ""
        DataSourceService.DatabaseIndex = databaseIndex
        Dim data As New DataSourceService
        data.KeyAttribute1 = ""
        data.KeyAttribute2 = ""
        data.KeyAttribute3 = ""
    End Sub
End Module
