' Stand-in for the OLE font type of the host (stdole): a font description that text symbols carry.
Namespace stdole

    Public Interface IFontDisp
        Property Name() As String
        Property Size() As Decimal
        Property Bold() As Boolean
        Property Italic() As Boolean
        Property Underline() As Boolean
    End Interface

    Public Class StdFont
        Implements IFontDisp
        Public Property Name() As String = "Arial" Implements IFontDisp.Name
        Public Property Size() As Decimal = 8D Implements IFontDisp.Size
        Public Property Bold() As Boolean Implements IFontDisp.Bold
        Public Property Italic() As Boolean Implements IFontDisp.Italic
        Public Property Underline() As Boolean Implements IFontDisp.Underline
    End Class

End Namespace
