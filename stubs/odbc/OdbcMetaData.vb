' Build step for the ODBC stand-ins (not part of the program): Mono's System.Data.dll lacks the
' resource "System.Data.Odbc.OdbcMetaData.xml", so OdbcConnection.GetSchema throws. This copies
' that resource from .NET's published System.Data.Odbc package into a copy of Mono's System.Data.dll
' (args: Mono's System.Data.dll, the package's System.Data.Odbc.dll, the output path).
Imports System.Linq
Imports Mono.Cecil

Module OdbcMetaData
    Sub Main(ByVal args As String())
        Const Name As String = "System.Data.Odbc.OdbcMetaData.xml"
        Dim source As AssemblyDefinition = AssemblyDefinition.ReadAssembly(args(1))
        Dim found As EmbeddedResource = CType(source.MainModule.Resources.First(Function(r) r.Name = Name), EmbeddedResource)
        Dim target As AssemblyDefinition = AssemblyDefinition.ReadAssembly(args(0))
        target.MainModule.Resources.Add(New EmbeddedResource(Name, ManifestResourceAttributes.Public, found.GetResourceData()))
        target.Write(args(2))
    End Sub
End Module
