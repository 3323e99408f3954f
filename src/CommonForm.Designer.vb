Partial Class CommonForm
    Inherits System.Windows.Forms.Form

End Class
