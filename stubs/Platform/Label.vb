' Platform stand-in (Mono): every label the program builds (its designers write
' System.Windows.Forms.Label) gets this class, which is compiled into the program and so is bound
' before the framework's type of the same name. Its base, in stubs/MonoForms, gives a label that a
' press has hidden no Click from that press, as Windows does and as the message labels' right-click
' cancel expects.
Namespace Global.System.Windows.Forms
    Public Class Label
        Inherits Global.MonoForms.LabelCore
    End Class
End Namespace
