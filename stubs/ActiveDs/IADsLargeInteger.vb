' Stand-in for the ActiveDs COM interop type IADsLargeInteger (Windows' Active DS type library),
' which has no counterpart off Windows: a 64-bit directory value split into two 32-bit halves.
Namespace ActiveDs
    Public Interface IADsLargeInteger
        Property HighPart() As Integer
        Property LowPart() As Integer
    End Interface
End Namespace
