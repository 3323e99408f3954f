' Platform stand-in (Mono): every radio button the program builds (its designers write
' System.Windows.Forms.RadioButton) gets this class, which is compiled into the program and so
' is bound before the framework's type of the same name. Its base, in stubs/MonoForms, keeps a
' click from toggling Checked when AutoCheck is off, as Windows does and as the program's Click
' handlers expect.
Namespace Global.System.Windows.Forms
    Public Class RadioButton
        Inherits Global.MonoForms.RadioButtonCore
    End Class
End Namespace
