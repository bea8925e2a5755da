' Stand-in for the licensing library the program calls before it goes on from its first window
' (LicenseControl.Reg.RegStart). The real library and its licence server can't be had here, so this
' one finds no licence for any product: it tells the user and ends the program. It never passes.
Namespace LicenseControl
    Public Class Reg
        Public Shared Sub RegStart(ByVal productCode As String, ByVal mode As Integer)
            System.Windows.Forms.MessageBox.Show("No licence was found for " & productCode & ". The program will close.", productCode, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
            System.Environment.Exit(1)
        End Sub
    End Class
End Namespace
