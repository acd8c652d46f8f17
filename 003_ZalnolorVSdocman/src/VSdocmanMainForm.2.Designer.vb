Partial Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

End Class
