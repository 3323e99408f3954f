' Platform stand-in (Mono): every data grid the program builds (its designers write
' System.Windows.Forms.DataGridView) gets this class, which is compiled into the program and so is
' bound before the framework's type of the same name. Its base, in stubs/MonoForms, validates a
' typed edit, takes the focus when selected or clicked and opens the grid's cell menus on a right
' click as Windows does, as the route calculation's grid handlers expect.
Namespace Global.System.Windows.Forms
    Public Class DataGridView
        Inherits Global.MonoForms.DataGridViewCore
    End Class
End Namespace
