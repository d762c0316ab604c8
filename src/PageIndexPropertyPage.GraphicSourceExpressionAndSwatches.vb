' Handles part of the page-index property page: picking which source the index listing comes from,
' editing the listing expression, and letting clicks on preview pictures act like their buttons.
' The radio handler writes the shared fields m_sLayerName, m_bValidLayer and m_lListingSource and
' then calls UpdateProperties, so those fields must be set before that call. cmdExpression_Click
' later reads m_lListingSource and m_bValidDataFrame to decide which placeholder tokens to offer,
' so it depends on the radio handler having run first. With Option Strict Off, calls such as
' sender.Checked and the interface casts are resolved at run time.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DisplayUI
Imports ESRI.ArcGIS.ADF

Partial Public Class PageIndexPropertyPage
	Inherits System.Windows.Forms.UserControl
	Implements ESRI.ArcGIS.Framework.IComPropertyPage

    Private Sub optListingSourceGraphic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optListingSourceGraphic.CheckedChanged

        ' sender is typed as Object, so Checked is resolved at run time. A radio button raises
        ' CheckedChanged both when it is cleared and when it is set, and this test skips the
        ' clearing event.
        If sender.Checked Then
            ' While m_bInitializing is set, the radio state is being set in code, so the handler
            ' returns without touching the layer name, the validity flag or the properties.
            If m_bInitializing Then
                Exit Sub
            Else
                ' Each branch copies its own combo's text into m_sLayerName, treats the layer as
                ' valid unless the text is the "<None>" placeholder, enables only that combo, and
                ' records the source. For example, if cmbLabelLayer shows "<None>", m_bValidLayer
                ' becomes False.
                If optListingSourceFeature.Checked Then
                    m_sLayerName = cmbIndexLayer.Text
                    If cmbIndexLayer.Text <> "<None>" Then
                        m_bValidLayer = True
                    Else
                        m_bValidLayer = False
                    End If
                    cmbIndexLayer.Enabled = True
                    cmbAnnotationLayer.Enabled = False
                    cmbLabelLayer.Enabled = False
                    m_lListingSource = enumListingSource.Layer

                ElseIf optListingSourceAnno.Checked Then
                    m_sLayerName = cmbAnnotationLayer.Text
                    If cmbAnnotationLayer.Text <> "<None>" Then
                        m_bValidLayer = True
                    Else
                        m_bValidLayer = False
                    End If
                    cmbIndexLayer.Enabled = False
                    cmbAnnotationLayer.Enabled = True
                    cmbLabelLayer.Enabled = False
                    m_lListingSource = enumListingSource.Annotation
                ElseIf optListingSourceGraphic.Checked Then
                    m_sLayerName = cmbLabelLayer.Text
                    If cmbLabelLayer.Text <> "<None>" Then
                        m_bValidLayer = True

                    Else
                        m_bValidLayer = False
                    End If
                    cmbIndexLayer.Enabled = False
                    cmbAnnotationLayer.Enabled = False
                    cmbLabelLayer.Enabled = True
                    m_lListingSource = enumListingSource.Graphics
                End If

                ' The second tab is enabled only when both the data frame and the layer are valid.
                ' For example, a valid frame with a "<None>" layer gives False Or... True, so the
                ' tab is disabled.
                If m_bValidDataFrame = False Or m_bValidLayer = False Then
                    SSTabPageIndexProperties.TabPages(1).Enabled = False
                Else
                    SSTabPageIndexProperties.TabPages(1).Enabled = True
                End If
                ' This runs after all the fields above are assigned, so UpdateProperties sees the
                ' newly chosen source and layer.
                UpdateProperties()
            End If
        End If
    End Sub

    Private Sub cmdExpression_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExpression.Click
        '(SSTabPageIndexProperties is used to move the focus away from the text box in the expression field)
        SSTabPageIndexProperties.Focus()

        ' pExpressionElements lists the placeholder tokens in the order they are offered.
        ' pExpressionTypes holds a description for each token, keyed by the token itself, so each
        ' token may be added only once because a Collection rejects a duplicate key.
        Dim pExpressionElements As Collection
        Dim pExpressionTypes As Collection
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDisplayTable As ESRI.ArcGIS.Carto.IDisplayTable
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim sExpression As String
        pExpressionElements = New Collection
        pExpressionTypes = New Collection

        ' Nothing happens unless the data frame is valid and the source is one of the three
        ' handled values.
        If m_bValidDataFrame Then
            If m_lListingSource = enumListingSource.Layer Then
                'build up the expression elements and types
                pExpressionElements.Add("$$ROW")
                pExpressionElements.Add("$$COLUMN")
                pExpressionElements.Add("$$CENTERX")
                pExpressionElements.Add("$$CENTERY")
                pExpressionElements.Add("$$DOTS")
                '
                pExpressionTypes.Add("Grid row name for index item", "$$ROW")
                ' The second argument is the Collection key, which ties each description to the
                ' token added to pExpressionElements with the same text.
                pExpressionTypes.Add("Grid column name for index item", "$$COLUMN")
                pExpressionTypes.Add("Feature Center (or Mid-point) X Coordinate", "$$CENTERX")
                pExpressionTypes.Add("Feature Center (or Mid-point) Y Coordinate", "$$CENTERY")
                pExpressionTypes.Add("Expand text to column width using dots. (i.e. 'Main St......3')", "$$DOTS")

                ' Only the feature-layer case passes a real table to the builder. The other cases
                ' pass Nothing and offer only the tokens.
                If cmbIndexLayer.Text <> "<None>" Then
                    ' The lookup uses the combo's zero-based SelectedIndex directly, so the
                    ' entries of m_pIndexLayers must be in the same order as the combo's items.
                    pLayer = m_pIndexLayers.Item(cmbIndexLayer.SelectedIndex)
                    ' Assigning the feature layer to an IDisplayTable variable queries that
                    ' interface at run time. Its DisplayTable is the table handed to the builder.
                    pDisplayTable = pLayer
                    pTable = pDisplayTable.DisplayTable
                    sExpression = m_pExpressionBuilder.EditExpression(pTable, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    ' An empty result from EditExpression leaves the current expression text
                    ' unchanged. The same rule is applied after every EditExpression call below.
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If
                Else
                    ' With no index layer chosen, the builder is still opened on the current text,
                    ' but with no table.
                    sExpression = m_pExpressionBuilder.EditExpression(Nothing, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If
                End If
            ElseIf m_lListingSource = enumListingSource.Annotation Then 'listing from an anno layer
                'build up the expression elements and types
                pExpressionElements.Add("$$ROW")
                pExpressionElements.Add("$$COLUMN")
                pExpressionElements.Add("$$CENTERX")
                pExpressionElements.Add("$$CENTERY")
                pExpressionElements.Add("$$DOTS")
                '
                pExpressionTypes.Add("Grid row name for index item", "$$ROW")
                pExpressionTypes.Add("Grid column name for index item", "$$COLUMN")
                ' These descriptions differ from the feature-layer case only in saying
                ' "Annotation" instead of "Feature".
                pExpressionTypes.Add("Annotation Center (or Mid-point) X Coordinate", "$$CENTERX")
                pExpressionTypes.Add("Annotation Center (or Mid-point) Y Coordinate", "$$CENTERY")
                pExpressionTypes.Add("Expand text to column width using dots. (i.e. 'Main St......3')", "$$DOTS")

                If cmbAnnotationLayer.Text <> "<None>" Then
                    ' The $$ANNOTATION token is offered only when a specific annotation layer is
                    ' chosen. It is added after the five common tokens, so it appears last.
                    pExpressionElements.Add("$$ANNOTATION")
                    pExpressionTypes.Add("Annotation label text", "$$ANNOTATION")
                    sExpression = m_pExpressionBuilder.EditExpression(Nothing, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If

                Else 'must be from overall anno
                    ' Without a chosen annotation layer, the same five tokens are offered and
                    ' $$ANNOTATION is left out.
                    sExpression = m_pExpressionBuilder.EditExpression(Nothing, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If
                End If
            ElseIf m_lListingSource = enumListingSource.Graphics Then 'listing from graphic labels
                'build up the expression elements and types
                pExpressionElements.Add("$$ROW")
                pExpressionElements.Add("$$COLUMN")
                pExpressionElements.Add("$$CENTERX")
                pExpressionElements.Add("$$CENTERY")
                pExpressionElements.Add("$$DOTS")
                '
                pExpressionTypes.Add("Grid row name for index item", "$$ROW")
                pExpressionTypes.Add("Grid column name for index item", "$$COLUMN")
                pExpressionTypes.Add("Annotation Center (or Mid-point) X Coordinate", "$$CENTERX")
                pExpressionTypes.Add("Annotation Center (or Mid-point) Y Coordinate", "$$CENTERY")
                pExpressionTypes.Add("Expand text to column width using dots. (i.e. 'Main St......3')", "$$DOTS")

                If cmbLabelLayer.Text <> "<None>" Then
                    ' As in the annotation case, the extra label-text token is offered only when
                    ' cmbLabelLayer names a layer.
                    pExpressionElements.Add("$$ANNOTATION")
                    pExpressionTypes.Add("Annotation label text", "$$ANNOTATION")
                    sExpression = m_pExpressionBuilder.EditExpression(Nothing, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If

                Else 'must be from overall anno
                    ' With no label layer chosen, only the five common tokens are offered.
                    sExpression = m_pExpressionBuilder.EditExpression(Nothing, txtExpression.Text, pExpressionElements, pExpressionTypes)
                    If sExpression <> "" Then
                        txtExpression.Text = sExpression
                    Else
                        'do nothing
                    End If
                End If


            End If
        End If
    End Sub
    '
    'graphic color bar events
    '
    Private Sub picColumnFont_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picColumnFont.MouseClick
        ' Each preview picture passes its click to the matching button's handler only while that
        ' button is enabled, so the picture does nothing when the button is disabled.
        If cmdColumnFont.Enabled Then
            ' The button is passed as sender together with a new, empty EventArgs, so the handler
            ' receives the same arguments a real button click would give it.
            Call cmdColumnFont_Click(cmdColumnFont, New System.EventArgs())
        End If
    End Sub

    Private Sub picBackgroundSymbol_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picBackgroundSymbol.MouseClick
        ' The background-symbol picture follows the same rule and defers to
        ' cmdColumnBackgroundsymbol being enabled.
        If cmdColumnBackgroundsymbol.Enabled Then
            Call cmdColumnBackgroundsymbol_Click(cmdColumnBackgroundsymbol, New System.EventArgs())
        End If
    End Sub

    Private Sub picAlternateBackgroundSymbol_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picAlternateBackgroundSymbol.MouseClick
        ' The alternate-background picture uses its own button's enabled state, separate from the
        ' main background picture's button.
        If cmdAlternateBackgroundSymbol.Enabled Then
            Call cmdAlternateBackgroundSymbol_Click(cmdAlternateBackgroundSymbol, New System.EventArgs())
        End If
    End Sub

    Private Sub picBreakFont_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picBreakFont.MouseClick
        ' The break-font picture opens the same editor as cmdBreakFont, and only while that button
        ' is enabled.
        If cmdBreakFont.Enabled Then
            Call cmdBreakFont_Click(cmdBreakFont, New System.EventArgs())
        End If
    End Sub

    Private Sub picTitleFont_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picTitleFont.MouseClick
        ' The title-font picture behaves the same way, forwarding to cmdTitleFont_Click.
        If cmdTitleFont.Enabled Then
            Call cmdTitleFont_Click(cmdTitleFont, New System.EventArgs())
        End If
    End Sub

    Private Sub picTitleBackground_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picTitleBackground.MouseClick
        ' The title-background picture is the last forwarding handler, and it also checks its
        ' button's enabled state first.
        If cmdTitleBackground.Enabled Then
            Call cmdTitleBackground_Click(cmdTitleBackground, New System.EventArgs())
        End If
    End Sub


End Class
