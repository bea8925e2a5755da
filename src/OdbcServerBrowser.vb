' Lists SQL Server instances, or the next set of choices the driver offers for one server and
' login, through the ODBC browse-connect call. Callers set Server, UserName and Password, then
' call DiscoverServers or BrowseConnection; both build a browse string from StringTable and hand
' it to BrowseConnect. BrowseConnect allocates an environment handle, asks for ODBC 3 behaviour,
' allocates a connection handle, browses once or twice and frees both handles in reverse order.
' The first braced list in the driver's output is split on commas into the returned array.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class OdbcServerBrowser

#Region "Private consts"

    Private Const ADUODBC_DRIVER As String = "DRIVER=SQL SERVER"
    Private Const ADUSQL_NULL_HANDLE As Short = 0
    Private Const ADUSQL_HANDLE_ENV As Short = 1
    Private Const ADUSQL_HANDLE_DBC As Short = 2
    Private Const ADUSQL_ATTR_ODBC_VERSION As Int32 = 200
    Private Const ADUSQL_OV_ODBC3 As Int32 = 3
    Private Const ADUSQL_NEED_DATA As Short = 99
    ''' <summary>
    ''' Initial capacity of the output buffer, in characters, and the buffer length offered on the
    ''' first browse call.
    ''' </summary>
    Private Const ADUMAX_CONNECTION_STRING As Short = 1024
    Private Const ADULEFT_BRACKET As String = "{"
    Private Const ADURIGHT_BRACKET As String = "}"
    Private Const ADUSQL_CP_UTF8 As Short = 1200
    Private Const ADUSQL_CP_UTF16 As Short = 1203
    Private Const ADUSQL_CP_MATCH_DRIVER As Int32 = 0
    Private Const ADUSQL_CP_ONE_PER_DRIVER As Int32 = 1

#End Region

#Region "Private variables"

    ''' <summary>
    ''' Set by BrowseConnection and read by BrowseConnect; it stays False until BrowseConnection
    ''' first runs.
    ''' </summary>
    Private _IsTrustedLogin As Boolean

    ''' <summary>
    ''' strServer, strLogin and strPassword are Nothing until set; concatenation in BrowseConnection
    ''' turns Nothing into empty text.
    ''' </summary>
    Private strServer As String

    Private strLogin As String

    Private strPassword As String

#End Region

#Region "Private SQL functions"

    <DllImport("odbc32.dll")> _
    Private Shared Function SQLAllocHandle(ByVal handleType As Short, ByVal inputHandle As IntPtr, _
        <Out()> ByRef outputHandlePtr As IntPtr) As Short
    End Function

    <DllImport("odbc32.dll")> _
    Private Shared Function SQLSetEnvAttr(ByVal environmentHandle As IntPtr, ByVal attribute As Int32, _
        ByVal valuePtr As IntPtr, ByVal stringLength As Int32) As Short
    End Function

    <DllImport("odbc32.dll")> _
    Private Shared Function SQLDisconnect(ByVal hDbc As IntPtr) As Short
    End Function

    <DllImport("odbc32.dll")> _
    Private Shared Function SQLFreeHandle(ByVal hType As Short, ByVal Handle As IntPtr) As Short
    End Function

    <DllImport("odbc32.dll", CharSet:=CharSet.Ansi)> _
    Private Shared Function SQLBrowseConnect(ByVal handleConnection As IntPtr, ByVal inConnection As StringBuilder, _
         ByVal stringLength As Short, ByVal outConnection As StringBuilder, ByVal bufferLength As Short, <Out()> ByRef stringLength2Ptr As Short) As Short
    End Function

    <DllImport("odbc32.dll")> _
    Private Shared Function SQLSetConnectOption(ByVal hDbc As IntPtr, ByVal iOption As Short, _
        ByVal lValue As Integer) As Short
    End Function

#End Region

#Region "Public Properties"

    Public WriteOnly Property Server() As String
        Set(ByVal value As String)
            strServer = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String
        Set(ByVal value As String)
            strLogin = value
        End Set
    End Property

    Public WriteOnly Property Password() As String
        Set(ByVal value As String)
            strPassword = value
        End Set
    End Property


#End Region

#Region "Public methods"

    ''' <summary>
    ''' The trusted-login flag is not set here, so this browse keeps whatever value the last
    ''' BrowseConnection left, or False.
    ''' </summary>
    Public Function DiscoverServers() As String()

        Return BrowseConnect(StringTable.SQL_STR_BROWSE)

    End Function

    ''' <summary>
    ''' An empty or unset user name and password both mean Windows login, since Nothing equals an
    ''' empty string here. _IsTrustedLogin must be set before BrowseConnect reads it.
    ''' </summary>
    Public Function BrowseConnection() As String()

        If strLogin = "" AndAlso strPassword = "" Then
            _IsTrustedLogin = True
            Return BrowseConnect(StringTable.SQL_STR_DATABASE_TRUSTED_LOGIN & strServer & StringTable.SQL_STR_DATABASE_TRUSTED_CONNECTION)
        Else
            ' Both parts must be empty for a trusted login, so a user name with an empty password
            ' still takes this branch.
            _IsTrustedLogin = False
            Return BrowseConnect(StringTable.SQL_STR_DATABASE_LOGIN & strServer & StringTable.SQL_STR_DATABASE_PWD_USR _
                & strLogin & StringTable.SQL_STR_DATABASE_PWD_PW & strPassword)
        End If

    End Function

#End Region

#Region "Private methods"

    Private Function BrowseConnect(ByVal connectBrowseString As String) As String()

        Dim envHandlePtr As IntPtr = IntPtr.Zero
        Dim connHandlePtr As IntPtr = IntPtr.Zero
        Dim inString As New StringBuilder(connectBrowseString)
        ' CType throws OverflowException for strings longer than 32767 characters; this happens
        ' before the Try, so the error is not replaced by the generic one.
        Dim inStringLength As Short = CType(inString.Length, Short)
        Dim outString As New StringBuilder(ADUMAX_CONNECTION_STRING)
        Dim outStringRealLength As Short

        Try
            ' AndAlso stops at the first step that returns nonzero, so no browse runs, outString
            ' stays empty and the method returns Nothing. envHandlePtr is IntPtr.Zero when passed
            ' as the input of the first call.
            If SQLAllocHandle(ADUSQL_HANDLE_ENV, envHandlePtr, envHandlePtr) = 0 AndAlso
                SQLSetEnvAttr(envHandlePtr, ADUSQL_ATTR_ODBC_VERSION, New IntPtr(ADUSQL_OV_ODBC3), 0) = 0 AndAlso
                SQLAllocHandle(ADUSQL_HANDLE_DBC, envHandlePtr, connHandlePtr) = 0 Then

                If _IsTrustedLogin Then
                    ' A connection option is set only for a trusted login, and its return value is
                    ' not checked.
                    SQLSetConnectOption(connHandlePtr, ADUSQL_CP_UTF16, ADUSQL_CP_ONE_PER_DRIVER)
                End If

                ' NEED_DATA means the driver wants more attributes and has written the choices
                ' into outString. The second call gets room for the whole length the first reported.
                If ADUSQL_NEED_DATA = SQLBrowseConnect(connHandlePtr, inString, inStringLength, outString, ADUMAX_CONNECTION_STRING, outStringRealLength) Then
                    ' If the first call reports 1500 characters while the capacity is 1024, the
                    ' capacity grows to 1501, leaving room for the terminator. A shorter report
                    ' leaves the capacity unchanged.
                    outString.Capacity = Math.Max(outString.Capacity, outStringRealLength + 1)
                    If SQLBrowseConnect(connHandlePtr, inString, inStringLength, outString, CShort(outString.Capacity), outStringRealLength) <> ADUSQL_NEED_DATA Then
                        ' This exception is raised inside the Try, so the Catch below replaces it
                        ' with the generic error.
                        Throw New ApplicationException(StringTable.SQL_BROWSE_CONNECTION_FAILED)
                    End If
                End If
            End If

        Catch
            ' Every failure in the Try, including the one thrown above, reaches the caller as this
            ' one message.
            Throw New ApplicationException(StringTable.SQL_GENERIC_SQL_ERROR)
        Finally
            ' The browse is ended, then the connection handle is freed before the environment
            ' that owns it.
            If connHandlePtr <> IntPtr.Zero Then SQLDisconnect(connHandlePtr)
            ' The Finally block runs on success and on failure, and handles that were never
            ' allocated are skipped because they are still zero.
            FreeConnectionHandle(connHandlePtr, ADUSQL_HANDLE_DBC)
            FreeConnectionHandle(envHandlePtr, ADUSQL_HANDLE_ENV)
        End Try

        ' Empty output gives Nothing rather than an empty array.
        If outString.ToString() <> String.Empty Then
            Return ParseStringForDsnValues(outString.ToString())
        End If

        Return Nothing

    End Function

    Private Function ParseStringForDsnValues(ByVal data As String) As String()

        ' Only the first brace pair is read. For "X={a,b}", pos is 3 and count is 3, which gives
        ' "a,b" and then {"a", "b"}. If there are no braces, or "}" comes before "{", the result
        ' is a one-element array that holds an empty string.
        Dim pos As Integer = data.IndexOf(ADULEFT_BRACKET) + 1
        Dim count As Integer = data.IndexOf(ADURIGHT_BRACKET) - pos
        If (pos > 0) AndAlso (count > 0) Then
            data = data.Substring(pos, count)
        Else
            data = String.Empty
        End If

        Return data.Split(",".ToCharArray())

    End Function

    ''' <summary>
    ''' Zero means the handle was never allocated, so there is nothing to free.
    ''' </summary>
    Private Sub FreeConnectionHandle(ByVal Handle As IntPtr, ByVal handleType As Short)

        If Handle <> IntPtr.Zero Then
            SQLFreeHandle(handleType, Handle)
        End If

    End Sub

#End Region

End Class
