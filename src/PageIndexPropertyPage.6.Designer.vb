<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl

End Class
