Partial Class Parameters
    Inherits System.Windows.Forms.Form

End Class
