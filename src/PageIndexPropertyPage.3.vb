Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Partial Public Class PageIndexPropertyPage
    Inherits UserControl
    Implements IComPropertyPage

End Class
