Partial Class UserProperties
    Inherits System.Windows.Forms.Form

End Class
