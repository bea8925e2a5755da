' Holds database and directory settings and turns them into lists for selection: table or file
' names from one of four sources, fixed field lists, and a domain suffix read from the directory.
' Most backing fields are Shared, so a value set through any instance is seen by every other one.
' DiscoverDomain relies on this when it creates a fresh instance to read the directory server and
' credentials. Login name, server address, host name and selected table are per-instance instead.
' BuildConnectionString must run before LoadDataSourceNames is asked for SQL Server tables, and
' errors in both list-building methods are written to the log under LogFilePath.
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports System.Data.Odbc

''' <summary>
''' Used for storing the login information
''' </summary>
Public Class DataSourceService
    ''' <summary>
    ''' Shared field, written by BuildConnectionString through the ConnectionString property and
    ''' read by LoadDataSourceNames when dbindex is 0; one value serves every instance.
    ''' </summary>
    Private Shared _ConnectionString As String
    ''' <summary>
    ''' These four are instance fields, unlike most others here, so each new DataSourceService
    ''' starts with them as Nothing and they are not shared between instances.
    ''' </summary>
    Private _LoginName As String
    Private _ServerAddress As String
    Private _HostName As String
    Private _SelectedTable As String
    Private Shared _TableName As String
    ''' <summary>
    ''' Base path handed to ErrorLogger.AppendLogLine, which appends StringTable.zk to it to name
    ''' the log file; used by the catch blocks of LoadDataSourceNames and DiscoverDomain.
    ''' </summary>
    Public Shared LogFilePath As String
    Private Shared _KeyColumn1 As String
    Private Shared _KeyColumn2 As String
    Private Shared _KeyColumn3 As String
    Private Shared _DomainPath As String
    Private Shared _ServerName As String
    Private Shared _DatabaseName As String
    Private Shared _MappedColumns As String
    Private Shared _IsAuthenticated As Boolean
    Private Shared _DirectoryServer As String
    Private Shared _DirectoryUser As String
    Private Shared _DirectoryPassword As String
    ''' <summary>
    ''' Public and Shared, so it can be read without an instance after DiscoverDomain has run on any
    ''' instance.
    ''' </summary>
    Public Shared DiscoveredDomain As String
    Private Shared _KeyAttribute1 As String
    Private Shared _KeyAttribute2 As String
    Private Shared _KeyAttribute3 As String
    Private Shared _MappingKeys As String
    Public Shared DatabaseIndex As Integer

    ''' <summary>
    ''' Backed by a Shared field, so setting it on one instance changes it for all; SelectedTable,
    ''' by contrast, is kept per instance.
    ''' </summary>
    Property TableName() As String
        Get
            Return _TableName
        End Get

        Set(ByVal Value As String)
            _TableName = Value
        End Set
    End Property

    Property MappedColumns() As String
        Get
            Return _MappedColumns
        End Get

        Set(ByVal Value As String)
            _MappedColumns = Value
        End Set
    End Property

    Property MappingKeys() As String
        Get
            Return _MappingKeys
        End Get

        Set(ByVal Value As String)
            _MappingKeys = Value
        End Set
    End Property

    Property IsAuthenticated() As Boolean
        Get
            Return _IsAuthenticated
        End Get

        Set(ByVal Value As Boolean)
            _IsAuthenticated = Value
        End Set
    End Property

    Property DomainPath() As String
        Get
            Return _DomainPath
        End Get

        Set(ByVal Value As String)
            _DomainPath = Value
        End Set
    End Property

    Property ServerName() As String
        Get
            Return _ServerName
        End Get

        Set(ByVal Value As String)
            _ServerName = Value
        End Set
    End Property

    Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get

        Set(ByVal Value As String)
            _DatabaseName = Value
        End Set
    End Property

    Property KeyAttribute1() As String
        Get
            Return _KeyAttribute1
        End Get

        Set(ByVal Value As String)
            _KeyAttribute1 = Value
        End Set
    End Property

    Property KeyAttribute2() As String
        Get
            Return _KeyAttribute2
        End Get

        Set(ByVal Value As String)
            _KeyAttribute2 = Value
        End Set
    End Property

    Property KeyAttribute3() As String
        Get
            Return _KeyAttribute3
        End Get

        Set(ByVal Value As String)
            _KeyAttribute3 = Value
        End Set
    End Property

    Property KeyColumn1() As String
        Get
            Return _KeyColumn1
        End Get

        Set(ByVal Value As String)
            _KeyColumn1 = Value
        End Set
    End Property

    Property KeyColumn2() As String
        Get
            Return _KeyColumn2
        End Get

        Set(ByVal Value As String)
            _KeyColumn2 = Value
        End Set
    End Property

    Property KeyColumn3() As String
        Get
            Return _KeyColumn3
        End Get

        Set(ByVal Value As String)
            _KeyColumn3 = Value
        End Set
    End Property

    Property SelectedTable() As String
        Get
            Return _SelectedTable
        End Get

        Set(ByVal Value As String)
            _SelectedTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared backing: the string built by BuildConnectionString on one instance is the one every
    ''' later LoadDataSourceNames call uses.
    ''' </summary>
    Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get

        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    Property LoginName() As String
        Get
            Return _LoginName
        End Get

        Set(ByVal Value As String)
            _LoginName = Value
        End Set
    End Property

    Property ServerAddress() As String
        Get
            Return _ServerAddress
        End Get

        Set(ByVal Value As String)
            _ServerAddress = Value
        End Set
    End Property

    Property HostName() As String
        Get
            Return _HostName
        End Get

        Set(ByVal Value As String)
            _HostName = Value
        End Set
    End Property

    ''' <summary>
    ''' DirectoryServer, DirectoryUser and DirectoryPassword are Shared-backed and must be set
    ''' before DiscoverDomain, which reads them through a brand-new instance.
    ''' </summary>
    Property DirectoryServer() As String
        Get
            Return _DirectoryServer
        End Get

        Set(ByVal Value As String)
            _DirectoryServer = Value
        End Set
    End Property

    Property DirectoryUser() As String
        Get
            Return _DirectoryUser
        End Get

        Set(ByVal Value As String)
            _DirectoryUser = Value
        End Set
    End Property

    Property DirectoryPassword() As String
        Get
            Return _DirectoryPassword
        End Get

        Set(ByVal Value As String)
            _DirectoryPassword = Value
        End Set
    End Property

    '''
    ''' <summary>
    ''' This function have three Arguments 
    ''' </summary>
    ''' <param name="domainName">Active directory domain name</param>
    ''' <param name="Username">Active directory User name</param>
    ''' <param name="Password">Active directory User password</param>
    Public Function ValidateDomainLogin(ByVal domainName As String, ByVal Username As String, ByVal Password As String) As Boolean
        ' Constructing the DirectoryEntry does not contact the directory; the path and credentials
        ' are only tested when the search below binds.
        Dim ldapPath As String = StringTable.ᢙᙃ & domainName
        Dim dirEntry As DirectoryEntry = New DirectoryEntry(ldapPath, Username, Password)
        If dirEntry Is Nothing Then
            dirEntry.Dispose()
            Return False
        End If
        Dim dirSearcher As DirectorySearcher
        dirSearcher = New DirectorySearcher(dirEntry)
        dirSearcher.Filter = StringTable.ᢞᙃ

        Try
            ' FindOne forces the bind with the given user and password. Its result is discarded,
            ' so a search that finds nothing still ends in True; only whether the bind and search
            ' throw matters.
            dirSearcher.FindOne()

        Catch oEx As Exception
            ' Only an exception whose message text is exactly "Access is denied." is passed on to
            ' the caller; any other exception becomes a False result.
            If oEx.Message.ToString = "Access is denied." Then
                Throw oEx
            Else
                dirEntry.Dispose()
                Return False
            End If
        Finally
            ' The Finally block runs on the rethrow and on the Return False path too, so the
            ' searcher and entry are released however the search ends.
            dirSearcher.Dispose()
            dirEntry.Dispose()
        End Try

        ' Reached only when FindOne returned without throwing.
        Return True
    End Function

    '''
    ''' <summary>
    ''' This function have three arguments and returns true.
    ''' </summary>
    ''' <param name="datasourcename">Database Name</param>
    ''' <param name="dbusername">Database Username</param>
    ''' <param name="dbpassword">Database Password</param>
    Public Function BuildConnectionString(ByVal datasourcename As String, ByVal dbusername As String, ByVal dbpassword As String) As Boolean

        ' Values are joined as given, with no quoting. Example: "srv", "app" and "pw" give "Data
        ' Source=srv;User ID=app;Password=pw". Anything not named here is left to SqlConnection
        ' defaults.
        ConnectionString = "Data Source=" & datasourcename & ";User ID=" & dbusername & ";Password=" & dbpassword
        ' Always True; the return value carries no success information.
        Return True

    End Function

    '''
    ''' <summary>
    ''' This function  returns an arry lisr
    ''' </summary>
    ''' <param name="strQuery">Connection Query</param>
    Public Function LoadDataSourceNames(ByVal strQuery As String, ByVal dbindex As Integer) As ArrayList
        ' dbindex 0 lists SQL Server tables, 1 lists INI files in a folder, 2 lists FoxPro tables
        ' and 3 lists Access tables. Any other value returns an empty list. On an exception the
        ' message is logged and whatever was collected so far is returned.
        Dim arAry As New ArrayList
        Try
            ' strQuery must yield a TABLE_NAME column; each row adds that value after the
            ' "-Select-" entry.
            If dbindex = 0 Then
                Dim drarray As SqlDataReader
                Using connection As SqlConnection = New SqlConnection(ConnectionString), _
                    command As SqlCommand = New SqlCommand(strQuery, connection)
                    ' command.Connection is the same object as connection, so the Using block
                    ' closes what is opened here.
                    command.Connection.Open()
                    drarray = command.ExecuteReader
                    arAry.Clear()
                    ' The "-Select-" placeholder goes first in every branch, so a successful
                    ' result always has the prompt at index 0 and real names from index 1.
                    arAry.Add("-Select-")
                    While drarray.Read()
                        arAry.Add(drarray("TABLE_NAME").ToString)
                    End While
                    ' The reader is closed inside the Using block, before the connection it reads
                    ' from is disposed.
                    drarray.Close()
                End Using
            End If


            If dbindex = 2 Then
                ' OdbcRegistry.SourcePath is read as the FoxPro source each time this runs.
                Dim strConstr As String = "Driver=Microsoft Visual FoxPro Driver;SourceDB=" & OdbcRegistry.SourcePath
                Using ODCcon As OdbcConnection = New OdbcConnection(strConstr)
                    ODCcon.Open()
                    Dim dtTables As New DataTable
                    ' GetSchema("Tables") returns one row per schema object with TABLE_NAME and
                    ' TABLE_TYPE columns; the loop keeps only rows whose type is "table" in any
                    ' letter case.
                    dtTables = ODCcon.GetSchema("Tables")
                    arAry.Clear()
                    arAry.Add("-Select-")
                    Dim intC As Integer = 0
                    For intC = 0 To dtTables.Rows.Count - 1
                        If dtTables.Rows.Item(intC).Item("TABLE_TYPE").ToString.ToLower = "table" Then
                            arAry.Add(dtTables.Rows.Item(intC).Item("TABLE_NAME").ToString)
                        End If
                    Next
                End Using
            End If

            If dbindex = 3 Then

                ' OdbcRegistry.SourcePath is read as the Access file path each time this runs.
                Dim strConstr As String = "Driver=Microsoft Access Driver (*.mdb);DBQ=" & OdbcRegistry.SourcePath
                Using MSAcon As OdbcConnection = New OdbcConnection(strConstr)
                    Using objOleCmd As New OdbcCommand
                        MSAcon.Open()
                        Dim dtTables As New DataTable
                        ' The restriction array is Nothing, so every schema object is listed,
                        ' system ones included.
                        dtTables = MSAcon.GetSchema("Tables", Nothing)
                        arAry.Clear()
                        arAry.Add("-Select-")
                        Dim intC As Integer = 0
                        For intC = 0 To dtTables.Rows.Count - 1
                            ' Every row not named "msysaces" (in any case) is added, whatever its
                            ' type.
                            If dtTables.Rows.Item(intC).Item("TABLE_NAME").ToString.ToLower <> "msysaces" Then
                                ' The lowercase column name still resolves, because DataRow lookup
                                ' by name falls back to a case-insensitive match.
                                arAry.Add(dtTables.Rows.Item(intC).Item("table_name").ToString)
                            End If
                            ' A "sys" row whose name contains an apostrophe is added a second time
                            ' with the apostrophes removed. For example, a system table named a'b
                            ' yields both a'b and ab in the list.
                            If dtTables.Rows.Item(intC).Item("TABLE_TYPE").ToString.ToLower = "sys" Then
                                If dtTables.Rows.Item(intC).Item("TABLE_NAME").ToString.Contains("'") Then
                                    arAry.Add(dtTables.Rows.Item(intC).Item("TABLE_NAME").ToString.Replace("'", ""))
                                End If
                            End If
                        Next
                    End Using
                End Using
            End If

            If dbindex = 1 Then
                ' The folder comes from OdbcRegistry.SourcePath. If it is missing or Nothing,
                ' GetFiles throws and the list is returned empty.
                Dim folderPath As String = OdbcRegistry.SourcePath
                Dim lowerCaseFiles As String() = IO.Directory.GetFiles(folderPath, "*.ini")
                ' A file the first search found (where names ignore case) is not taken twice.
                Dim upperCaseFiles As String() = IO.Directory.GetFiles(folderPath, "*.INI").Except(lowerCaseFiles).ToArray()
                ' The size is the sum of both lengths, because the bound given is the last index.
                ' Example: 3 and 1 files give New String(3), four slots; 0 and 0 give New
                ' String(-1), an empty array, so only "-Select-" is returned.
                Dim fileAll As String() = New String(lowerCaseFiles.Length + upperCaseFiles.Length - 1) {}
                If lowerCaseFiles.Length <> 0 Then
                    Array.Copy(lowerCaseFiles, fileAll, lowerCaseFiles.Length)
                End If
                If upperCaseFiles.Length <> 0 Then
                    ' The second set starts right after the first, at index lowerCaseFiles.Length.
                    Array.Copy(upperCaseFiles, 0, fileAll, lowerCaseFiles.Length, upperCaseFiles.Length)
                End If
                ' This branch has no Clear, unlike the others; the list is still empty here
                ' because dbindex can match only one branch.
                arAry.Add("-Select-")
                For Each sCont As String In fileAll
                    ' Only the last backslash-separated segment is kept, so "C:\cfg\app.ini" is
                    ' listed as "app.ini", extension included.
                    Dim Arrsplit() As String = sCont.Split(New Char() {"\"c})
                    arAry.Add(Arrsplit(Arrsplit.Length - 1))
                Next
            End If
        Catch ex As Exception
            Dim ErrorLogtxt As New ErrorLogger
            ErrorLogtxt.AppendLogLine(LogFilePath, ex.Message.ToString())
        End Try
        Return arAry
    End Function

    ''' <summary>
    ''' This function returns an array list of the data.
    ''' </summary>
    ''' <remarks>Database Fields</remarks>
    Friend Function GetSupportedFields() As ArrayList
        ' A new list is built on each call, so a caller may change it freely. The 54 entries are
        ' StringTable values in the order written, and none is checked or filtered.
        Dim DBfield As New ArrayList
        DBfield.Add(StringTable.ᣠᙃ)
        DBfield.Add(StringTable.ᣢᙃ)
        DBfield.Add(StringTable.ᣤᙃ)
        DBfield.Add(StringTable.ᣦᙃ)
        DBfield.Add(StringTable.ᣨᙃ)
        DBfield.Add(StringTable.ᣪᙃ)
        DBfield.Add(StringTable.ᣬᙃ)
        DBfield.Add(StringTable.ᣮᙃ)
        DBfield.Add(StringTable.ᣰᙃ)
        DBfield.Add(StringTable.ᣲᙃ)
        DBfield.Add(StringTable.ᤂᙃ)
        DBfield.Add(StringTable.ᤄᙃ)
        DBfield.Add(StringTable.ᤆᙃ)
        DBfield.Add(StringTable.ᤈᙃ)
        DBfield.Add(StringTable.ᤊᙃ)
        DBfield.Add(StringTable.ᤘᙃ)
        DBfield.Add(StringTable.ᤎᙃ)
        DBfield.Add(StringTable.rf)
        DBfield.Add(StringTable.ᤒᙃ)
        DBfield.Add(StringTable.ᤔᙃ)
        DBfield.Add(StringTable.ᤖᙃ)
        DBfield.Add(StringTable.ᤀᙃ)
        DBfield.Add(StringTable.ᤚᙃ)
        DBfield.Add(StringTable.ᤙᙃ)
        DBfield.Add(StringTable.ᤞᙃ)
        DBfield.Add(StringTable.rj)
        DBfield.Add(StringTable.rl)
        DBfield.Add(StringTable.rn)
        DBfield.Add(StringTable.rp)
        DBfield.Add(StringTable.rr)
        DBfield.Add(StringTable.rt)
        DBfield.Add(StringTable.rv)
        DBfield.Add(StringTable.rx)
        DBfield.Add(StringTable.rz)
        DBfield.Add(StringTable.sb)
        DBfield.Add(StringTable.sd)
        DBfield.Add(StringTable.sf)
        DBfield.Add(StringTable.sh)
        DBfield.Add(StringTable.sj)
        DBfield.Add(StringTable.sl)
        DBfield.Add(StringTable.ᥘᙃ)
        DBfield.Add(StringTable.so)
        DBfield.Add(StringTable.sp)
        DBfield.Add(StringTable.ᥒᙃ)
        DBfield.Add(StringTable.ᥔᙃ)
        DBfield.Add(StringTable.ᥖᙃ)
        DBfield.Add(StringTable.sq)
        DBfield.Add(StringTable.ᥚᙃ)
        DBfield.Add(StringTable.ᥙᙃ)
        DBfield.Add(StringTable.ᥞᙃ)
        DBfield.Add(StringTable.ᥠᙃ)
        DBfield.Add(StringTable.ᥢᙃ)
        DBfield.Add(StringTable.ᥤᙃ)
        DBfield.Add(StringTable.ᥦᙃ)
        Return DBfield
    End Function

    Friend Function GetFieldOptions() As ArrayList
        ' Same pattern as GetSupportedFields, with 55 entries: an empty string at index 0,
        ' StringTable values, and the literal "l" at index 21.
        Dim DBfield As New ArrayList
        DBfield.Add("")
        DBfield.Add(StringTable.ᥨᙃ)
        DBfield.Add(StringTable.ᥪᙃ)
        DBfield.Add(StringTable.ᥬᙃ)
        DBfield.Add(StringTable.ss)
        DBfield.Add(StringTable.ᥰᙃ)
        DBfield.Add(StringTable.ᥲᙃ)
        DBfield.Add(StringTable.ᙂᙄ)
        DBfield.Add(StringTable.ᙄᙄ)
        DBfield.Add(StringTable.ᙆᙄ)
        DBfield.Add(StringTable.ᙈᙄ)
        DBfield.Add(StringTable.ᙊᙄ)
        DBfield.Add(StringTable.ᙘᙄ)
        DBfield.Add(StringTable.ᙎᙄ)
        DBfield.Add(StringTable.ᙾᙄ)
        DBfield.Add(StringTable.ᙒᙄ)
        DBfield.Add(StringTable.ᙔᙄ)
        DBfield.Add(StringTable.ᙖᙄ)
        DBfield.Add(StringTable.ᙀᙄ)
        DBfield.Add(StringTable.ᙚᙄ)
        DBfield.Add(StringTable.ᙙᙄ)
        DBfield.Add("l")
        DBfield.Add(StringTable.ᙞᙄ)
        DBfield.Add(StringTable.ᙠᙄ)
        DBfield.Add(StringTable.ᙢᙄ)
        DBfield.Add(StringTable.ᙤᙄ)
        DBfield.Add(StringTable.ᙦᙄ)
        DBfield.Add(StringTable.ᙨᙄ)
        DBfield.Add(StringTable.ᙪᙄ)
        DBfield.Add(StringTable.ᙬᙄ)
        DBfield.Add(StringTable.su)
        DBfield.Add(StringTable.ᙰᙄ)
        DBfield.Add(StringTable.ᙲᙄ)
        DBfield.Add(StringTable.ᝂᙄ)
        DBfield.Add(StringTable.ᝄᙄ)
        DBfield.Add(StringTable.ᝆᙄ)
        DBfield.Add(StringTable.ᝈᙄ)
        DBfield.Add(StringTable.ᝊᙄ)
        DBfield.Add(StringTable.sw)
        DBfield.Add(StringTable.ᝎᙄ)
        DBfield.Add(StringTable.sx)
        DBfield.Add(StringTable.sz)
        DBfield.Add(StringTable.tb)
        DBfield.Add(StringTable.td)
        DBfield.Add(StringTable.ᝀᙄ)
        DBfield.Add(StringTable.tg)
        DBfield.Add(StringTable.ti)
        DBfield.Add(StringTable.tk)
        DBfield.Add(StringTable.ᝠᙄ)
        DBfield.Add(StringTable.ᝢᙄ)
        DBfield.Add(StringTable.ᝤᙄ)
        DBfield.Add(StringTable.ᝦᙄ)
        DBfield.Add(StringTable.ᝨᙄ)
        DBfield.Add(StringTable.ᝪᙄ)
        DBfield.Add(StringTable.ᝬᙄ)
        Return DBfield
    End Function

    ''' <summary>
    ''' This procedure is used for searching the user details in the active directory.
    ''' </summary>
    Public Sub DiscoverDomain()
        ' Only the first user found is read. If no user is found, DiscoveredDomain and
        ' OdbcRegistry.DomainSuffix keep their earlier values.
        Dim ldapPath As String
        Dim objAD As DataSourceService
        Dim domainSuffix As String
        Dim deSearchRoot As DirectoryEntry
        Dim found As SearchResultCollection = Nothing
        Try

            ' A fresh instance still sees the Shared directory server, user and password, so
            ' whatever was last set on any instance is used here.
            objAD = New DataSourceService
            ' As with the path in ValidateDomainLogin, this is a StringTable prefix followed by a
            ' name, here the directory server.
            ldapPath = StringTable.ᝮᙄ & objAD.DirectoryServer
            deSearchRoot = New DirectoryEntry(ldapPath, objAD.DirectoryUser, objAD.DirectoryPassword)
            Dim dsSearcher As DirectorySearcher = New DirectorySearcher(deSearchRoot)
            dsSearcher.Filter = ("(&(objectClass=user))")
            found = dsSearcher.FindAll
            For Each oEntry As SearchResult In found
                Dim deTemp As DirectoryEntry = oEntry.GetDirectoryEntry
                ' The property named by StringTable.[to] may hold several values. Each one
                ' overwrites DiscoveredDomain, so the last one enumerated is kept, and a property
                ' with no value leaves it unchanged.
                For Each obj As Object In deTemp.Properties(StringTable.[to])
                    DiscoveredDomain = obj.ToString
                Next
                Dim strDN As String = deTemp.Path
                ' The first "DC=" in the path marks the start. If there is none, Substring throws
                ' and the error is logged.
                Dim indx As Integer = strDN.IndexOf("DC=")
                ' Example: a path ending in ",OU=Staff,DC=example,DC=com" gives
                ' "DC=example,DC=com". Removing "DC=" leaves "example,com", and turning commas
                ' into dots gives "example.com".
                domainSuffix = strDN.Substring(indx).Replace("DC=", "").Replace(","c, "."c)
                OdbcRegistry.DomainSuffix = domainSuffix
                deTemp.Dispose()
                Exit For
            Next
        Catch ex As Exception
            Dim ErrorLogtxt As New ErrorLogger
            ErrorLogtxt.AppendLogLine(LogFilePath, ex.Message.ToString())
        Finally
            ' The collection is disposed whether the loop finished, exited early or threw; it
            ' stays Nothing if FindAll was never reached.
            If found IsNot Nothing Then found.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first value of the named property as text, or String.Empty when the result has
    ''' no such property; further values are ignored. It is Shared, so no instance or settings are
    ''' needed.
    ''' </summary>
    Public Shared Function GetPropertyValue(ByVal searchResult As SearchResult, ByVal PropertyName As String) As String
        If (searchResult.Properties.Contains(PropertyName)) Then
            Return searchResult.Properties(PropertyName)(0).ToString()
        End If
        Return String.Empty
    End Function

End Class
