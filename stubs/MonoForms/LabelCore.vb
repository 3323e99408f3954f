' Platform stand-in (Mono): the base of the program's Label (stubs/Platform/Label.vb). Windows
' raises a control's Click only when the button comes up over the window it went down on, and a
' window hidden while the button is down has lost that press. Mono raises Click on the button-up
' whatever happened in between, so a message label hidden by its MouseDown handler (a right click
' that cancels) got a Click too and confirmed what was just cancelled. A label hidden during a
' press gets no Click from it here.
Public Class LabelCore
    Inherits System.Windows.Forms.Label

    Private pressed, hiddenByPress As Boolean

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        pressed = True
        hiddenByPress = False
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If pressed AndAlso Not Visible Then hiddenByPress = True
        MyBase.OnVisibleChanged(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If Not hiddenByPress Then MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        If Not hiddenByPress Then MyBase.OnMouseClick(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        pressed = False
    End Sub
End Class
