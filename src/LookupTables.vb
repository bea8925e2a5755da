''' <summary>
''' Keeps three shared string-to-integer dictionaries that any code in the same assembly can reach.
''' </summary>
Friend Class LookupTables
	Friend Shared StringIntMapOne As System.Collections.Generic.Dictionary(Of String, Integer)
	Friend Shared StringIntMapTwo As System.Collections.Generic.Dictionary(Of String, Integer)
	Friend Shared StringIntMapThree As System.Collections.Generic.Dictionary(Of String, Integer)
End Class
