Public Enum DatabaseType
	''' <summary>
	''' This is the only member, so its underlying value is 0.
	''' </summary>
	SQL_SERVER ' SQL Server driver
End Enum
