' Platform stand-in (Mono): the base of the program's RadioButton (stubs/Platform/RadioButton.vb).
' With AutoCheck off a radio button's click must leave Checked alone, so that the program's Click
' handler sets it; Mono's RadioButton.OnClick toggles it anyway. This undoes that toggle before the
' Click event is raised. On .NET the toggle never happens and nothing changes.
Public Class RadioButtonCore
    Inherits System.Windows.Forms.RadioButton

    Private clicking, reverting As Boolean

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        clicking = Not AutoCheck
        Try
            MyBase.OnClick(e)
        Finally
            clicking = False
        End Try
    End Sub

    Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
        If clicking Then
            clicking = False
            reverting = True
            Checked = Not Checked
            reverting = False
        ElseIf Not reverting Then
            MyBase.OnCheckedChanged(e)
        End If
    End Sub
End Class
