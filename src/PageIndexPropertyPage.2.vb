Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.System

<System.Runtime.InteropServices.ProgId("LorvoNia.PageIndexPropertyPage"), ComClass("72476E99-62F7-4BD4-A0A3-81B1F5898CAC", "F4881F89-3E08-45CB-A9F8-CBA6F937463C", "A1F19FE1-6E72-47E6-83C6-3E8499B176E7")> _
Partial Public Class PageIndexPropertyPage
    Inherits UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

End Class
