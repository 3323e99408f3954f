Namespace Excel
    Public Class Application
    End Class
    Public Class ApplicationClass
        Inherits Application
    End Class
    Public Class Worksheet
    End Class
    Public Class Range
    End Class
    Public Interface _Application
    End Interface
End Namespace
