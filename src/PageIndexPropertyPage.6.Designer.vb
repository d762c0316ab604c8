Partial Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl

End Class
