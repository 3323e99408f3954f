Namespace zwDrawCAD
    Public Class Tool
    End Class
    Public Class Application
    End Class
    Public Class Document
    End Class
End Namespace
