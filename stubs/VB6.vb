' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not to be had
' here): only Format, which hands on to Microsoft.VisualBasic.Strings.Format.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Global.Microsoft.VisualBasic.Strings.Format(Expression, Style)
        End Function

    End Module

End Namespace
