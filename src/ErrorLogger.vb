Imports System.IO

''' <summary>
''' Class is defined to create the error log file
''' </summary>
Public Class ErrorLogger
    ''' <summary>
    ''' This value is fixed when the logger is created, so every line written through one instance
    ''' carries that moment. It uses the current culture's format.
    ''' </summary>
    Dim TodayDate As String = (DateTime.Now.ToShortDateString & " " & DateTime.Now.ToLongTimeString & ":"c)
    Dim ErrorLogFileName As String

    Sub New()
        Dim strFilenamedate As String = DateTime.Now.Year.ToString() + DateTime.Now.Month.ToString() + DateTime.Now.Day.ToString()
        ErrorLogFileName = strFilenamedate
    End Sub

    ''' <summary>
    '''Procedures for storing the Exception information to a file
    ''' </summary>
    ''' <param name="sPathName">Log File Path</param>
    ''' <param name="sErrMsg">Error message</param>
    Public Sub AppendLogLine(ByVal sPathName As String, ByVal sErrMsg As String)
        ' No separator is inserted, so sPathName must already end where the file name should
        ' begin.
        Dim FilePath As String = sPathName & StringTable.zk
        If Not System.IO.File.Exists(FilePath) Then
            Dim fs = New FileStream(FilePath, FileMode.Create)
            fs.Close()
            fs = Nothing
        End If
        Dim sw As StreamWriter = New StreamWriter(FilePath, True)
        sw.WriteLine(TodayDate + sErrMsg)
        sw.Flush()
        sw.Close()
        sw.Dispose()
    End Sub

End Class
