Imports VB = Microsoft.VisualBasic

Partial Public Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

End Class
