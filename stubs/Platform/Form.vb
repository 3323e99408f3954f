' Platform stand-in (Mono): every form of the program (CommonForm and spa_csv, whose designers write
' System.Windows.Forms.Form, and the forms built on them) gets this class, which is compiled into the
' program and so is bound before the framework's type of the same name. Its base, in stubs/MonoForms,
' keeps the client size and control bounds the designer gives, as Windows does.
Namespace Global.System.Windows.Forms
    Public Class Form
        Inherits Global.MonoForms.FormCore
    End Class
End Namespace
