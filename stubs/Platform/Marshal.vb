' Stand-in for the two members of System.Runtime.InteropServices.Marshal that IxleVan calls
' (ReleaseComObject, IsComObject). There is no COM on these machines: the Excel and CAD stand-ins
' hand out plain .NET objects, on which Mono's Marshal.ReleaseComObject throws. This class is
' compiled into IxleVan itself, and VB binds a type declared in the compilation before the
' framework's type of the same full name, so every call site reaches it unchanged.
Namespace Global.System.Runtime.InteropServices

    Public NotInheritable Class Marshal

        ''' <summary>Releases what the object holds of COM: a plain object holds no COM reference,
        ''' so nothing is released and no reference is left (0).</summary>
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            If o Is Nothing Then Throw New ArgumentNullException("o")
            Return 0
        End Function

        ''' <summary>No object here is a COM wrapper.</summary>
        Public Shared Function IsComObject(ByVal o As Object) As Boolean
            If o Is Nothing Then Throw New ArgumentNullException("o")
            Return False
        End Function

    End Class
End Namespace
