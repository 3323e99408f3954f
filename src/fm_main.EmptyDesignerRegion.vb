Partial Public Class fm_main
    Inherits CommonForm

#Region " Windows フォーム デザイナによって生成されたコード "

#End Region

End Class
