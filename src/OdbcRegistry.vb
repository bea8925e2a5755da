' Reads ODBC data source definitions from the current user's registry hive and turns each one into
' an OdbcDsnInfo. GetUserDataSources lists the DSN names stored as value names under one key, and
' GetDataSource opens each DSN's own subkey, reads its values and hands them to
' CreateFromElements. OpenKeyPath walks every key path one subkey at a time. As a side effect,
' GetDataSource also fills the shared DataTable and name list on OdbcRegistry, which grow with
' every call.
Imports Microsoft.Win32

''' <summary>
''' Holds one data source's name, its driver name from the sources list, and the description, server
''' and driver values read from its own subkey, all as public fields with matching getters.
''' </summary>
Public Class OdbcDsnInfo

    Public Sub New(ByVal dsnName As String, ByVal dsnDriverName As String, ByVal description As String, ByVal server As String, ByVal driver As String)
        Me.DsnName = dsnName
        Me.DriverName = dsnDriverName
        Me.Description = description
        Me.Server = server
        Me.Driver = driver
    End Sub

    ''' <summary>
    ''' Walks the two arrays in parallel by position, so the values array must be at least as long
    ''' as the names array. Returns Nothing if either array is Nothing. Names that match no case are
    ''' ignored. When a case matches more than once, the later entry overwrites the earlier one.
    ''' </summary>
    Public Shared Function CreateFromElements(ByVal dsnName As String, ByVal dsnDriverName As String, ByVal dsnElements As String(), ByVal dsnElmVals As String()) As OdbcDsnInfo
        Dim result As OdbcDsnInfo = Nothing
        If Not dsnElements Is Nothing AndAlso Not dsnElmVals Is Nothing Then
            Dim i As Integer = 0
            Dim descriptionValue As String = Nothing
            Dim serverValue As String = Nothing
            Dim driverValue As String = Nothing
            Dim elementKey As String

            For Each element As String In dsnElements
                ' Lower-casing makes the match case-insensitive, but only against StringTable
                ' constants that are themselves lower case.
                elementKey = element.ToLower

                Select Case elementKey

                    Case StringTable.xg
                        descriptionValue = dsnElmVals(i)
                    Case StringTable.xi
                        serverValue = dsnElmVals(i)
                    ' Both driver cases fill driverValue, so whichever name comes later in the
                    ' array wins. For example, with matching names at positions 0 and 2, the value
                    ' at position 2 is kept.
                    Case StringTable.xk

                        driverValue = dsnElmVals(i)

                    Case StringTable.xm
                        driverValue = dsnElmVals(i)
                End Select
                ' The index advances for every name, matched or not, which keeps each name aligned
                ' with its value.
                i += 1

            Next

            result = New OdbcDsnInfo(dsnName, dsnDriverName, descriptionValue, serverValue, driverValue)

        End If

        Return result


    End Function

    Public Function GetDsnName() As String
        Return DsnName
    End Function

    Public Function GetDriverName() As String
        Return DriverName
    End Function

    Public Function GetDescription() As String
        Return Description
    End Function

    Public Function GetServer() As String
        Return Server
    End Function

    Public Function GetDriver() As String
        Return Driver
    End Function

    ''' <summary>
    ''' The default label is the DSN name. Overriding this lets a subclass show something else
    ''' without changing the stored fields.
    ''' </summary>
    Public Overridable Function GetDisplayName() As String
        Return GetDsnName()
    End Function

    Public DsnName As String = Nothing
    Public DriverName As String = Nothing
    Public Description As String = Nothing
    Public Server As String = Nothing
    Public Driver As String = Nothing
    Public Shared MessageCaption As String = StringTable.xo
End Class

Public Class OdbcRegistry
    Private Const OdbcRootPath As String = "SOFTWARE\ODBC\"
    Private Const OdbcIniPath As String = "SOFTWARE\ODBC\ODBC.INI\"
    Private Const OdbcDataSourcesPath As String = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources\"
    Private Const OdbcInstIniPath As String = "SOFTWARE\ODBC\ODBCINST.INI\"
    Private Const OdbcDriversPath As String = "SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers\"
    ''' <summary>
    ''' Created on the first GetDataSource call and appended to on every later one.
    ''' </summary>
    Public Shared DataSourceNames As System.Collections.ArrayList
    Public Shared DataSourceTable As DataTable
    Public Shared SourceName As String
    Public Shared SourcePath As String
    Public Shared DomainSuffix As String
    ''' <summary>
    ''' Guards the one-time creation of DataSourceNames and DataSourceTable in GetDataSource.
    ''' </summary>
    Public Shared TableInitialized As Boolean

    ''' <summary>
    ''' Private, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function GetUserDataSources() As OdbcDsnInfo()
        Return GetDataSources(Registry.CurrentUser)
    End Function

    Public Shared Function GetUserDataSource(ByVal dsnName As String) As OdbcDsnInfo
        Return GetDataSource(Registry.CurrentUser, dsnName)
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty array, when the root key is Nothing, when the sources key
    ''' cannot be opened or when no DSN yields an OdbcDsnInfo. Callers must check for Nothing.
    ''' </summary>
    Private Shared Function GetDataSources(ByVal rootKey As RegistryKey) As OdbcDsnInfo()

        Dim sourceList As New System.Collections.ArrayList
        Dim sources As OdbcDsnInfo() = Nothing

        If (rootKey Is Nothing) Then
            Return Nothing
        End If
        Dim sourcesKey As RegistryKey = OpenKeyPath(rootKey, StringTable.ᡮᙄ, False)
        If Not sourcesKey Is Nothing Then
            Dim sourceNames As String() = sourcesKey.GetValueNames()
            If Not sourceNames Is Nothing Then
                Dim sourceInfo As OdbcDsnInfo
                For Each sourceName As String In sourceNames

                    sourceInfo = GetDataSource(rootKey, sourceName)
                    If Not sourceInfo Is Nothing Then
                        sourceList.Add(sourceInfo)
                    End If
                Next

                If (sourceList.Count > 0) Then
                    ' VB arrays are declared by upper bound. Three collected entries give New
                    ' OdbcDsnInfo(2), which holds three elements.
                    sources = New OdbcDsnInfo(sourceList.Count - 1) {}
                    sourceList.CopyTo(sources, 0)
                End If

            End If
            sourcesKey.Close()
        End If

        Return sources
    End Function

    Private Shared Function GetDataSource(ByVal rootKey As RegistryKey, ByVal dsnName As String) As OdbcDsnInfo

        Dim valueIndex As Integer = 0
        Dim driverName As String = Nothing
        Dim sourcesKey As RegistryKey = Nothing
        Dim dsnKey As RegistryKey = Nothing
        Dim valueNames As String() = Nothing
        Dim values As String() = Nothing
        Dim dsnInfo As OdbcDsnInfo = Nothing

        ' The table and its three columns are built only once per process. Later calls reuse them,
        ' so rows from every call accumulate.
        If Not (TableInitialized) Then
            DataSourceNames = New System.Collections.ArrayList
            DataSourceTable = New DataTable(StringTable.ᡰᙄ)

            Dim nameColumn As New DataColumn
            nameColumn.DataType = System.Type.GetType(StringTable.ᡲᙄ)
            nameColumn.ColumnName = StringTable.ᢂᙄ
            DataSourceTable.Columns.Add(nameColumn)

            Dim valueColumn As New DataColumn
            valueColumn.DataType = System.Type.GetType(StringTable.ᢄᙄ)
            valueColumn.ColumnName = StringTable.wr
            DataSourceTable.Columns.Add(valueColumn)

            Dim driverColumn As New DataColumn
            driverColumn.DataType = System.Type.GetType(StringTable.ᢈᙄ)
            driverColumn.ColumnName = StringTable.ᢊᙄ
            DataSourceTable.Columns.Add(driverColumn)

            TableInitialized = True
        End If


        sourcesKey = OpenKeyPath(rootKey, StringTable.ᢘᙄ, False)
        If Not sourcesKey Is Nothing Then

            ' Passing String.Empty as the default means a missing DSN name gives an empty string
            ' rather than Nothing. If the sources key cannot be opened, driverName stays Nothing.
            driverName = sourcesKey.GetValue(dsnName, String.Empty).ToString
            sourcesKey.Close()

        End If

        ' The DSN name is appended to the path as is. Any separator inside it is treated by
        ' OpenKeyPath as a further key level.
        dsnKey = OpenKeyPath(rootKey, StringTable.ᢎᙄ + dsnName, False)
        If Not dsnKey Is Nothing Then
            valueNames = dsnKey.GetValueNames()
            ' Sizes values to match valueNames. If the key has no values, ReDim to -1 produces an
            ' empty array and the loop does nothing.
            ReDim values(valueNames.Length - 1)

            Dim sourceName As String = dsnName
            Dim sourceValue As String = ""

            ' The loop stops at the first of two special value names. Entries after that point
            ' stay Nothing, and sourceValue stays empty if the first special name is never found.
            For Each valueName As String In valueNames
                values(valueIndex) = dsnKey.GetValue(valueName).ToString
                If (valueName = StringTable.ᢾᙄ) Then
                    sourceValue = values(valueIndex)
                    Exit For
                ElseIf (valueName = StringTable.ᢒᙄ) Then
                    Dim otherValue As String = values(valueIndex)
                    Exit For
                End If
                valueIndex += 1
            Next

            ' Each of the three blocks needs a particular driver name together with a particular
            ' DatabaseIndex. Because DatabaseIndex holds one value at a time, a call adds at most
            ' one row.
            If (driverName = StringTable.ᢔᙄ) AndAlso (DataSourceService.DatabaseIndex = 3) Then
                Dim firstRow As DataRow = DataSourceTable.NewRow()
                firstRow(StringTable.ᢖᙄ) = sourceName
                firstRow(StringTable.ᢀᙄ) = sourceValue
                firstRow(StringTable.ᢚᙄ) = driverName
                DataSourceTable.Rows.Add(firstRow)
                firstRow = Nothing
            End If

            If (driverName = StringTable.ᢙᙄ) AndAlso (DataSourceService.DatabaseIndex = 2) Then
                Dim secondRow As DataRow = DataSourceTable.NewRow()
                secondRow(StringTable.ᢞᙄ) = sourceName
                secondRow(StringTable.ᢠᙄ) = sourceValue
                secondRow(StringTable.ᢢᙄ) = driverName
                DataSourceTable.Rows.Add(secondRow)
                secondRow = Nothing
            End If

            If (driverName = StringTable.ᢤᙄ) AndAlso (DataSourceService.DatabaseIndex = 1) Then
                Dim thirdRow As DataRow = DataSourceTable.NewRow()
                thirdRow(StringTable.ᢦᙄ) = sourceName
                thirdRow(StringTable.ᢨᙄ) = sourceValue
                thirdRow(StringTable.ᢪᙄ) = driverName
                DataSourceTable.Rows.Add(thirdRow)
                thirdRow = Nothing
            End If

            ' Every DSN whose subkey opens adds its sourceValue here, whatever its driver. The
            ' added value may be an empty string.
            If Not DataSourceNames Is Nothing Then
                DataSourceNames.Add(sourceValue)
            End If


            ' valueNames is passed whole, but values is filled only up to the point where the loop
            ' stopped. Names past that point pair with Nothing.
            dsnInfo = OdbcDsnInfo.CreateFromElements(dsnName, driverName, valueNames, values)
            dsnKey.Close()

        End If


        Return dsnInfo

    End Function

    ''' <summary>
    ''' Returns baseKey itself when the path is Nothing, and Nothing as soon as any segment is
    ''' missing. Empty segments are skipped, so leading, trailing or doubled separators have no
    ''' effect. For a path made of A, separator, B, separator, the loop opens A, then opens B and
    ''' closes A, skips the final empty segment and returns B.
    ''' </summary>
    Public Shared Function OpenKeyPath(ByVal baseKey As RegistryKey, ByVal complexKeyStr As String, ByVal writable As Boolean) As RegistryKey
        Dim startIndex As Integer = 0
        Dim separatorIndex As Integer = 0
        Dim segment As String = complexKeyStr
        Dim currentKey As RegistryKey = Nothing
        currentKey = baseKey
        If (baseKey Is Nothing) Then
            Return Nothing
        End If
        If (complexKeyStr Is Nothing) Then
            Return currentKey
        End If

        Do
            separatorIndex = complexKeyStr.IndexOf(StringTable.wv, startIndex)
            If (separatorIndex <> -1) Then
                segment = complexKeyStr.Substring(startIndex, separatorIndex - startIndex)
                ' Moving startIndex past the separator makes the next IndexOf search begin at the
                ' following segment.
                startIndex = separatorIndex + 1
            Else
                ' The last segment is taken when no separator remains, and the -1 result also ends
                ' the loop.
                segment = complexKeyStr.Substring(startIndex)
            End If
            If Not (segment.Equals(String.Empty)) Then
                ' Each opened key replaces the current one, which is closed unless it is baseKey,
                ' and writable applies to every segment.
                Dim parentKey As RegistryKey = currentKey
                currentKey = currentKey.OpenSubKey(segment, writable)
                If parentKey IsNot baseKey Then parentKey.Close()
                If currentKey Is Nothing Then
                    Return Nothing
                End If
            End If
        Loop While (separatorIndex <> -1)
        Return currentKey
    End Function


End Class
