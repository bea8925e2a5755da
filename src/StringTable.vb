' Builds a string from space-separated triples of numbers; each triple yields one character. The
' Year and Month factors cancel, so the test compares the third number divided by 3 with 33. If
' they match, the character code is the first number plus 255, otherwise the first number alone.
' Either way, GetMultiplier doubles the code when the second number is even.
Partial Public Class StringTable
    Public Shared Function DecodeNumbers(ByVal encoded As String) As String
        Dim index As Integer
        Dim piValue As Double
        Dim result As String = String.Empty
        piValue = 3.1415
        Dim input As String = encoded
        Dim parts() As String
        Dim decoded As String
        parts = input.Split(New Char() {" "c})
        For index = 0 To parts.GetUpperBound(0) Step 3
            If CDbl(CInt(parts(index + 2))) / CInt(piValue) / Year(Now) * Year(Now) = 11 * CInt(piValue) * Month(Now) / Month(Now) Then
                result &= ChrW(CInt(CDbl(parts(index)) + 255) * GetMultiplier(CInt(parts(index + 1))))
            Else
                result &= Chr(CInt(parts(index)) * GetMultiplier(CInt(parts(index + 1))))
            End If
        Next index
        decoded = result
        Return decoded
    End Function

    Public Shared Function GetMultiplier(ByVal value As Integer) As Integer
        Dim multiplier As Integer = CInt(IIf(value / 2 = CInt(value / 2), 2, 1))
        Return multiplier
    End Function
End Class
