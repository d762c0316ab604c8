' Stand-ins for the maker's own components, which are not to be had here: FENDEVEXExpressions (the
' label expression evaluator and builder), FENDEVEXMapSeries (the map series manager) and
' FENDEVEXExceptionHandler (the error dialog). Only the members that LorvoNia, its example and its
' tests call.
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace FENDEVEXExpressions

    Public Interface IExpressionBuilder
        ''' <summary>Shows the builder; gives the edited expression, or "" when cancelled.</summary>
        Function EditExpression(ByVal pTable As ITable, ByVal sExpression As String, ByVal pElements As Collection, ByVal pTypes As Collection) As String
        ''' <summary>True when every [FIELD] reference is a field of the table and every $$ token is known.</summary>
        Function VerifyExpression(ByVal pTable As ITable, ByVal sExpression As String) As Boolean
    End Interface

    ''' <summary>Expressions are text with [FIELD] references and $$NAME tokens.</summary>
    Public Class FENDEVEXExpressionEvaluator
        Implements IExpressionBuilder

        Private Shared ReadOnly FieldRefs As New Regex("\[([^\]]+)\]")
        Private Shared ReadOnly Tokens As New Regex("\$\$([A-Za-z]+)")
        Private Shared ReadOnly KnownTokens() As String = {"ROW", "COLUMN", "CENTERX", "CENTERY", "ANNOTATION", "DOTS", "NEWLINE"}

        ''' <summary>Each [FIELD] becomes the row's value, each $$NAME the item of pFields under
        ''' NAME; references without a field or item (no table/row, $$DOTS, $$NEWLINE) stay.</summary>
        Public Function MakeLabel(ByVal pTable As ITable, ByVal pRow As IRow, ByVal sExpression As String, ByVal pFields As Collection) As String
            Dim s As String = FieldRefs.Replace(sExpression, Function(m As Match)
                Dim i As Integer = If(pTable Is Nothing OrElse pRow Is Nothing, -1, pTable.FindField(m.Groups(1).Value))
                Return If(i < 0, m.Value, Convert.ToString(pRow.Value(i)))
            End Function)
            Return Tokens.Replace(s, Function(m As Match) If(pFields.Contains(m.Groups(1).Value), Convert.ToString(pFields(m.Groups(1).Value)), m.Value))
        End Function

        Public Function VerifyExpression(ByVal pTable As ITable, ByVal sExpression As String) As Boolean Implements IExpressionBuilder.VerifyExpression
            For Each m As Match In FieldRefs.Matches(sExpression)
                If pTable Is Nothing OrElse pTable.FindField(m.Groups(1).Value) < 0 Then Return False
            Next
            For Each m As Match In Tokens.Matches(sExpression)
                If Array.IndexOf(KnownTokens, m.Groups(1).Value.ToUpperInvariant()) < 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>A dialog: the expression text and a list of the table's [FIELD]s and the
        ''' elements (double-click inserts; the element's description from pTypes shows below).</summary>
        Public Function EditExpression(ByVal pTable As ITable, ByVal sExpression As String, ByVal pElements As Collection, ByVal pTypes As Collection) As String Implements IExpressionBuilder.EditExpression
            Using frm As New Form With {.Text = "Expression", .ClientSize = New Size(420, 300), .FormBorderStyle = FormBorderStyle.FixedDialog}
                Dim txt As New TextBox With {.Name = "txtExpression", .Multiline = True, .Text = sExpression, .Bounds = New Rectangle(8, 8, 404, 70)}
                Dim lst As New ListBox With {.Name = "lstFields", .Bounds = New Rectangle(8, 86, 404, 150)}
                Dim lbl As New Label With {.Name = "lblDescription", .Bounds = New Rectangle(8, 240, 404, 20)}
                Dim ok As New Button With {.Name = "cmdOK", .Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(256, 266, 75, 25)}
                Dim cancel As New Button With {.Name = "cmdCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(337, 266, 75, 25)}
                If pTable IsNot Nothing Then
                    For i As Integer = 0 To pTable.Fields.FieldCount - 1
                        lst.Items.Add("[" & pTable.Fields.Field(i).Name & "]")
                    Next
                End If
                If pElements IsNot Nothing Then
                    For Each e As Object In pElements
                        lst.Items.Add(CStr(e))
                    Next
                End If
                AddHandler lst.SelectedIndexChanged, Sub() lbl.Text = If(pTypes IsNot Nothing AndAlso lst.SelectedItem IsNot Nothing AndAlso pTypes.Contains(lst.SelectedItem), pTypes(lst.SelectedItem), "")
                AddHandler lst.DoubleClick, Sub() If lst.SelectedItem IsNot Nothing Then txt.SelectedText = lst.SelectedItem
                frm.Controls.AddRange(New Control() {txt, lst, lbl, ok, cancel})
                frm.AcceptButton = ok
                frm.CancelButton = cancel
                Return If(frm.ShowDialog() = DialogResult.OK, txt.Text, "")
            End Using
        End Function

    End Class

End Namespace

Namespace FENDEVEXMapSeries

    ''' <summary>Map series settings on the map frame: CustomProperty -> "SelriNexProperties" ->
    ''' "MapSeriesProperties" with "IndexLayerName" (the feature layer of the series pages, in OID
    ''' order) and "CurrentPage" (1-based).</summary>
    Public Class FENDEVEXMapSeriesManager

        Private m_pMapFrame As IMapFrame

        Public Sub Reset()
            m_pMapFrame = Nothing
        End Sub

        Public Sub SetMapFrame(ByVal pMapFrame As IMapFrame)
            m_pMapFrame = pMapFrame
        End Sub

        Public Function IsMapSeriesFrame(ByVal pMapFrame As IMapFrame) As Boolean
            Return SeriesProperties(pMapFrame) IsNot Nothing
        End Function

        Public Function CanDrawPages(ByVal pMapFrame As IMapFrame) As Boolean
            Dim pLayer As IFeatureLayer = IndexLayer(pMapFrame)
            Return pLayer IsNot Nothing AndAlso pLayer.FeatureClass IsNot Nothing AndAlso pLayer.FeatureClass.Search(Nothing, False).NextFeature() IsNot Nothing
        End Function

        Public ReadOnly Property DefaultPage() As Integer
            Get
                Return CInt(SeriesProperties(m_pMapFrame).GetProperty("CurrentPage"))
            End Get
        End Property

        ''' <summary>The pageNumber-th (1-based) feature of the index layer, or Nothing.</summary>
        Public Function GetPageFeature(ByVal pageNumber As Integer) As IFeature
            Dim pCursor As IFeatureCursor = IndexLayer(m_pMapFrame).FeatureClass.Search(Nothing, False)
            Dim pFeature As IFeature = Nothing
            For i As Integer = 1 To pageNumber
                pFeature = pCursor.NextFeature()
                If pFeature Is Nothing Then Exit For
            Next
            Return pFeature
        End Function

        Private Shared Function SeriesProperties(ByVal pMapFrame As IMapFrame) As IPropertySet
            Try
                Dim pProps As IPropertySet = CType(pMapFrame, IElementProperties).CustomProperty
                Return CType(pProps.GetProperty("SelriNexProperties"), IPropertySet).GetProperty("MapSeriesProperties")
            Catch
                Return Nothing
            End Try
        End Function

        Private Shared Function IndexLayer(ByVal pMapFrame As IMapFrame) As IFeatureLayer
            Dim pProps As IPropertySet = SeriesProperties(pMapFrame)
            If pProps Is Nothing OrElse pMapFrame.Map Is Nothing Then Return Nothing
            Dim sName As String = pProps.GetProperty("IndexLayerName")
            For i As Integer = 0 To pMapFrame.Map.LayerCount - 1
                Dim pLayer As IFeatureLayer = FindLayer(pMapFrame.Map.Layer(i), sName)
                If pLayer IsNot Nothing Then Return pLayer
            Next
            Return Nothing
        End Function

        Private Shared Function FindLayer(ByVal pLayer As ILayer, ByVal sName As String) As IFeatureLayer
            If TypeOf pLayer Is IFeatureLayer AndAlso pLayer.Name = sName Then Return pLayer
            If TypeOf pLayer Is ICompositeLayer Then
                Dim pComposite As ICompositeLayer = pLayer
                For i As Integer = 0 To pComposite.Count - 1
                    Dim pFound As IFeatureLayer = FindLayer(pComposite.Layer(i), sName)
                    If pFound IsNot Nothing Then Return pFound
                Next
            End If
            Return Nothing
        End Function

    End Class

End Namespace

Namespace FENDEVEXExceptionHandler

    Public Class HandledExceptionManager

        Public Enum UserErrorDefaultButton
            [Default] = 0
        End Enum

        ''' <summary>A message box with the three texts and the exception's message.</summary>
        Public Shared Function ShowDialog(ByVal whatHappened As String, ByVal howUserAffected As String, ByVal whatUserCanDo As String, ByVal ex As Exception, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As UserErrorDefaultButton) As DialogResult
            Dim sText As String = String.Join(vbCrLf, New String() {whatHappened, howUserAffected, whatUserCanDo, ex?.Message}.Where(Function(t) Not String.IsNullOrWhiteSpace(t)).Select(Function(t) t.Trim()))
            Return MessageBox.Show(sText, "Error", buttons, icon)
        End Function

    End Class

End Namespace
