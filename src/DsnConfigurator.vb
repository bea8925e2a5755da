' Registers, reconfigures and removes ODBC data sources by calling SQLConfigDataSourceW in
' ODBCCP32.dll, where request 1 adds, 2 configures and 3 removes a DSN. Each method builds an
' attribute list of key=value pairs, each ended by a null character, and returns the call's
' success flag. Methods that pass IntPtr.Zero as the window run without a setup dialog; those that
' pass a form's handle let the driver show one over that form. Two Shared properties keep a DSN
' name and path, both starting as empty strings.
Imports System.Runtime.InteropServices

''' <summary>
'''The calss is defined the the options for selecting the datasource based on the respective database
''' </summary>
Class DsnConfigurator
    ''' <summary>
    ''' The W entry point with CharSet.Unicode sends the driver name and attributes as UTF-16. The
    ''' marshaller adds a final null after the trailing ControlChars.NullChar, which gives the
    ''' double null that ends the attribute list.
    ''' </summary>
    <DllImport("ODBCCP32.dll", EntryPoint:="SQLConfigDataSourceW", CharSet:=CharSet.Unicode)> _
    Private Shared Function SQLConfigDataSource(ByVal hWnd As IntPtr, ByVal request As _
        Integer, ByVal driver As String, ByVal attributes As String) As Boolean
    End Function
    Public Function AddAccessDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim hwnd As IntPtr, Result As Boolean
        hwnd = IntPtr.Zero
        ' Example: DSName "Sales" and DBPath "C:\data\s.mdb" give "DSN=Sales", a null,
        ' "DBQ=C:\data\s.mdb", then another null.
        Result = SQLConfigDataSource(hwnd, 1, "Microsoft Access Driver (*.mdb)", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function ConfigureAccessDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        ' Reading Handle creates the form's window if it does not exist yet. ToInt32 throws
        ' OverflowException when the handle value does not fit in 32 bits, which can only happen
        ' in a 64-bit process.
        Dim _ptr As IntPtr = frm.Handle
        Dim handle As Integer = _ptr.ToInt32()
        Dim hwnd As IntPtr = CType(handle, IntPtr)
        Dim Result As Boolean
        Result = SQLConfigDataSource(hwnd, 2, "Microsoft Access Driver (*.mdb)", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function RemoveAccessDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim _ptr As IntPtr = frm.Handle
        Dim handle As Integer = _ptr.ToInt32()
        Dim hwnd As IntPtr = CType(handle, IntPtr)
        Dim Result As Boolean
        ' Removal still sends the DBQ path along with the DSN name, in the same layout as the add
        ' call.
        Result = SQLConfigDataSource(hwnd, 3, "Microsoft Access Driver (*.mdb)", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" _
            & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function AddCsvDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean

        Dim hwnd As IntPtr, Result As Boolean
        hwnd = IntPtr.Zero
        ' SourceType=DBC tells the FoxPro driver that DBQ names a database container file.
        Result = SQLConfigDataSource(hwnd, 1, "Microsoft Visual FoxPro Driver", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar & "SourceType=DBC" & ControlChars.NullChar)
        Return Result
    End Function
    Public Function ConfigureCsvDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim _ptr As IntPtr = frm.Handle
        Dim handle As Integer = _ptr.ToInt32()
        Dim hwnd As IntPtr = CType(handle, IntPtr)
        Dim Result As Boolean
        ' Unlike AddCsvDsn, no SourceType pair is sent here.
        Result = SQLConfigDataSource(hwnd, 2, "Microsoft Visual FoxPro Driver", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function AddExcelDsn(ByVal DSName As String, ByVal DBPath As String, ByVal handle As Integer) As Boolean
        Dim Result As Boolean
        Dim hwnd As IntPtr
        hwnd = IntPtr.Zero
        ' Passes IntPtr.Zero as the window, so the driver named in this call gets no parent for a
        ' dialog.
        Result = SQLConfigDataSource(hwnd, 1, "Exa Development Driver (*.xhs)", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function RemoveExcelDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim _ptr As IntPtr = frm.Handle
        Dim handle As Integer = _ptr.ToInt32()
        Dim hwnd As IntPtr = CType(handle, IntPtr)
        Dim Result As Boolean
        Result = SQLConfigDataSource(hwnd, 3, "Exa Development Driver (*.xhs)", "DSN=" & DSName & ControlChars.NullChar & "DBQ=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function RemoveCsvDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim hwnd As IntPtr, Result As Boolean
        hwnd = IntPtr.Zero
        ' This removal uses the driver named in this call and sends the path under a Database key
        ' rather than DBQ, with no window handle.
        Result = SQLConfigDataSource(hwnd, 3, "Oracle ODBC Driver", "DSN=" & DSName & ControlChars.NullChar & "Database=" & DBPath & ControlChars.NullChar)
        Return Result
    End Function
    Public Function ConfigureExcelDsn(ByVal DSName As String, ByVal DBPath As String, ByVal frm As Form) As Boolean
        Dim _ptr As IntPtr = frm.Handle
        Dim handle As Integer = _ptr.ToInt32()
        Dim hwnd As IntPtr = CType(handle, IntPtr)
        Dim Result As Boolean
        Result = SQLConfigDataSource(hwnd, 2, "Informix 3.20 32-Bit", "DSN=" & DSName & ControlChars.NullChar & "Database = " & DBPath & ControlChars.NullChar)
        Return Result
    End Function

    ''' <summary>
    ''' DsnName reads and writes the public Shared field CurrentDsnName, so assigning either one
    ''' changes the same value for the whole program.
    ''' </summary>
    Public Shared Property DsnName() As String
        Get
            Return CurrentDsnName
        End Get
        Set(ByVal Value As String)
            CurrentDsnName = Value
        End Set
    End Property

    Public Shared Property DsnPath() As String
        Get
            Return _DsnPath
        End Get
        Set(ByVal Value As String)
            _DsnPath = Value
        End Set
    End Property

    Public Shared CurrentDsnName As String = ""
    Private Shared _DsnPath As String = ""
End Class
