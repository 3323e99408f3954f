' Platform stand-in (Mono): the base of the program's Form (stubs/Platform/Form.vb), so that each
' form opens with the client size and control bounds its designer gives, as on Windows:
' - the designer's legacy AutoScaleBaseSize is the measure of its font on Windows, where it matches
'   and nothing is scaled; Mono measures its own font differently and scaled every control on load.
'   The base is taken as this font's measure, so a form is scaled only when its font changes; the
'   same holds for AutoScaleDimensions, which the designer writes before AutoScaleMode;
' - Mono works the window size out of the client size with the window styles of that moment, and the
'   designer sets ClientSize before ControlBox, Text and Menu, which add or drop the title bar and
'   the menu bar. Windows keeps the client size when the window is made; so does this, by working the
'   window size out again with the final styles just before the window is created.
Public Class FormCore
    Inherits System.Windows.Forms.Form

#Disable Warning BC40000 ' the designers' AutoScaleBaseSize is the obsolete scaling this keeps from applying
    Public Overrides Property AutoScaleBaseSize As Size
        Get
            Return MyBase.AutoScaleBaseSize
        End Get
        Set(ByVal value As Size)
            Dim measured = GetAutoScaleSize(Font)
            MyBase.AutoScaleBaseSize = New Size(CInt(Math.Round(measured.Width)), CInt(Math.Round(measured.Height)))
        End Set
    End Property
#Enable Warning BC40000

    Public Shadows Property AutoScaleMode As AutoScaleMode
        Get
            Return MyBase.AutoScaleMode
        End Get
        Set(ByVal value As AutoScaleMode)
            MyBase.AutoScaleMode = value
            MyBase.AutoScaleDimensions = CurrentAutoScaleDimensions
        End Set
    End Property

    Protected Overrides Sub CreateHandle()
        SetClientSizeCore(ClientSize.Width, ClientSize.Height)
        MyBase.CreateHandle()
    End Sub
End Class
