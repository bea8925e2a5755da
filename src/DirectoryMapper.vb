Imports System.DirectoryServices

''' <summary>
''' Writes database rows into directory user entries. The column names chosen for each mapping key
''' are kept in Shared fields. A value set through any instance is therefore seen by every instance,
''' including the fresh DirectoryMapper created for each search result. The mapping is process-wide
''' and is not isolated between callers.
''' </summary>
Public Class DirectoryMapper
    ''' <summary>
    ''' These shared fields back the SourceColumnNN properties. Each one holds a column name that
    ''' the update routines pass to the data reader's indexer to fetch that row's value.
    ''' </summary>
    Public Shared SourceColumn00Value As String
    ''' <summary>
    ''' Each SourceColumnNNValue field starts as Nothing and holds a column name only once
    ''' SetCmbSelecteItem, the matching property or other code writes it. Being Public Shared, it
    ''' can also be assigned directly, without going through either of them.
    ''' </summary>
    Public Shared SourceColumn01Value As String
    Public Shared SourceColumn02Value As String
    Public Shared SourceColumn03Value As String
    Public Shared SourceColumn04Value As String
    Public Shared SourceColumn05Value As String
    Public Shared SourceColumn06Value As String
    Public Shared SourceColumn07Value As String
    Public Shared SourceColumn08Value As String
    Public Shared SourceColumn09Value As String
    Public Shared SourceColumn10Value As String
    Public Shared SourceColumn11Value As String
    Public Shared SourceColumn12Value As String
    Public Shared SourceColumn13Value As String
    Public Shared SourceColumn14Value As String
    Public Shared SourceColumn15Value As String
    Public Shared SourceColumn16Value As String
    Public Shared SourceColumn17Value As String
    Public Shared SourceColumn18Value As String
    Public Shared SourceColumn19Value As String
    ''' <summary>
    ''' Nothing links one index to another, so the same column name may be stored under several
    ''' fields. A single row value then feeds several directory attributes.
    ''' </summary>
    Public Shared SourceColumn20Value As String
    Public Shared SourceColumn21Value As String
    Public Shared SourceColumn22Value As String
    Public Shared SourceColumn23Value As String
    Public Shared SourceColumn24Value As String
    Public Shared SourceColumn25Value As String
    Public Shared SourceColumn26Value As String
    Public Shared SourceColumn27Value As String
    Public Shared SourceColumn28Value As String
    Public Shared SourceColumn29Value As String
    Public Shared SourceColumn30Value As String
    Public Shared SourceColumn31Value As String
    Public Shared SourceColumn32Value As String
    Public Shared SourceColumn33Value As String
    Public Shared SourceColumn34Value As String
    Public Shared SourceColumn35Value As String
    Public Shared SourceColumn36Value As String
    Public Shared SourceColumn37Value As String
    Public Shared SourceColumn38Value As String
    Public Shared SourceColumn39Value As String
    Public Shared SourceColumn40Value As String
    Public Shared SourceColumn41Value As String
    Public Shared SourceColumn42Value As String
    Public Shared SourceColumn43Value As String
    Public Shared SourceColumn44Value As String
    Public Shared SourceColumn45Value As String
    Public Shared SourceColumn46Value As String
    Public Shared SourceColumn47Value As String
    Public Shared SourceColumn48Value As String
    ''' <summary>
    ''' The column named here is the one read as an expiry date. The SQL routine casts its value
    ''' straight to DateTime, while the ODBC routine parses its text with Convert.ToDateTime.
    ''' </summary>
    Public Shared SourceColumn49Value As String
    Public Shared SourceColumn50Value As String
    Public Shared SourceColumn51Value As String
    Public Shared SourceColumn52Value As String
    Public Shared SourceColumn53Value As String
    Public Shared SourceColumn54Value As String
    ''' <summary>
    ''' The column named here must hold "1" or "0" whenever the matching flag key is listed in
    ''' MappingKeys. Any other text makes the update throw for every entry that this row reaches.
    ''' </summary>
    Public Shared SourceColumn55Value As String

#Region "add duplicate for AD "

    ''' <summary>
    ''' Records the column picked for one combo box. cmbName is compared with the ComboKey entries
    ''' by exact, case-sensitive equality. A name that matches none of them is ignored without
    ''' error. A second call for the same combo replaces the earlier choice.
    ''' </summary>
    Public Sub SetCmbSelecteItem(ByVal cmbName As String, ByVal selecItem As String)
        ' String Case matching follows the module's Option Compare setting. Under the default
        ' binary setting this is the ordinal, case-sensitive comparison described above.
        Select Case cmbName
            ' Case clauses are tried from top to bottom and the first equal ComboKey wins. If two
            ' ComboKey constants held the same text, only the earlier SourceColumn would ever
            ' receive a value.
            Case StringTable.ComboKey00
                ' This must run before either update routine handles a row, because those routines
                ' read the column names afresh from the Shared fields for every directory entry
                ' they touch.
                SourceColumn00 = selecItem
            Case StringTable.ComboKey01
                SourceColumn01 = selecItem
            Case StringTable.ComboKey02
                SourceColumn02 = selecItem
            Case StringTable.ComboKey03
                SourceColumn03 = selecItem
            Case StringTable.ComboKey04
                SourceColumn04 = selecItem
            Case StringTable.ComboKey05
                SourceColumn05 = selecItem
            Case StringTable.ComboKey06
                SourceColumn06 = selecItem
            Case StringTable.ComboKey07
                SourceColumn07 = selecItem
            Case StringTable.ComboKey08
                SourceColumn08 = selecItem
            Case StringTable.ComboKey09
                ' SourceColumn09 follows the plain clear-or-set rule in both update routines: a
                ' blank value removes the attribute, and any other value is stored trimmed.
                SourceColumn09 = selecItem
            Case StringTable.ComboKey10
                SourceColumn10 = selecItem
            Case StringTable.ComboKey11
                SourceColumn11 = selecItem
            Case StringTable.ComboKey12
                SourceColumn12 = selecItem
            Case StringTable.ComboKey13
                SourceColumn13 = selecItem
            Case StringTable.ComboKey14
                SourceColumn14 = selecItem
            Case StringTable.ComboKey15
                SourceColumn15 = selecItem
            Case StringTable.ComboKey16
                SourceColumn16 = selecItem
            Case StringTable.ComboKey17
                SourceColumn17 = selecItem
            Case StringTable.ComboKey18
                SourceColumn18 = selecItem
            Case StringTable.ComboKey19
                ' The column stored for ComboKey19 is written by both update routines to the
                ' attribute named "l". That name is given literally, not taken from StringTable.
                SourceColumn19 = selecItem
            Case StringTable.ComboKey20
                SourceColumn20 = selecItem
            Case StringTable.ComboKey21
                SourceColumn21 = selecItem
            Case StringTable.ComboKey22
                ' The column stored for ComboKey22 is written to the literal attribute "c" by the
                ' SQL routine. The ODBC routine writes it through OdbcClear22 and OdbcSet22
                ' instead.
                SourceColumn22 = selecItem
            Case StringTable.ComboKey23
                SourceColumn23 = selecItem
            Case StringTable.ComboKey24
                SourceColumn24 = selecItem
            Case StringTable.ComboKey25
                SourceColumn25 = selecItem
            Case StringTable.ComboKey26
                SourceColumn26 = selecItem
            Case StringTable.ComboKey27
                SourceColumn27 = selecItem
            Case StringTable.ComboKey28
                SourceColumn28 = selecItem
            Case StringTable.ComboKey29
                SourceColumn29 = selecItem
            Case StringTable.ComboKey30
                SourceColumn30 = selecItem
            Case StringTable.ComboKey31
                SourceColumn31 = selecItem
            Case StringTable.ComboKey32
                SourceColumn32 = selecItem
            Case StringTable.ComboKey33
                SourceColumn33 = selecItem
            Case StringTable.ComboKey34
                SourceColumn34 = selecItem
            Case StringTable.ComboKey35
                SourceColumn35 = selecItem
            Case StringTable.ComboKey36
                SourceColumn36 = selecItem
            Case StringTable.ComboKey37
                SourceColumn37 = selecItem
            Case StringTable.ComboKey38
                ' SourceColumn38 is read only when the discovered domain passes the SqlDomain38 or
                ' OdbcDomain38 gate. In any other domain, storing a name here has no effect on the
                ' directory.
                SourceColumn38 = selecItem
            Case StringTable.ComboKey39
                ' SourceColumn39 is gated in the same way, against SqlDomain39 or OdbcDomain39.
                SourceColumn39 = selecItem
            Case StringTable.ComboKey40
                SourceColumn40 = selecItem
            Case StringTable.ComboKey41
                SourceColumn41 = selecItem
            Case StringTable.ComboKey42
                SourceColumn42 = selecItem
            Case StringTable.ComboKey43
                SourceColumn43 = selecItem
            Case StringTable.ComboKey44
                SourceColumn44 = selecItem
            Case StringTable.ComboKey45
                SourceColumn45 = selecItem
            Case StringTable.ComboKey46
                SourceColumn46 = selecItem
            Case StringTable.ComboKey47
                SourceColumn47 = selecItem
            Case StringTable.ComboKey48
                ' SourceColumn48 is read by the SQL branch SqlKey48, gated on SqlDomain48. The
                ' ODBC routine reads it under OdbcKey47, gated on OdbcDomain47.
                SourceColumn48 = selecItem
            Case StringTable.ComboKey49
                SourceColumn50 = selecItem
            Case StringTable.ComboKey50
                SourceColumn49 = selecItem
            Case StringTable.ComboKey51
                ' SourceColumn51 is read by SqlKey50 and by OdbcKey49. Both accept only "1" or "0"
                ' and use the value to set or clear bit &H40.
                SourceColumn51 = selecItem
            Case StringTable.ComboKey52
                ' SourceColumn52 is read by SqlKey52 and by OdbcKey51. Both accept only "1" or "0"
                ' and toggle bit &H2.
                SourceColumn52 = selecItem
            Case StringTable.ComboKey53
                ' SourceColumn53 follows the plain clear-or-set rule in both routines, under
                ' SqlKey53 and OdbcKey53.
                SourceColumn53 = selecItem
            Case StringTable.ComboKey54
                SourceColumn54 = selecItem
            Case StringTable.ComboKey55
                ' SourceColumn55 drives bit &H10000 under SqlKey55 and OdbcKey55. Its column must
                ' hold "1" or "0" after trimming.
                SourceColumn55 = selecItem
        End Select
    End Sub

    ''' <summary>
    ''' Updates every directory entry that matches the reader's current row and returns the summary
    ''' of users written. The reader must already be positioned on a row, since this method never
    ''' calls Read. The outer Catch logs every exception, including the validation errors thrown
    ''' below, and ends this row: users committed before it are still listed, because ResultText is
    ''' refreshed after each commit.
    ''' </summary>
    Public Function CreateDuplicatebyDataReader(ByVal dr As SqlClient.SqlDataReader) As String
        ' Cleared on entry, so the returned text describes only this call.
        ResultText = ""
        ' The local summary grows by one prefix, name and suffix piece for each committed entry,
        ' and it is copied into ResultText after each commit. Because it is local, it starts empty
        ' on every call.
        Dim strResult As String = ""
        ' This is declared outside the Try so that Finally can dispose the collection. It stays
        ' Nothing if anything before FindAll throws, and the guard in Finally then skips the
        ' Dispose.
        Dim results As SearchResultCollection = Nothing

        Try
            ' The search root is bound with the credentials from the settings. Entries obtained
            ' from its results are modified through that same connection.
            Dim path As String = StringTable.SqlLdapPrefix + objDataSource.DirectoryServer
            ' Constructing a DirectoryEntry does not contact the server, because binding happens
            ' on first use. A wrong server, user or password therefore surfaces as an exception
            ' from FindAll and is logged by the outer Catch.
            Dim entry As DirectoryEntry = New DirectoryEntry(path, objDataSource.DirectoryUser, objDataSource.DirectoryPassword)
            ' Only the filter is configured below. Scope, paging, size limit and loaded attributes
            ' all keep their DirectorySearcher defaults, so the search runs from the bound root
            ' downwards.
            Dim mySearcher As DirectorySearcher = New DirectorySearcher(entry)
            ' The filter is built left to right in the order KeyAttribute1, KeyAttribute2,
            ' KeyAttribute3. It is finished with a single closing parenthesis after the last
            ' clause.
            Dim sFilter As String = ""
            Dim sfilterOne As String = ""
            Dim sfilterTwo As String = ""

            ' Up to three key clauses are appended, one for each non-empty attribute name in
            ' KeyAttribute1, KeyAttribute2 and KeyAttribute3. Their values come from the columns
            ' named by KeyColumn1, KeyColumn2 and KeyColumn3 respectively. An empty setting
            ' contributes no clause.
            If objDataSource.KeyAttribute1 <> "" Then
                sfilterOne = ""
                ' For the designated match attribute, a directory value may be stored either bare
                ' or followed by "@" and OdbcRegistry.DomainSuffix, so the clause ORs both forms.
                ' For example, a row value abc matches attr=abc@ plus DomainSuffix, or attr=abc.
                If objDataSource.KeyAttribute1 = StringTable.SqlMatchField1 Then
                    ' Row values are escaped before they go into the filter. The attribute names
                    ' taken from the settings are inserted as they are.
                    sfilterOne = EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString)
                    ' The suffix is appended after escaping, so the suffix text enters the filter
                    ' unescaped while the row part is escaped.
                    sfilterOne = sfilterOne + "@" + OdbcRegistry.DomainSuffix
                    ' For a row value a*b this produces "attr=a\2ab@" plus the suffix, then
                    ' "attr=a\2ab", placed between SqlOrOpen1, SqlOrMiddle1 and SqlOrClose1. The
                    ' column is read and escaped twice here, and escaping is deterministic, so
                    ' both copies agree.
                    sFilter = sFilter + StringTable.SqlOrOpen1 + objDataSource.KeyAttribute1 + "=" + sfilterOne + StringTable.SqlOrMiddle1 + objDataSource.KeyAttribute1 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString()) + StringTable.SqlOrClose1
                Else
                    ' Outside the match attribute there is no suffix variant, and the row value is
                    ' compared as given after escaping. For example, x(1) becomes x\281\29 inside
                    ' the clause.
                    sfilterOne = EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString())
                    ' Only this first clause carries the SqlAndOpen1 prefix; the later clauses
                    ' append bare parenthesised terms to it.
                    sFilter = sFilter + StringTable.SqlAndOpen1 + objDataSource.KeyAttribute1 + "=" + sfilterOne + ")"
                End If
            End If

            ' The second key is tested on its own, so its clause is appended whether or not
            ' KeyAttribute1 produced one.
            If objDataSource.KeyAttribute2 <> "" Then
                sfilterTwo = ""
                ' This is an exact string comparison with SqlMatchField2. A setting that differs
                ' in any character takes the bare branch, with no suffix form.
                If objDataSource.KeyAttribute2 = StringTable.SqlMatchField2 Then
                    sfilterTwo = EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString())
                    sfilterTwo = sfilterTwo + "@" + OdbcRegistry.DomainSuffix
                    ' This builds the same two-form clause as the first key, using the SqlOrOpen2,
                    ' SqlOrMiddle2 and SqlOrClose2 pieces.
                    sFilter = sFilter + StringTable.SqlOrOpen2 + objDataSource.KeyAttribute2 + "=" + sfilterTwo + StringTable.SqlOrMiddle2 + objDataSource.KeyAttribute2 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString()) + StringTable.SqlOrClose2
                Else
                    sfilterTwo = EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString())
                    ' This appends a bare "(attr=value)" term with no operator of its own, so the
                    ' term joins whatever group the first clause opened. For attribute k2 and row
                    ' value 7, the appended text is (k2=7).
                    sFilter = sFilter + "(" + objDataSource.KeyAttribute2 + "=" + sfilterTwo + ")"
                End If
            End If

            ' The third key follows the same rules as the second, using the third column and the
            ' pieces numbered 3.
            If objDataSource.KeyAttribute3 <> "" Then
                Dim sfilterLast As String
                sfilterLast = ""
                ' As with the other keys, only an exact match with SqlMatchField3 selects the
                ' two-form clause.
                If objDataSource.KeyAttribute3 = StringTable.SqlMatchField3 Then
                    sfilterLast = EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString())
                    sfilterLast = sfilterLast + "@" + OdbcRegistry.DomainSuffix
                    sFilter = sFilter + StringTable.SqlOrOpen3 + objDataSource.KeyAttribute3 + "=" + sfilterLast + StringTable.SqlOrMiddle3 + objDataSource.KeyAttribute3 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString()) + StringTable.SqlOrClose3
                Else
                    sfilterLast = EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString())
                    ' The third bare clause is appended last, directly before the closing
                    ' parenthesis that is added next.
                    sFilter = sFilter + "(" + objDataSource.KeyAttribute3 + "=" + sfilterLast + ")"
                End If
            End If

            ' Closes the outer group; each clause above closes only its own parentheses.
            sFilter = sFilter + ")"
            ' The filter's syntax is not checked here. A malformed string makes FindAll throw, and
            ' the outer Catch logs the message.
            mySearcher.Filter = sFilter

            Dim sr As SearchResult
            ' Every entry the filter matches receives the same row's values. If nothing matches,
            ' no entry is touched and the summary stays empty.
            results = mySearcher.FindAll
            For Each sr In results
                ' Entries are only modified inside this guard. A Nothing element is skipped
                ' without touching the summary.
                If (Not sr Is Nothing) Then

                    ' Each GetDirectoryEntry call yields a new DirectoryEntry for this result. Its
                    ' property changes stay in a local cache until CommitChanges runs below.
                    Dim _DirectoryEntry As DirectoryEntry = sr.GetDirectoryEntry()
                    ' MappingKeys is a comma-separated list of the picked combos' names. Each
                    ' entry is compared exactly, case-sensitively and without trimming, so in
                    ' "a, b" the second entry is " b" and matches no case. Unknown keys are skipped,
                    ' and a repeated key simply writes the same value again. If any case throws,
                    ' the loop stops and the properties set by earlier keys are never committed.
                    Dim mappingKeys As String() = objDataSource.MappingKeys.Split(",")
                    Dim mappedColumns As String() = objDataSource.MappedColumns.Split(",")
                    ' A fresh instance still sees the column names stored through
                    ' SetCmbSelecteItem, because they live in Shared fields.
                    Dim C_Origin As New DirectoryMapper

                    Dim iCount As Integer = 0
                    iCount = 0
                    ' Split returns at least one element, so the body runs at least once per
                    ' entry. Keys are applied in listed order, and when a key repeats, the later
                    ' write replaces the earlier one in the property cache.
                    For iCount = 0 To mappingKeys.Length - 1
                        ' Each key passes through one chain of string comparisons, and the first
                        ' matching SqlKey wins. The SqlKeyNN constants must be distinct for every
                        ' branch to be reachable.
                        Select Case mappingKeys(iCount).ToString()
                            Case StringTable.SqlKey00
                                ' ToString turns DBNull into an empty string, so a NULL column and
                                ' a blank or whitespace-only one both clear the attribute instead
                                ' of writing an empty value. Non-empty values are written trimmed.
                                If dr(C_Origin.SourceColumn00).ToString().Trim() = "" Then
                                    ' Assigning Nothing to Value empties the attribute in the
                                    ' property cache. The removal reaches the server only with
                                    ' CommitChanges.
                                    _DirectoryEntry.Properties(StringTable.SqlClear00).Value = Nothing
                                Else
                                    ' The trimmed text is stored as a single string value,
                                    ' replacing any values the attribute held in the cache.
                                    _DirectoryEntry.Properties(StringTable.SqlSet00).Value = dr(C_Origin.SourceColumn00).ToString().Trim()
                                End If
                            ' For example, a column holding "  Sales  " is written as "Sales",
                            ' while one holding only spaces or tabs clears the attribute.
                            Case StringTable.SqlKey01
                                ' The column name is looked up in the reader every time it is
                                ' used. A name the reader lacks makes the indexer throw, which
                                ' stops the whole call before this entry is committed.
                                If dr(C_Origin.SourceColumn01).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear01).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet01).Value = dr(C_Origin.SourceColumn01).ToString().Trim()
                                End If
                            Case StringTable.SqlKey02
                                If dr(C_Origin.SourceColumn02).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear02).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet02).Value = dr(C_Origin.SourceColumn02).ToString().Trim()
                                End If
                            Case StringTable.SqlKey03
                                ' A non-text column is turned into text by its own ToString. Dates
                                ' and decimals are therefore formatted with the current culture
                                ' before being trimmed and stored.
                                If dr(C_Origin.SourceColumn03).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear03).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet03).Value = dr(C_Origin.SourceColumn03).ToString().Trim()
                                End If
                            Case StringTable.SqlKey04
                                ' Trim removes all leading and trailing white space, including
                                ' line breaks. A value made only of line breaks therefore clears
                                ' the attribute.
                                If dr(C_Origin.SourceColumn04).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear04).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet04).Value = dr(C_Origin.SourceColumn04).ToString().Trim()
                                End If
                            Case StringTable.SqlKey05
                                If dr(C_Origin.SourceColumn05).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear05).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet05).Value = dr(C_Origin.SourceColumn05).ToString().Trim()
                                End If
                            Case StringTable.SqlKey06
                                If dr(C_Origin.SourceColumn06).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear06).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet06).Value = dr(C_Origin.SourceColumn06).ToString().Trim()
                                End If
                            Case StringTable.SqlKey07
                                If dr(C_Origin.SourceColumn07).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear07).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet07).Value = dr(C_Origin.SourceColumn07).ToString().Trim()
                                End If
                            Case StringTable.SqlKey08
                                If dr(C_Origin.SourceColumn08).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear08).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet08).Value = dr(C_Origin.SourceColumn08).ToString().Trim()
                                End If
                            Case StringTable.SqlKey09
                                If dr(C_Origin.SourceColumn09).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear09).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet09).Value = dr(C_Origin.SourceColumn09).ToString().Trim()
                                End If
                            Case StringTable.SqlKey10
                                If dr(C_Origin.SourceColumn10).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear10).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet10).Value = dr(C_Origin.SourceColumn10).ToString().Trim()
                                End If
                            Case StringTable.SqlKey11
                                If dr(C_Origin.SourceColumn11).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear11).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet11).Value = dr(C_Origin.SourceColumn11).ToString().Trim()
                                End If
                            Case StringTable.SqlKey12
                                If dr(C_Origin.SourceColumn12).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear12).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet12).Value = dr(C_Origin.SourceColumn12).ToString().Trim()
                                End If
                            Case StringTable.SqlKey13
                                If dr(C_Origin.SourceColumn13).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear13).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet13).Value = dr(C_Origin.SourceColumn13).ToString().Trim()
                                End If
                            Case StringTable.SqlKey14
                                If dr(C_Origin.SourceColumn14).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear14).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet14).Value = dr(C_Origin.SourceColumn14).ToString().Trim()
                                End If
                            Case StringTable.SqlKey15
                                If dr(C_Origin.SourceColumn15).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear15).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet15).Value = dr(C_Origin.SourceColumn15).ToString().Trim()
                                End If
                            Case StringTable.SqlKey16
                                If dr(C_Origin.SourceColumn16).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear16).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet16).Value = dr(C_Origin.SourceColumn16).ToString().Trim()
                                End If
                            Case StringTable.SqlKey17
                                If dr(C_Origin.SourceColumn17).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear17).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet17).Value = dr(C_Origin.SourceColumn17).ToString().Trim()
                                End If
                            Case StringTable.SqlKey18
                                If dr(C_Origin.SourceColumn18).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear18).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet18).Value = dr(C_Origin.SourceColumn18).ToString().Trim()
                                End If
                            Case StringTable.SqlKey19
                                If dr(C_Origin.SourceColumn19).ToString().Trim() = "" Then
                                    ' Both the clear and the set write the literal attribute name
                                    ' "l", so the two branches always target the same attribute.
                                    _DirectoryEntry.Properties("l").Value = Nothing
                                Else
                                    _DirectoryEntry.Properties("l").Value = dr(C_Origin.SourceColumn19).ToString().Trim()
                                End If
                            Case StringTable.SqlKey20
                                If dr(C_Origin.SourceColumn20).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear20).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet20).Value = dr(C_Origin.SourceColumn20).ToString().Trim()
                                End If
                            Case StringTable.SqlKey21
                                If dr(C_Origin.SourceColumn21).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear21).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet21).Value = dr(C_Origin.SourceColumn21).ToString().Trim()
                                End If
                            Case StringTable.SqlKey22
                                If dr(C_Origin.SourceColumn22).ToString().Trim() = "" Then
                                    ' As in the key 19 branch, the literal name "c" is used both
                                    ' to clear and to set the attribute.
                                    _DirectoryEntry.Properties("c").Value = Nothing
                                Else
                                    _DirectoryEntry.Properties("c").Value = dr(C_Origin.SourceColumn22).ToString().Trim()
                                End If
                            Case StringTable.SqlKey23
                                If dr(C_Origin.SourceColumn23).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear23).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet23).Value = dr(C_Origin.SourceColumn23).ToString().Trim()
                                End If
                            Case StringTable.SqlKey24
                                If dr(C_Origin.SourceColumn24).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear24).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet24).Value = dr(C_Origin.SourceColumn24).ToString().Trim()
                                End If
                            Case StringTable.SqlKey25
                                If dr(C_Origin.SourceColumn25).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear25).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet25).Value = dr(C_Origin.SourceColumn25).ToString().Trim()
                                End If
                            Case StringTable.SqlKey26
                                If dr(C_Origin.SourceColumn26).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear26).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet26).Value = dr(C_Origin.SourceColumn26).ToString().Trim()
                                End If
                            Case StringTable.SqlKey27
                                If dr(C_Origin.SourceColumn27).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear27).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet27).Value = dr(C_Origin.SourceColumn27).ToString().Trim()
                                End If
                            Case StringTable.SqlKey28
                                If dr(C_Origin.SourceColumn28).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear28).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet28).Value = dr(C_Origin.SourceColumn28).ToString().Trim()
                                End If
                            Case StringTable.SqlKey29
                                If dr(C_Origin.SourceColumn29).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear29).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet29).Value = dr(C_Origin.SourceColumn29).ToString().Trim()
                                End If
                            Case StringTable.SqlKey30
                                If dr(C_Origin.SourceColumn30).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear30).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet30).Value = dr(C_Origin.SourceColumn30).ToString().Trim()
                                End If
                            Case StringTable.SqlKey31
                                If dr(C_Origin.SourceColumn31).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear31).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet31).Value = dr(C_Origin.SourceColumn31).ToString().Trim()
                                End If
                            Case StringTable.SqlKey32
                                If dr(C_Origin.SourceColumn32).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear32).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet32).Value = dr(C_Origin.SourceColumn32).ToString().Trim()
                                End If
                            Case StringTable.SqlKey33
                                If dr(C_Origin.SourceColumn33).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear33).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet33).Value = dr(C_Origin.SourceColumn33).ToString().Trim()
                                End If
                            Case StringTable.SqlKey34
                                If dr(C_Origin.SourceColumn34).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear34).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet34).Value = dr(C_Origin.SourceColumn34).ToString().Trim()
                                End If
                            Case StringTable.SqlKey35
                                If dr(C_Origin.SourceColumn35).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear35).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet35).Value = dr(C_Origin.SourceColumn35).ToString().Trim()
                                End If
                            Case StringTable.SqlKey36
                                If dr(C_Origin.SourceColumn36).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear36).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet36).Value = dr(C_Origin.SourceColumn36).ToString().Trim()
                                End If
                            Case StringTable.SqlKey37
                                If dr(C_Origin.SourceColumn37).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear37).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet37).Value = dr(C_Origin.SourceColumn37).ToString().Trim()
                                End If
                            Case StringTable.SqlKey38
                                ' Written only when the discovered domain equals SqlDomain38,
                                ' compared case-insensitively after trimming. In any other domain
                                ' the column is ignored and the attribute is neither set nor
                                ' cleared.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.SqlDomain38.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn38).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.SqlClear38).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.SqlSet38).Value = dr(C_Origin.SourceColumn38).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.SqlKey39
                                ' Same domain gate, against SqlDomain39.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.SqlDomain39.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn39).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.SqlClear39).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.SqlSet39).Value = dr(C_Origin.SourceColumn39).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.SqlKey40
                                If dr(C_Origin.SourceColumn40).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear40).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet40).Value = dr(C_Origin.SourceColumn40).ToString().Trim()
                                End If
                            Case StringTable.SqlKey41
                                If dr(C_Origin.SourceColumn41).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear41).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet41).Value = dr(C_Origin.SourceColumn41).ToString().Trim()
                                End If
                            Case StringTable.SqlKey42
                                If dr(C_Origin.SourceColumn42).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear42).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet42).Value = dr(C_Origin.SourceColumn42).ToString().Trim()
                                End If
                            Case StringTable.SqlKey43
                                If dr(C_Origin.SourceColumn43).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear43).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet43).Value = dr(C_Origin.SourceColumn43).ToString().Trim()
                                End If
                            Case StringTable.SqlKey44
                                If dr(C_Origin.SourceColumn44).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear44).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet44).Value = dr(C_Origin.SourceColumn44).ToString().Trim()
                                End If
                            Case StringTable.SqlKey45
                                If dr(C_Origin.SourceColumn45).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear45).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet45).Value = dr(C_Origin.SourceColumn45).ToString().Trim()
                                End If
                            Case StringTable.SqlKey46
                                If dr(C_Origin.SourceColumn46).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear46).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.SqlSet46).Value = dr(C_Origin.SourceColumn46).ToString().Trim()
                                End If
                            Case StringTable.SqlKey47
                                ' Same domain gate, against SqlDomain47.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.SqlDomain47.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn47).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.SqlClear47).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.SqlSet47).Value = dr(C_Origin.SourceColumn47).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.SqlKey48
                                ' Same domain gate, against SqlDomain48.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.SqlDomain48.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn48).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.SqlClear48).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.SqlSet48).Value = dr(C_Origin.SourceColumn48).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.SqlKey49
                                Try
                                    ' The existing large-integer object is reused to carry the new
                                    ' value, so the attribute must already hold a value on this
                                    ' entry. Otherwise setting HighPart fails, and the error is
                                    ' rethrown and ends the run.
                                    Dim value As ActiveDs.IADsLargeInteger = CType(_DirectoryEntry.Properties(StringTable.SqlDateRead49).Value, ActiveDs.IADsLargeInteger)
                                    ' The column must hold an actual DateTime. DirectCast rejects
                                    ' strings and DBNull, and any failure in this block is
                                    ' rethrown, so the outer Catch stops all further work.
                                    Dim expirationDate As DateTime = DirectCast(dr(C_Origin.SourceColumn49), DateTime)
                                    ' ToFileTimeUtc counts 100-nanosecond intervals since
                                    ' 1601-01-01 UTC. A DateTime of unspecified kind is taken as
                                    ' already UTC, so the wall-clock value read from the row is
                                    ' stored without any time-zone shift.
                                    Dim ticks As Long = expirationDate.ToFileTimeUtc()
                                    ' The 64-bit count is split into two 32-bit halves. For
                                    ' example, ticks of 12884901893 (3 × 4294967296 + 5) give
                                    ' HighPart 3 and LowPart 5. LowPart keeps the low half's bits
                                    ' as a signed value, so a half above 2147483647 is negative.
                                    value.HighPart = CInt(ticks >> 32)
                                    ' The left shift discards the high half, and the arithmetic
                                    ' right shift sign-extends the low half, so the result always
                                    ' lies in the Integer range. For example, a low half of
                                    ' &HFFFFFFFF becomes -1.
                                    value.LowPart = CInt((ticks << 32) >> 32)
                                    ' The same object is written back under SqlDateWrite49, which
                                    ' is a separate StringTable entry from the SqlDateRead49 name
                                    ' that it was read from.
                                    _DirectoryEntry.Properties(StringTable.SqlDateWrite49).Value = value
                                Catch
                                    Throw New Exception("")
                                End Try
                            Case StringTable.SqlKey50
                                ' Only "1" or "0" after trimming is accepted. Empty text, NULL or
                                ' anything else throws, which ends the run with this entry's
                                ' pending changes unsaved.
                                If dr(C_Origin.SourceColumn51).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn51).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.SqlFlagError50)
                                End If

                                ' "1" sets bit &H40 and "0" clears it, and all other bits of the
                                ' value read back are kept. For example, &H202 becomes &H242 with
                                ' "1", and &H242 becomes &H202 with "0".
                                If dr(C_Origin.SourceColumn51).ToString().Trim().ToLower().Trim() = "1".Trim() Then
                                    ' DirectCast accepts only a boxed Integer. If the attribute
                                    ' holds any other type, this throws InvalidCastException and
                                    ' the entry is not committed.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagRead50).Value, Integer)
                                    ' The result goes to SqlFlagWrite50, which is a separate
                                    ' StringTable entry from SqlFlagRead50.
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWrite50).Value = uac Or &H40
                                Else
                                    ' The "0" path reads from SqlFlagReadOther50, not from the
                                    ' SqlFlagRead50 name that the "1" path uses.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagReadOther50).Value, Integer)
                                    ' Not &H40 is &HFFFFFFBF as an Integer, so the And clears that
                                    ' single bit and keeps all the others.
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWriteOther50).Value = uac And Not &H40
                                End If
                            Case StringTable.SqlKey51
                                ' Same "1"/"0" rule; any other text throws before either write
                                ' below happens.
                                If dr(C_Origin.SourceColumn50).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn50).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.SqlFlagError51)
                                End If

                                ' After validation exactly one of the two writes runs: "1" stores
                                ' 0 under SqlPwdReset51, and "0" stores -1 under SqlPwdKeep51.
                                If dr(C_Origin.SourceColumn50).ToString().Trim() = "1".Trim() Then
                                    ' The value is stored as the Integer 0. It sits in the cache
                                    ' with the entry's other changes until the commit.
                                    _DirectoryEntry.Properties(StringTable.SqlPwdReset51).Value = 0
                                End If

                                If dr(C_Origin.SourceColumn50).ToString().Trim() = "0".Trim() Then
                                    ' The value is stored as the Integer -1 under a name that may
                                    ' differ from the one used by the "1" path.
                                    _DirectoryEntry.Properties(StringTable.SqlPwdKeep51).Value = -1
                                End If
                            Case StringTable.SqlKey52
                                ' Same "1"/"0" rule as the other flag keys.
                                If dr(C_Origin.SourceColumn52).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn52).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.SqlFlagError52)
                                End If

                                ' "1" sets bit &H2 and "0" clears it; the remaining bits are
                                ' preserved. For example, &H200 becomes &H202, and &H202 becomes
                                ' &H200.
                                If dr(C_Origin.SourceColumn52).ToString().Trim() = "1".Trim() Then
                                    ' The "1" path reads SqlFlagRead52, and the "0" path below
                                    ' reads SqlFlagReadOther52. Each read must find a boxed
                                    ' Integer.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagRead52).Value, Integer)
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWrite52).Value = uac Or &H2
                                Else
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagReadOther52).Value, Integer)
                                    ' Not &H2 is &HFFFFFFFD, so only bit 1 is cleared. For
                                    ' example, &H202 becomes &H200.
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWriteOther52).Value = uac And Not &H2
                                End If
                            Case StringTable.SqlKey53
                                If dr(C_Origin.SourceColumn53).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear53).Value = Nothing
                                Else
                                    ' This is the plain clear-or-set rule for the key 53 column,
                                    ' through SqlClear53 and SqlSet53.
                                    _DirectoryEntry.Properties(StringTable.SqlSet53).Value = dr(C_Origin.SourceColumn53).ToString().Trim()
                                End If
                            Case StringTable.SqlKey54
                                If dr(C_Origin.SourceColumn54).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.SqlClear54).Value = Nothing
                                Else
                                    ' This is the plain clear-or-set rule for the key 54 column,
                                    ' through SqlClear54 and SqlSet54.
                                    _DirectoryEntry.Properties(StringTable.SqlSet54).Value = dr(C_Origin.SourceColumn54).ToString().Trim()
                                End If
                            Case StringTable.SqlKey55
                                ' Same "1"/"0" rule as the other flag keys.
                                If dr(C_Origin.SourceColumn55).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn55).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.SqlFlagError55)
                                End If

                                ' "1" sets bit &H10000 and "0" clears it, with the other bits
                                ' kept. For example, &H200 becomes &H10200 and back.
                                If dr(C_Origin.SourceColumn55).ToString().Trim() = "1" Then
                                    Dim acd As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagRead55).Value, Integer)
                                    ' The Or leaves the value unchanged if bit &H10000 is already
                                    ' set, so writing "1" again has no further effect.
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWrite55).Value = acd Or &H10000
                                Else
                                    Dim acd As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.SqlFlagReadOther55).Value, Integer)
                                    ' Not &H10000 is &HFFFEFFFF, so only that bit is cleared from
                                    ' the value read from SqlFlagReadOther55.
                                    _DirectoryEntry.Properties(StringTable.SqlFlagWriteOther55).Value = acd And Not &H10000
                                End If
                        End Select

                    Next iCount

                    ' The principal-name attribute must be present, or this line throws before
                    ' CommitChanges and the entry's changes are lost. The text before the first
                    ' "@" goes into the summary; a value without "@" is used whole.
                    Dim user() As String = _DirectoryEntry.Properties(StringTable.SqlPrincipalName)(0).ToString().Split("@")
                    ' The prefix, the name and the suffix are concatenated with no separator of
                    ' their own. For two committed users, the summary holds two such pieces back
                    ' to back.
                    strResult += StringTable.SqlResultPrefix + user(0) + StringTable.SqlResultSuffix

                    ' All property changes for this entry wait in the property cache and are sent
                    ' in this single call. A throw anywhere above leaves the entry unchanged on
                    ' the server.
                    _DirectoryEntry.CommitChanges()
                    ' The entry is released right after its commit, before the next search result
                    ' is fetched.
                    _DirectoryEntry.Dispose()
                    _DirectoryEntry = Nothing
                    mappingKeys = Nothing

                    ' Refreshed after every commit, so a later failure still returns the users
                    ' already saved.
                    ResultText = strResult

                End If
                entry = Nothing
                mySearcher = Nothing
            Next sr

        Catch ex As Exception
            ' A new logger is created for each failure. Only the exception's message is passed, so
            ' neither the stack trace nor the failing entry is written.
            Dim logger As New ErrorLogger
            logger.AppendLogLine(DataSourceService.LogFilePath, ex.Message.ToString())
        Finally
            ' This runs on every exit from the Try. If FindAll never returned, results is still
            ' Nothing and the guard skips the Dispose.
            If results IsNot Nothing Then results.Dispose()
        End Try

        ' Returns "" when nothing matched or when the first matching entry failed.
        Return ResultText
    End Function

    ''' <summary>
    ''' Same update, reading from an ODBC reader. There are two differences. The expiry column is
    ''' parsed from text and passes through a day-count conversion. An empty expiry leaves the
    ''' attribute unchanged.
    ''' </summary>
    Public Function CreateDuplicatebyDataReaderODBC(ByVal dr As System.Data.Odbc.OdbcDataReader) As String
        ' Cleared on entry, so the returned text describes only this call.
        ResultText = ""
        ' The local summary accumulates one piece per committed entry and is copied into
        ' ResultText after each commit.
        Dim strResult As String = ""
        ' This is declared outside the Try so that Finally can release the search results on both
        ' success and failure.
        Dim results As SearchResultCollection = Nothing
        Try
            ' The search root is bound with the credentials from the settings. Entries returned by
            ' the search are modified through that connection.
            Dim path As String = StringTable.OdbcLdapPrefix + objDataSource.DirectoryServer
            ' Binding is deferred until first use, so invalid server settings or credentials are
            ' reported by FindAll rather than by this constructor.
            Dim entry As DirectoryEntry = New DirectoryEntry(path, objDataSource.DirectoryUser, objDataSource.DirectoryPassword)
            ' Only the filter is set on this searcher. Every other search option keeps its default
            ' value.
            Dim mySearcher As DirectorySearcher = New DirectorySearcher(entry)
            Dim sFilter As String = ""
            Dim sfilterOne As String = ""
            Dim sfilterTwo As String = ""

            ' Builds the same up-to-three-clause filter as the SQL routine, using the Odbc
            ' string-table entries.
            If objDataSource.KeyAttribute1 <> "" Then
                sfilterOne = ""
                ' The designated match attribute is searched both bare and followed by "@" and
                ' OdbcRegistry.DomainSuffix.
                If objDataSource.KeyAttribute1 = StringTable.OdbcMatchField1 Then
                    ' Row values are escaped before they enter the filter; attribute names from
                    ' the settings are not.
                    sfilterOne = EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString)
                    ' Only the row part is escaped. The suffix from OdbcRegistry.DomainSuffix
                    ' enters the filter as it is.
                    sfilterOne = sfilterOne + "@" + OdbcRegistry.DomainSuffix
                    ' The clause lists the suffixed form first and the bare form second, joined by
                    ' OdbcOrOpen1, OdbcOrMiddle1 and OdbcOrClose1.
                    sFilter = sFilter + StringTable.OdbcOrOpen1 + objDataSource.KeyAttribute1 + "=" + sfilterOne + StringTable.OdbcOrMiddle1 + objDataSource.KeyAttribute1 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString()) + StringTable.OdbcOrClose1
                Else
                    ' For the first key outside the match attribute, the escaped row value is used
                    ' as the only form, with no suffix variant.
                    sfilterOne = EscapeLdapFilterValue(dr(objDataSource.KeyColumn1).ToString())
                    ' Only this first clause carries the OdbcAndOpen1 prefix.
                    sFilter = sFilter + StringTable.OdbcAndOpen1 + objDataSource.KeyAttribute1 + "=" + sfilterOne + ")"
                End If
            End If

            ' The second key is examined whether or not the first produced a clause.
            If objDataSource.KeyAttribute2 <> "" Then
                sfilterTwo = ""
                ' Only exact equality with OdbcMatchField2 selects the two-form clause.
                If objDataSource.KeyAttribute2 = StringTable.OdbcMatchField2 Then
                    sfilterTwo = EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString())
                    sfilterTwo = sfilterTwo + "@" + OdbcRegistry.DomainSuffix
                    sFilter = sFilter + StringTable.OdbcOrOpen2 + objDataSource.KeyAttribute2 + "=" + sfilterTwo + StringTable.OdbcOrMiddle2 + objDataSource.KeyAttribute2 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString()) + StringTable.OdbcOrClose2
                Else
                    sfilterTwo = EscapeLdapFilterValue(dr(objDataSource.KeyColumn2).ToString())
                    ' This appends a bare parenthesised term to the group opened by the first
                    ' clause. For example, k2 with row value 7 appends (k2=7).
                    sFilter = sFilter + "(" + objDataSource.KeyAttribute2 + "=" + sfilterTwo + ")"
                End If
            End If

            ' The third key repeats the same pattern, using KeyColumn3 and the Odbc pieces
            ' numbered 3.
            If objDataSource.KeyAttribute3 <> "" Then
                Dim sfilterLast As String
                sfilterLast = ""
                If objDataSource.KeyAttribute3 = StringTable.OdbcMatchField3 Then
                    sfilterLast = EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString())
                    sfilterLast = sfilterLast + "@" + OdbcRegistry.DomainSuffix
                    sFilter = sFilter + StringTable.OdbcOrOpen3 + objDataSource.KeyAttribute3 + "=" + sfilterLast + StringTable.OdbcOrMiddle3 + objDataSource.KeyAttribute3 + "=" + EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString()) + StringTable.OdbcOrClose3
                Else
                    sfilterLast = EscapeLdapFilterValue(dr(objDataSource.KeyColumn3).ToString())
                    ' This is the last optional clause. It is followed only by the closing
                    ' parenthesis added below.
                    sFilter = sFilter + "(" + objDataSource.KeyAttribute3 + "=" + sfilterLast + ")"
                End If
            End If

            ' Closes the outer group opened by the first clause's prefix.
            sFilter = sFilter + ")"
            ' A syntactically invalid filter is reported by the FindAll call that follows, and the
            ' outer Catch logs it.
            mySearcher.Filter = sFilter

            Dim sr As SearchResult
            ' Every matching entry gets the same row; no match means no change and an empty
            ' result.
            results = mySearcher.FindAll
            For Each sr In results
                If (Not sr Is Nothing) Then

                    ' Every result gets its own DirectoryEntry. Its changes are cached locally
                    ' until CommitChanges.
                    Dim _DirectoryEntry As DirectoryEntry = sr.GetDirectoryEntry()
                    ' Mapping keys are split on commas and compared exactly, without trimming.
                    ' Unknown keys are skipped.
                    Dim mappingKeys As String() = objDataSource.MappingKeys.Split(",")
                    Dim mappedColumns As String() = objDataSource.MappedColumns.Split(",")
                    ' The fresh instance reads the shared column names set through
                    ' SetCmbSelecteItem.
                    Dim C_Origin As New DirectoryMapper

                    Dim iCount As Integer = 0
                    iCount = 0
                    ' Split returns at least one element, so each entry runs this loop at least
                    ' once. Keys are applied in order, and a repeated key overwrites its earlier
                    ' cached value.
                    For iCount = 0 To mappingKeys.Length - 1
                        ' The first matching OdbcKey constant decides the branch. Later Case
                        ' clauses with the same text would never run.
                        Select Case mappingKeys(iCount).ToString()
                            Case StringTable.OdbcKey00
                                ' DBNull becomes "", so NULL and blank columns both clear the
                                ' attribute; other values are written trimmed.
                                If dr(C_Origin.SourceColumn00).ToString().Trim() = "" Then
                                    ' Setting Value to Nothing empties the attribute in the cache.
                                    ' The server sees the removal only at commit.
                                    _DirectoryEntry.Properties(StringTable.OdbcClear00).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet00).Value = dr(C_Origin.SourceColumn00).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey01
                                ' A column name that the ODBC reader lacks makes this lookup
                                ' throw, which stops the whole call and leaves this entry
                                ' uncommitted.
                                If dr(C_Origin.SourceColumn01).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear01).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet01).Value = dr(C_Origin.SourceColumn01).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey02
                                ' Non-text columns are converted by their own ToString, which
                                ' formats dates and numbers with the current culture.
                                If dr(C_Origin.SourceColumn02).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear02).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet02).Value = dr(C_Origin.SourceColumn02).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey03
                                If dr(C_Origin.SourceColumn03).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear03).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet03).Value = dr(C_Origin.SourceColumn03).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey04
                                If dr(C_Origin.SourceColumn04).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear04).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet04).Value = dr(C_Origin.SourceColumn04).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey05
                                If dr(C_Origin.SourceColumn05).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear05).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet05).Value = dr(C_Origin.SourceColumn05).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey06
                                If dr(C_Origin.SourceColumn06).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear06).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet06).Value = dr(C_Origin.SourceColumn06).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey07
                                If dr(C_Origin.SourceColumn07).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear07).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet07).Value = dr(C_Origin.SourceColumn07).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey08
                                If dr(C_Origin.SourceColumn08).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear08).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet08).Value = dr(C_Origin.SourceColumn08).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey09
                                If dr(C_Origin.SourceColumn09).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear09).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet09).Value = dr(C_Origin.SourceColumn09).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey10
                                If dr(C_Origin.SourceColumn10).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear10).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet10).Value = dr(C_Origin.SourceColumn10).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey11
                                If dr(C_Origin.SourceColumn11).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear11).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet11).Value = dr(C_Origin.SourceColumn11).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey12
                                If dr(C_Origin.SourceColumn12).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear12).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet12).Value = dr(C_Origin.SourceColumn12).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey13
                                If dr(C_Origin.SourceColumn13).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear13).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet13).Value = dr(C_Origin.SourceColumn13).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey14
                                If dr(C_Origin.SourceColumn14).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear14).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet14).Value = dr(C_Origin.SourceColumn14).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey15
                                If dr(C_Origin.SourceColumn15).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear15).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet15).Value = dr(C_Origin.SourceColumn15).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey16
                                If dr(C_Origin.SourceColumn16).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear16).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet16).Value = dr(C_Origin.SourceColumn16).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey17
                                If dr(C_Origin.SourceColumn17).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear17).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet17).Value = dr(C_Origin.SourceColumn17).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey18
                                If dr(C_Origin.SourceColumn18).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear18).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet18).Value = dr(C_Origin.SourceColumn18).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey19
                                If dr(C_Origin.SourceColumn19).ToString().Trim() = "" Then
                                    ' Both branches use the literal attribute name "l", exactly as
                                    ' the SQL routine does for its key 19.
                                    _DirectoryEntry.Properties("l").Value = Nothing
                                Else
                                    _DirectoryEntry.Properties("l").Value = dr(C_Origin.SourceColumn19).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey20
                                If dr(C_Origin.SourceColumn20).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear20).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet20).Value = dr(C_Origin.SourceColumn20).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey21
                                If dr(C_Origin.SourceColumn21).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear21).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet21).Value = dr(C_Origin.SourceColumn21).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey22
                                If dr(C_Origin.SourceColumn22).ToString().Trim() = "" Then
                                    ' Unlike the SQL routine, which uses the literal "c" for its
                                    ' key 22, this branch takes both names from OdbcClear22 and
                                    ' OdbcSet22.
                                    _DirectoryEntry.Properties(StringTable.OdbcClear22).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet22).Value = dr(C_Origin.SourceColumn22).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey23
                                If dr(C_Origin.SourceColumn23).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear23).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet23).Value = dr(C_Origin.SourceColumn23).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey24
                                If dr(C_Origin.SourceColumn24).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear24).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet24).Value = dr(C_Origin.SourceColumn24).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey25
                                If dr(C_Origin.SourceColumn25).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear25).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet25).Value = dr(C_Origin.SourceColumn25).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey26
                                If dr(C_Origin.SourceColumn26).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear26).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet26).Value = dr(C_Origin.SourceColumn26).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey27
                                If dr(C_Origin.SourceColumn27).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear27).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet27).Value = dr(C_Origin.SourceColumn27).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey28
                                If dr(C_Origin.SourceColumn28).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear28).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet28).Value = dr(C_Origin.SourceColumn28).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey29
                                If dr(C_Origin.SourceColumn29).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear29).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet29).Value = dr(C_Origin.SourceColumn29).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey30
                                If dr(C_Origin.SourceColumn30).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear30).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet30).Value = dr(C_Origin.SourceColumn30).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey31
                                If dr(C_Origin.SourceColumn31).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear31).Value = Nothing
                                Else
                                    ' A temporary holds the trimmed text, which gives the same
                                    ' result as the one-line form used by the other branches.
                                    Dim str As String
                                    str = dr(C_Origin.SourceColumn31).ToString().Trim()
                                    ' The trimmed text goes to OdbcSet31, which is a separate
                                    ' StringTable entry from the OdbcClear31 used for blanks.
                                    _DirectoryEntry.Properties(StringTable.OdbcSet31).Value = str
                                End If
                            Case StringTable.OdbcKey32
                                If dr(C_Origin.SourceColumn32).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear32).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet32).Value = dr(C_Origin.SourceColumn32).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey33
                                If dr(C_Origin.SourceColumn33).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear33).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet33).Value = dr(C_Origin.SourceColumn33).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey34
                                If dr(C_Origin.SourceColumn34).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear34).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet34).Value = dr(C_Origin.SourceColumn34).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey35
                                If dr(C_Origin.SourceColumn35).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear35).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet35).Value = dr(C_Origin.SourceColumn35).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey36
                                If dr(C_Origin.SourceColumn36).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear36).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet36).Value = dr(C_Origin.SourceColumn36).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey37
                                If dr(C_Origin.SourceColumn37).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear37).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet37).Value = dr(C_Origin.SourceColumn37).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey38
                                ' Applied only when the discovered domain matches OdbcDomain38,
                                ' ignoring case and surrounding spaces. Otherwise this column is
                                ' skipped.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.OdbcDomain38.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn38).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.OdbcClear38).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.OdbcSet38).Value = dr(C_Origin.SourceColumn38).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.OdbcKey39
                                ' Same domain gate, against OdbcDomain39.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.OdbcDomain39.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn39).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.OdbcClear39).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.OdbcSet39).Value = dr(C_Origin.SourceColumn39).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.OdbcKey40
                                ' This follows the plain clear-or-set rule. The column is read
                                ' from SourceColumn41 and the attribute names from OdbcClear40 and
                                ' OdbcSet40.
                                If dr(C_Origin.SourceColumn41).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear40).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet40).Value = dr(C_Origin.SourceColumn41).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey41
                                If dr(C_Origin.SourceColumn42).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear41).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet41).Value = dr(C_Origin.SourceColumn42).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey42
                                If dr(C_Origin.SourceColumn43).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear42).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet42).Value = dr(C_Origin.SourceColumn43).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey43
                                If dr(C_Origin.SourceColumn44).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear43).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet43).Value = dr(C_Origin.SourceColumn44).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey44
                                If dr(C_Origin.SourceColumn45).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear44).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet44).Value = dr(C_Origin.SourceColumn45).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey45
                                If dr(C_Origin.SourceColumn46).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear45).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet45).Value = dr(C_Origin.SourceColumn46).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey46
                                ' Same domain gate, against OdbcDomain46.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.OdbcDomain46.ToLower().Trim() Then
                                    ' This gated branch reads the column from SourceColumn47 and
                                    ' writes through OdbcClear46 or OdbcSet46.
                                    If dr(C_Origin.SourceColumn47).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.OdbcClear46).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.OdbcSet46).Value = dr(C_Origin.SourceColumn47).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.OdbcKey47
                                ' Same domain gate, against OdbcDomain47.
                                If DataSourceService.DiscoveredDomain.ToLower().Trim() = StringTable.OdbcDomain47.ToLower().Trim() Then
                                    If dr(C_Origin.SourceColumn48).ToString().Trim() = "" Then
                                        _DirectoryEntry.Properties(StringTable.OdbcClear47).Value = Nothing
                                    Else
                                        _DirectoryEntry.Properties(StringTable.OdbcSet47).Value = dr(C_Origin.SourceColumn48).ToString().Trim()
                                    End If
                                End If
                            Case StringTable.OdbcKey48
                                ' A NULL or empty expiry column (DBNull.ToString gives "") skips
                                ' this key entirely: the attribute is neither cleared nor written.
                                ' No Trim is applied, so whitespace-only text goes on to parsing
                                ' and fails there.
                                If dr(C_Origin.SourceColumn49).ToString <> "" Then
                                    Try
                                        ' Convert.ToDateTime parses with the current culture, so
                                        ' the same text can yield different dates under different
                                        ' regional settings. Text that cannot be parsed throws, is
                                        ' rethrown with OdbcDateError48, and ends the whole run
                                        ' through the outer Catch.
                                        Dim edate As Date = Convert.ToDateTime(dr(C_Origin.SourceColumn49).ToString)
                                        ' The existing large-integer object is reused to carry the
                                        ' new value, so the attribute must already hold a value on
                                        ' this entry. Otherwise the HighPart assignment fails and
                                        ' the error surfaces as OdbcDateError48.
                                        Dim value As ActiveDs.IADsLargeInteger = CType(_DirectoryEntry.Properties(StringTable.OdbcDateRead48).Value, ActiveDs.IADsLargeInteger)
                                        ' For text with no zone designator, the parsed Date has
                                        ' unspecified kind, and ToFileTimeUtc takes it as already
                                        ' UTC. A date before the year 1601 makes this call throw.
                                        Dim ticks As Long = edate.ToFileTimeUtc
                                        ' As in the SQL routine, the high half of a file time up
                                        ' to the year 9999 fits in an Integer.
                                        value.HighPart = CInt(ticks >> 32)
                                        ' The signed LowPart is widened again in the formula below
                                        ' by And &HFFFFFFFFL. For example, -1 becomes 4294967295,
                                        ' so splitting and recombining return the same count.
                                        value.LowPart = CInt((ticks << 32) >> 32)
                                        ' Recombines the two halves into one tick count and
                                        ' converts it to an OLE Automation day count. There are
                                        ' 864000000000 ticks in a day, and 109205 days lie between
                                        ' 1601-01-01 and 1899-12-30. For example, a tick count of
                                        ' 94353120000000000 (exactly 109205 days) gives 0, which
                                        ' is 1899-12-30 at midnight.
                                        Dim mydate As Double = Convert.ToDouble((4294967296.0 * value.HighPart + (value.LowPart And &HFFFFFFFFL)) / 864000000000.0 - 109205)
                                        ' This base is the zero point of the OLE Automation day
                                        ' count computed on the previous line.
                                        Dim rtdate As New Date(1899, 12, 30, 0, 0, 0, 0)
                                        ' Truncate rounds toward zero, so a negative day count
                                        ' keeps a negative fraction. For example, -1.25 gives days
                                        ' -1 and a fraction of -0.25, which Floor turns into
                                        ' -21600 seconds, and the TimeSpan still totals -1.25
                                        ' days.
                                        Dim days As Integer = CInt(Math.Truncate(mydate))
                                        ' The fractional day becomes whole seconds, so sub-second
                                        ' precision is dropped here. For example, a remainder of
                                        ' 0.5 days gives 43200 seconds.
                                        Dim secs As Double = Math.Floor(86400 * (mydate - days))
                                        ' For example, mydate 45000.75 adds 45000 days and 64800
                                        ' seconds, so rtdate lands 18 hours into day 45000 after
                                        ' the base.
                                        rtdate += New TimeSpan(days, 0, 0, CInt(secs), 0)
                                        ' rtdate has an unspecified kind, so ToUniversalTime
                                        ' treats it as local time. As a result, period is the
                                        ' local offset from UTC at that moment, for example +02:00
                                        ' on a machine set to UTC+2.
                                        Dim Greenwich_Mean As Date = rtdate.ToUniversalTime()
                                        ' The subtraction compares the same value before and after
                                        ' conversion to UTC, so its result is just the machine's
                                        ' offset from UTC at that instant.
                                        Dim period As System.TimeSpan = (rtdate - Greenwich_Mean)
                                        ' Adding the offset and then calling ToFileTimeUtc, which
                                        ' treats an unspecified kind as UTC, shifts the stored
                                        ' instant by the local offset. On a UTC+2 machine, a
                                        ' parsed midnight is written as 02:00 UTC.
                                        rtdate = rtdate + period
                                        rtdate.AddHours(Convert.ToDouble(period.TotalHours))

                                        ' The adjusted value is split into 32-bit halves the same
                                        ' way as the first tick count, and it replaces the halves
                                        ' set just above.
                                        Dim newday As Long = rtdate.ToFileTimeUtc
                                        ' The adjusted tick count is split again in the same way
                                        ' as before. Its high half stays within the Integer range
                                        ' for dates up to the year 9999.
                                        value.HighPart = CInt(newday >> 32)
                                        ' The left then arithmetic right shift keeps the low half
                                        ' sign-extended, so CInt cannot overflow.
                                        value.LowPart = CInt((newday << 32) >> 32)
                                        ' This writes the reused large-integer object under
                                        ' OdbcDateWrite48, a separate entry from OdbcDateRead48.
                                        _DirectoryEntry.Properties(StringTable.OdbcDateWrite48).Value = value

                                        Dim ticks2 As Long = (CType(value.HighPart, Long) << 32) + (value.LowPart And &HFFFFFFFFL)
                                        Dim utcExpiration As DateTime = DateTime.FromFileTimeUtc(ticks2)
                                    Catch
                                        ' The original error's message is replaced by
                                        ' OdbcDateError48, so that text is what the outer Catch
                                        ' writes to the log.
                                        Throw New Exception(StringTable.OdbcDateError48)
                                    End Try
                                End If
                            Case StringTable.OdbcKey49
                                ' Only "1" or "0" after trimming passes; any other value throws
                                ' and stops the run before CommitChanges.
                                If dr(C_Origin.SourceColumn51).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn51).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.OdbcFlagError49)
                                End If

                                ' "1" sets bit &H40 and "0" clears it, leaving the other bits as
                                ' they were.
                                If dr(C_Origin.SourceColumn51).ToString().Trim() = "1".ToLower() Then
                                    ' "1".ToLower() is still "1", so this is the same test as in
                                    ' the other flag branches. The value read from OdbcFlagRead49
                                    ' must be a boxed Integer.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagRead49).Value, Integer)
                                    ' Or &H40 leaves the value unchanged when the bit is already
                                    ' set. For example, &H202 becomes &H242.
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWrite49).Value = uac Or &H40
                                Else
                                    ' The "0" path reads from OdbcFlagReadOther49 rather than from
                                    ' OdbcFlagRead49.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagReadOther49).Value, Integer)
                                    ' And Not &H40 clears only that bit. For example, &H242
                                    ' becomes &H202.
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWriteOther49).Value = uac And Not &H40
                                End If
                            Case StringTable.OdbcKey50
                                ' Same "1"/"0" validation as the other flag keys.
                                If dr(C_Origin.SourceColumn50).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn50).ToString().Trim() <> "0" Then
                                    ' This throws for empty text, DBNull or any value other than
                                    ' "1" or "0". The entry's cached changes are then never
                                    ' committed.
                                    Throw New Exception(StringTable.OdbcFlagError50)
                                End If

                                ' "1" stores 0 under OdbcPwdReset50; the check below stores -1
                                ' under OdbcPwdKeep50 for "0".
                                If dr(C_Origin.SourceColumn50).ToString().Trim() = "1" Then
                                    ' "1" stores the Integer 0 under OdbcPwdReset50.
                                    _DirectoryEntry.Properties(StringTable.OdbcPwdReset50).Value = 0
                                End If

                                ' "0".ToLower() is still "0", so after validation only one of the
                                ' two writes in this branch runs.
                                If dr(C_Origin.SourceColumn50).ToString().Trim().ToLower() = "0".ToLower() Then
                                    ' "0" stores the Integer -1 under OdbcPwdKeep50.
                                    _DirectoryEntry.Properties(StringTable.OdbcPwdKeep50).Value = -1
                                End If
                            Case StringTable.OdbcKey51
                                ' Same "1"/"0" validation.
                                If dr(C_Origin.SourceColumn52).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn52).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.OdbcFlagError51)
                                End If

                                ' "1" sets bit &H2 and "0" clears it; the other bits are
                                ' preserved.
                                If dr(C_Origin.SourceColumn52).ToString().Trim() = "1" Then
                                    ' The "1" path reads OdbcFlagRead51 and writes the value with
                                    ' bit &H2 set. For example, &H200 becomes &H202.
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagRead51).Value, Integer)
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWrite51).Value = uac Or &H2
                                Else
                                    Dim uac As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagReadOther51).Value, Integer)
                                    ' Not &H2 is &HFFFFFFFD, so only that bit is removed from the
                                    ' value read from OdbcFlagReadOther51.
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWriteOther51).Value = uac And Not &H2
                                End If
                            Case StringTable.OdbcKey52
                                ' This follows the plain clear-or-set rule, using the column named
                                ' in SourceColumn40 and the attribute names OdbcClear52 and
                                ' OdbcSet52.
                                If dr(C_Origin.SourceColumn40).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear52).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet52).Value = dr(C_Origin.SourceColumn40).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey53
                                ' This is the plain clear-or-set rule for key 53, matching the SQL
                                ' routine's key 53 branch.
                                If dr(C_Origin.SourceColumn53).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear53).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet53).Value = dr(C_Origin.SourceColumn53).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey54
                                ' This is the plain clear-or-set rule for key 54, matching the SQL
                                ' routine's key 54 branch.
                                If dr(C_Origin.SourceColumn54).ToString().Trim() = "" Then
                                    _DirectoryEntry.Properties(StringTable.OdbcClear54).Value = Nothing
                                Else
                                    _DirectoryEntry.Properties(StringTable.OdbcSet54).Value = dr(C_Origin.SourceColumn54).ToString().Trim()
                                End If
                            Case StringTable.OdbcKey55
                                ' Same "1"/"0" validation.
                                If dr(C_Origin.SourceColumn55).ToString().Trim() <> "1" AndAlso dr(C_Origin.SourceColumn55).ToString().Trim() <> "0" Then
                                    Throw New Exception(StringTable.OdbcFlagError55)
                                End If

                                ' "1" sets bit &H10000 and "0" clears it; the other bits are
                                ' preserved.
                                If dr(C_Origin.SourceColumn55).ToString().Trim() = "1" Then
                                    ' The "1" path reads OdbcFlagRead55 and sets bit &H10000. For
                                    ' example, &H200 becomes &H10200.
                                    Dim acd As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagRead55).Value, Integer)
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWrite55).Value = acd Or &H10000
                                Else
                                    Dim acd As Integer = DirectCast(_DirectoryEntry.Properties(StringTable.OdbcFlagReadOther55).Value, Integer)
                                    ' Not &H10000 is &HFFFEFFFF, so only that bit is cleared. For
                                    ' example, &H10200 becomes &H200.
                                    _DirectoryEntry.Properties(StringTable.OdbcFlagWriteOther55).Value = acd And Not &H10000
                                End If
                        End Select

                    Next iCount

                    ' Requires the principal-name attribute. The part before the first "@" is
                    ' reported, and an absent attribute throws before the commit.
                    Dim user() As String = _DirectoryEntry.Properties(StringTable.OdbcPrincipalName)(0).ToString().Split("@")
                    ' The summary piece joins OdbcResultPrefix, the name and OdbcResultSuffix with
                    ' no other separator.
                    strResult += StringTable.OdbcResultPrefix + user(0) + StringTable.OdbcResultSuffix

                    ' Sends every cached change for this entry at once. An earlier throw means
                    ' none of them reach the server.
                    _DirectoryEntry.CommitChanges()
                    ' The entry is released right after its commit, before the next result is
                    ' processed.
                    _DirectoryEntry.Dispose()
                    _DirectoryEntry = Nothing
                    mappingKeys = Nothing
                    ' Refreshed after every commit, so a later failure still returns the users
                    ' already saved.
                    ResultText = strResult

                End If
            Next sr

            ' The search root is let go only after every result has been handled.
            entry = Nothing
            mySearcher = Nothing

        Catch ex As Exception
            Dim logger As New ErrorLogger
            ' Only the exception's message is logged. Entries committed before the failure stay
            ' committed, and the failing one is not.
            logger.AppendLogLine(DataSourceService.LogFilePath, ex.Message.ToString())
        Finally
            ' This runs on every path out of the Try. It is skipped only when FindAll never
            ' returned a collection.
            If results IsNot Nothing Then results.Dispose()
        End Try

        ' The summary of users committed by this call.
        Return ResultText

    End Function
#End Region

    ''' <summary>
    ''' Instance property over a Shared field: setting it through one instance changes it for every
    ''' instance and for every later update call.
    ''' </summary>
    Public Property SourceColumn00() As String
        Get
            ' Returns Nothing until a column name has been stored. The update routines pass this
            ' value straight to the reader's indexer under SqlKey00 or OdbcKey00.
            Return SourceColumn00Value
        End Get
        Set(ByVal value As String)
            ' Writes the Shared field, so the new name applies to every DirectoryMapper from the
            ' next update call on.
            SourceColumn00Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey01 and OdbcKey01 under the plain clear-or-set rule, and written by
    ''' SetCmbSelecteItem for ComboKey01.
    ''' </summary>
    Public Property SourceColumn01() As String
        Get
            Return SourceColumn01Value
        End Get
        Set(ByVal value As String)
            SourceColumn01Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey02 and OdbcKey02 under the plain clear-or-set rule, and written by
    ''' SetCmbSelecteItem for ComboKey02.
    ''' </summary>
    Public Property SourceColumn02() As String
        Get
            Return SourceColumn02Value
        End Get
        Set(ByVal value As String)
            SourceColumn02Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey03 and OdbcKey03 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn03() As String
        Get
            Return SourceColumn03Value
        End Get
        Set(ByVal value As String)
            SourceColumn03Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey04 and OdbcKey04 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn04() As String
        Get
            Return SourceColumn04Value
        End Get
        Set(ByVal value As String)
            SourceColumn04Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey05 and OdbcKey05 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn05() As String
        Get
            Return SourceColumn05Value
        End Get
        Set(ByVal value As String)
            SourceColumn05Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey06 and OdbcKey06 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn06() As String
        Get
            Return SourceColumn06Value
        End Get
        Set(ByVal value As String)
            SourceColumn06Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey07 and OdbcKey07 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn07() As String
        Get
            Return SourceColumn07Value
        End Get
        Set(ByVal value As String)
            SourceColumn07Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey08 and OdbcKey08 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn08() As String
        Get
            Return SourceColumn08Value
        End Get
        Set(ByVal value As String)
            SourceColumn08Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey09 and OdbcKey09 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn09() As String
        Get
            Return SourceColumn09Value
        End Get
        Set(ByVal value As String)
            SourceColumn09Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey10 and OdbcKey10 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn10() As String
        Get
            Return SourceColumn10Value
        End Get
        Set(ByVal value As String)
            SourceColumn10Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey11 and OdbcKey11 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn11() As String
        Get
            Return SourceColumn11Value
        End Get
        Set(ByVal value As String)
            SourceColumn11Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey12 and OdbcKey12 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn12() As String
        Get
            Return SourceColumn12Value
        End Get
        Set(ByVal value As String)
            SourceColumn12Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey13 and OdbcKey13 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn13() As String
        Get
            Return SourceColumn13Value
        End Get
        Set(ByVal value As String)
            SourceColumn13Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey14 and OdbcKey14 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn14() As String
        Get
            Return SourceColumn14Value
        End Get
        Set(ByVal value As String)
            SourceColumn14Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey15 and OdbcKey15 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn15() As String
        Get
            Return SourceColumn15Value
        End Get
        Set(ByVal value As String)
            SourceColumn15Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey16 and OdbcKey16 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn16() As String
        Get
            Return SourceColumn16Value
        End Get
        Set(ByVal value As String)
            SourceColumn16Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey17 and OdbcKey17 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn17() As String
        Get
            Return SourceColumn17Value
        End Get
        Set(ByVal value As String)
            SourceColumn17Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey18 and OdbcKey18 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn18() As String
        Get
            Return SourceColumn18Value
        End Get
        Set(ByVal value As String)
            SourceColumn18Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey19 and OdbcKey19. Both write the value to the literal attribute "l".
    ''' </summary>
    Public Property SourceColumn19() As String
        Get
            Return SourceColumn19Value
        End Get
        Set(ByVal value As String)
            SourceColumn19Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey20 and OdbcKey20 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn20() As String
        Get
            Return SourceColumn20Value
        End Get
        Set(ByVal value As String)
            SourceColumn20Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey21 and OdbcKey21 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn21() As String
        Get
            Return SourceColumn21Value
        End Get
        Set(ByVal value As String)
            SourceColumn21Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey22, which writes the literal attribute "c", and by OdbcKey22, which writes
    ''' through OdbcClear22 or OdbcSet22.
    ''' </summary>
    Public Property SourceColumn22() As String
        Get
            Return SourceColumn22Value
        End Get
        Set(ByVal value As String)
            SourceColumn22Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey23 and OdbcKey23 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn23() As String
        Get
            Return SourceColumn23Value
        End Get
        Set(ByVal value As String)
            SourceColumn23Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey24 and OdbcKey24 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn24() As String
        Get
            Return SourceColumn24Value
        End Get
        Set(ByVal value As String)
            SourceColumn24Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey25 and OdbcKey25 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn25() As String
        Get
            Return SourceColumn25Value
        End Get
        Set(ByVal value As String)
            SourceColumn25Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey26 and OdbcKey26 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn26() As String
        Get
            Return SourceColumn26Value
        End Get
        Set(ByVal value As String)
            SourceColumn26Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey27 and OdbcKey27 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn27() As String
        Get
            Return SourceColumn27Value
        End Get
        Set(ByVal value As String)
            SourceColumn27Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey28 and OdbcKey28 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn28() As String
        Get
            Return SourceColumn28Value
        End Get
        Set(ByVal value As String)
            SourceColumn28Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey29 and OdbcKey29 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn29() As String
        Get
            Return SourceColumn29Value
        End Get
        Set(ByVal value As String)
            SourceColumn29Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey30 and OdbcKey30 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn30() As String
        Get
            Return SourceColumn30Value
        End Get
        Set(ByVal value As String)
            SourceColumn30Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey32 and OdbcKey32 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn32() As String
        Get
            Return SourceColumn32Value
        End Get
        Set(ByVal value As String)
            SourceColumn32Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey33 and OdbcKey33 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn33() As String
        Get
            Return SourceColumn33Value
        End Get
        Set(ByVal value As String)
            SourceColumn33Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey34 and OdbcKey34 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn34() As String
        Get
            Return SourceColumn34Value
        End Get
        Set(ByVal value As String)
            SourceColumn34Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey35 and OdbcKey35 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn35() As String
        Get
            Return SourceColumn35Value
        End Get
        Set(ByVal value As String)
            SourceColumn35Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey36 and OdbcKey36 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn36() As String
        Get
            Return SourceColumn36Value
        End Get
        Set(ByVal value As String)
            SourceColumn36Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey37 and OdbcKey37 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn37() As String
        Get
            Return SourceColumn37Value
        End Get
        Set(ByVal value As String)
            SourceColumn37Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when the discovered domain matches SqlDomain38 or OdbcDomain38. In other domains,
    ''' a name stored here changes nothing.
    ''' </summary>
    Public Property SourceColumn38() As String
        Get
            Return SourceColumn38Value
        End Get
        Set(ByVal value As String)
            SourceColumn38Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when the discovered domain matches SqlDomain39 or OdbcDomain39.
    ''' </summary>
    Public Property SourceColumn39() As String
        Get
            Return SourceColumn39Value
        End Get
        Set(ByVal value As String)
            SourceColumn39Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey40 in the SQL routine and by OdbcKey52 in the ODBC routine, both under the
    ''' plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn40() As String
        Get
            Return SourceColumn40Value
        End Get
        Set(ByVal value As String)
            SourceColumn40Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey41 in the SQL routine and by OdbcKey40 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn41() As String
        Get
            Return SourceColumn41Value
        End Get
        Set(ByVal value As String)
            SourceColumn41Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey42 in the SQL routine and by OdbcKey41 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn42() As String
        Get
            Return SourceColumn42Value
        End Get
        Set(ByVal value As String)
            SourceColumn42Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey43 in the SQL routine and by OdbcKey42 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn43() As String
        Get
            Return SourceColumn43Value
        End Get
        Set(ByVal value As String)
            SourceColumn43Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey44 in the SQL routine and by OdbcKey43 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn44() As String
        Get
            Return SourceColumn44Value
        End Get
        Set(ByVal value As String)
            SourceColumn44Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey45 in the SQL routine and by OdbcKey44 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn45() As String
        Get
            Return SourceColumn45Value
        End Get
        Set(ByVal value As String)
            SourceColumn45Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey46 in the SQL routine and by OdbcKey45 in the ODBC routine.
    ''' </summary>
    Public Property SourceColumn46() As String
        Get
            Return SourceColumn46Value
        End Get
        Set(ByVal value As String)
            SourceColumn46Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey31 and OdbcKey31. Its place in the list of properties has no effect on
    ''' behaviour.
    ''' </summary>
    Public Property SourceColumn31() As String
        Get
            Return SourceColumn31Value
        End Get
        Set(ByVal value As String)
            SourceColumn31Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey47, gated on SqlDomain47, and by OdbcKey46, gated on OdbcDomain46.
    ''' </summary>
    Public Property SourceColumn47() As String
        Get
            Return SourceColumn47Value
        End Get
        Set(ByVal value As String)
            SourceColumn47Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey48, gated on SqlDomain48, and by OdbcKey47, gated on OdbcDomain47.
    ''' </summary>
    Public Property SourceColumn48() As String
        Get
            Return SourceColumn48Value
        End Get
        Set(ByVal value As String)
            SourceColumn48Value = value
        End Set
    End Property

    ''' <summary>
    ''' Names the expiry column. SqlKey49 casts its value to DateTime, while OdbcKey48 parses its
    ''' text and skips the key when the text is empty.
    ''' </summary>
    Public Property SourceColumn49() As String
        Get
            Return SourceColumn49Value
        End Get
        Set(ByVal value As String)
            SourceColumn49Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey51 and by OdbcKey50. Both require "1" or "0" and choose between the reset and
    ''' keep writes.
    ''' </summary>
    Public Property SourceColumn50() As String
        Get
            Return SourceColumn50Value
        End Get
        Set(ByVal value As String)
            SourceColumn50Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey50 and by OdbcKey49. Both require "1" or "0" and set or clear bit &amp;H40.
    ''' </summary>
    Public Property SourceColumn51() As String
        Get
            Return SourceColumn51Value
        End Get
        Set(ByVal value As String)
            SourceColumn51Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey52 and by OdbcKey51. Both require "1" or "0" and set or clear bit &amp;H2.
    ''' </summary>
    Public Property SourceColumn52() As String
        Get
            Return SourceColumn52Value
        End Get
        Set(ByVal value As String)
            SourceColumn52Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey53 and OdbcKey53 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn53() As String
        Get
            Return SourceColumn53Value
        End Get
        Set(ByVal value As String)
            SourceColumn53Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey54 and OdbcKey54 under the plain clear-or-set rule.
    ''' </summary>
    Public Property SourceColumn54() As String
        Get
            Return SourceColumn54Value
        End Get
        Set(ByVal value As String)
            SourceColumn54Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SqlKey55 and OdbcKey55. Both require "1" or "0" and set or clear bit &amp;H10000.
    ''' </summary>
    Public Property SourceColumn55() As String
        Get
            Return SourceColumn55Value
        End Get
        Set(ByVal value As String)
            SourceColumn55Value = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds a 64-bit number from an object that exposes its two halves as properties. The
    ''' properties are read through late-bound reflection, so any object with properties of the
    ''' names in StringTable.HighPartName and StringTable.LowPartName is accepted.
    ''' </summary>
    Private Shared Function DWordToLong(ByVal obj As Object) As Int64
        Dim ObjectType As Type = obj.GetType()
        ' InvokeMember with GetProperty reads the named property. DirectCast then requires that
        ' property to return a boxed Integer, and any other type throws InvalidCastException.
        Dim upperDWord As Integer = DirectCast(ObjectType.InvokeMember(StringTable.HighPartName, Reflection.BindingFlags.GetProperty, Nothing, obj, Nothing), Integer)
        Dim lowerDWord As Integer = DirectCast(ObjectType.InvokeMember(StringTable.LowPartName, Reflection.BindingFlags.GetProperty, Nothing, obj, Nothing), Integer)
        ' The high half is widened to Long and shifted into the upper 32 bits, and the low half is
        ' merged in with Or. For example, halves 3 and 5 give 12884901893.
        Return (CLng(upperDWord) << 32) Or CUInt(lowerDWord)
    End Function

    ''' <summary>
    ''' Escapes filter metacharacters in a value taken from a row, so that row data cannot alter the
    ''' structure of the search filter. The backslash must be replaced first; replacing it later
    ''' would re-escape the backslashes that the other replacements introduce. For example, a(b)*
    ''' becomes a\28b\29\2a. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Row values arrive here through ToString, which turns DBNull into an empty string. The
        ' Nothing check only matters for callers that pass Nothing directly.
        If value Is Nothing Then Return value
        ' The replacements run left to right on the growing result, so the backslashes that later
        ' steps insert are not escaped again. For example, x\* becomes x\5c\2a, and a NUL
        ' character becomes \00.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Each DirectoryMapper has its own settings object, read for server, credentials, key
    ''' attributes and the list of mapping keys. The column mapping, by contrast, is shared by all
    ''' instances.
    ''' </summary>
    Private objDataSource As New DataSourceService

    ''' <summary>
    ''' Shared, so a single counter is kept for the whole process. Neither update routine shown here
    ''' reads or changes it.
    ''' </summary>
    Public Shared ProcessedCount As Integer = 0
    ''' <summary>
    ''' ResultText is Shared and both update routines reset it on entry, so overlapping calls on any
    ''' instances overwrite each other's summary.
    ''' </summary>
    Public Shared ResultText As String = ""
    ''' <summary>
    ''' Shared text kept for the whole process. Neither update routine shown here reads or changes
    ''' it.
    ''' </summary>
    Public Shared DefaultText As String = ""

End Class
