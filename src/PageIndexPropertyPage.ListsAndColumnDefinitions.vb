' Fills the property page's lists and builds the column definitions it edits. Layers are sorted
' into the index-layer and annotation-layer combo boxes and their matching collections, with
' composite layers opened recursively. Page layout elements are scanned for map frames twice: once
' keeping every frame and once keeping only frames the map series manager accepts. Column
' definitions live in shared property sets, with m_pColumnsProperties mapping a column key to the
' set MakeColumnProperties builds, and m_pColumnNames, m_pColumnDisplayOrder and
' m_pColumnSortOrder holding names, display order and sort flags. DefineColumns rebuilds those
' three sets and then calls UpdateColumnLists, which copies them into the list boxes.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DisplayUI
Imports FENDEVEXMapSeries
Partial Public Class PageIndexPropertyPage
    Inherits UserControl
    Implements IComPropertyPage

    ''' <summary>
    ''' Refreshes the three column list boxes from the shared property sets. The listing list shows
    ''' the values of m_pColumnNames, while the display and sort lists show the keys of their sets,
    ''' and each list selects its first entry when it has any.
    ''' </summary>
    Private Sub UpdateColumnLists()
        Dim I As Object
        Dim vKeys As Object
        Dim vValues As Object
        Call m_pColumnNames.GetAllProperties(vKeys, vValues)
        lstListingColumns.Items.Clear()
        ' The loop bound is taken from the sort order set, so the name set is expected to hold the
        ' same number of entries; DefineColumns adds the same two keys to both.
        For I = 0 To m_pColumnSortOrder.Count - 1
            Call lstListingColumns.Items.Add(vValues(I))
        Next I
        ' The column properties tab is only usable while a column is listed; with an empty list it
        ' is disabled, since no column is selected to edit.
        If lstListingColumns.Items.Count > 0 Then
            lstListingColumns.SelectedIndex = 0
            SSTabColumnProps.Enabled = True
            ' The handler is called directly after the selection is set, so the column properties
            ' shown follow the first listed column.
            Call lstListingColumns_SelectedIndexChanged(lstListingColumns, New System.EventArgs())
        Else
            SSTabColumnProps.Enabled = False
        End If
        Call m_pColumnDisplayOrder.GetAllProperties(vKeys, vValues)
        lstDisplayOrder.Items.Clear()
        ' For the standard columns each key and its value are the same name, so the display list
        ' shows the same names as the listing list.
        For I = 0 To m_pColumnDisplayOrder.Count - 1
            Call lstDisplayOrder.Items.Add(vKeys(I))
        Next
        If lstDisplayOrder.Items.Count > 0 Then
            lstDisplayOrder.SelectedIndex = 0
        End If
        'sort order
        Call m_pColumnSortOrder.GetAllProperties(vKeys, vValues)
        lstSortOrder.Items.Clear()
        For I = 0 To m_pColumnSortOrder.Count - 1
            Call lstSortOrder.Items.Add(vKeys(I))
            ' The stored value for each key is the Boolean sort flag and becomes the check state.
            ' DefineColumns stores True for both standard columns, so both start checked.
            Call lstSortOrder.SetItemChecked(I, m_pColumnSortOrder.GetProperty(vKeys(I)))
        Next
        If lstSortOrder.Items.Count > 0 Then
            lstSortOrder.SelectedIndex = 0
        End If

    End Sub
    Private Sub AddLayerToLists(ByRef pLayer As ILayer)
        '**********************************************************
        'Purpose: to add the specified layer to the appropriate lists
        '
        'Inputs:    pLayer - layer to add
        '**********************************************************
        If pLayer.Valid = False Then Exit Sub
        ' Feature layers go to the index layer choices. The combo box entry and the m_pIndexLayers
        ' entry are added together, so both grow in the same order and a combo position can be
        ' matched to its layer.
        If TypeOf pLayer Is IFeatureLayer Then
            Call cmbIndexLayer.Items.Add(pLayer.Name)
            Call m_pIndexLayers.Add(pLayer)
        End If
        ' Coverage annotation and FDO graphics layers go to the annotation choices in the same
        ' paired way. The two tests are independent, so a layer that passes both is added to both
        ' lists.
        If (TypeOf pLayer Is ICoverageAnnotationLayer) Or (TypeOf pLayer Is IFDOGraphicsLayer) Then
            Call cmbAnnotationLayer.Items.Add(pLayer.Name)
            Call m_pAnnotationLayers.Add(pLayer)
        End If
    End Sub
    Private Sub GetCompositeLayerLayers(ByRef pCompLayer As ICompositeLayer)
        '**********************************************************
        'Purpose: To add the layers held in a composite layer,
        'including those of nested composite layers, to the lists.
        '
        'Inputs:    pCompLayer - composite layer to search in
        '**********************************************************
        Dim I As Integer

        ' Composite children are handled by recursion rather than added, so only leaf layers reach
        ' AddLayerToLists, however deeply they are nested. Invalid children are skipped, and the
        ' children of an invalid composite are never visited.
        For I = 0 To pCompLayer.Count - 1
            If pCompLayer.Layer(I).Valid Then
                If TypeOf pCompLayer.Layer(I) Is ICompositeLayer Then
                    Call GetCompositeLayerLayers(pCompLayer.Layer(I))
                Else
                    Call AddLayerToLists(pCompLayer.Layer(I))
                End If
            End If
        Next

    End Sub
    Private Sub GetMapSeriesFrames(ByRef PageLayout As IPageLayout)
        '**********************************************************
        'Purpose: To find any map series frames in the page layout
        'and store them.
        '
        'Inputs:    pPageLayout - PageLayout to search in
        '**********************************************************
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pBaseElement As IElement
        Dim pEnumElement As IEnumElement
        Dim pGroupElement As IGroupElement
        Dim pMapFrame As IMapFrame
        Dim I As Object
        pGraphicsContainer = PageLayout
        '  If there is a map frame in the page layout, then
        Call pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next
        ' Map frames are found in three places: as top-level elements, inside an element that is
        ' also an enumeration, and among the direct members of a group element. A group nested
        ' inside a group is not opened.
        Do While Not (pElement Is Nothing)
            If TypeOf pElement Is IMapFrame Then
                pMapFrame = pElement
                ' A frame is stored only when the map series manager both recognises it as a map
                ' series frame and reports that it can draw pages; failing either test keeps it
                ' out of m_pMapSeriesFrames.
                If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                    If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                        Call m_pMapSeriesFrames.Add(pMapFrame)
                    End If
                End If
            ElseIf TypeOf pElement Is IEnumElement Then
                pEnumElement = pElement
                ' The nested enumeration is reset too, so its members are read from the first.
                pEnumElement.Reset()
                pBaseElement = pEnumElement.Next
                Do While Not (pBaseElement Is Nothing)
                    If TypeOf pBaseElement Is IMapFrame Then
                        pMapFrame = pBaseElement
                        If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                            If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                                Call m_pMapSeriesFrames.Add(pMapFrame)
                            End If
                        End If
                    End If
                    pBaseElement = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is IGroupElement Then
                pGroupElement = pElement
                ' Group members are read by index from 0 to ElementCount - 1, so an empty group
                ' runs no iterations.
                For I = 0 To pGroupElement.ElementCount - 1
                    pBaseElement = pGroupElement.Element(I)
                    If TypeOf pBaseElement Is IMapFrame Then
                        pMapFrame = pBaseElement
                        If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                            If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                                Call m_pMapSeriesFrames.Add(pMapFrame)
                            End If
                        End If
                    End If
                Next
            End If
            pElement = pGraphicsContainer.Next
        Loop
    End Sub
    Private Sub GetDataFrames(ByRef PageLayout As IPageLayout)
        '**********************************************************
        'Purpose: To find any data frames in the page layout
        'and store them.
        '
        'Inputs:    pPageLayout - PageLayout to search in
        '**********************************************************
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pBaseElement As IElement
        Dim pEnumElement As IEnumElement
        Dim pGroupElement As IGroupElement
        Dim pMapFrame As IMapFrame
        Dim I As Object

        ' This is the same walk as GetMapSeriesFrames, but every map frame found is stored in
        ' m_pDataFrames with no map series test. A map series frame therefore appears in both
        ' collections when both scans run.
        pGraphicsContainer = PageLayout
        '  If there is a map frame in the page layout, then
        Call pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next
        Do While Not (pElement Is Nothing)
            If TypeOf pElement Is IMapFrame Then
                pMapFrame = pElement
                Call m_pDataFrames.Add(pMapFrame)
            ElseIf TypeOf pElement Is IEnumElement Then
                pEnumElement = pElement
                pEnumElement.Reset()
                pBaseElement = pEnumElement.Next
                Do While Not (pBaseElement Is Nothing)
                    If TypeOf pBaseElement Is IMapFrame Then
                        pMapFrame = pBaseElement
                        Call m_pDataFrames.Add(pMapFrame)
                    End If
                    pBaseElement = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is IGroupElement Then
                pGroupElement = pElement
                For I = 0 To pGroupElement.ElementCount - 1
                    pBaseElement = pGroupElement.Element(I)
                    If TypeOf pBaseElement Is IMapFrame Then
                        pMapFrame = pBaseElement
                        Call m_pDataFrames.Add(pMapFrame)
                    End If
                Next
            End If
            pElement = pGraphicsContainer.Next
        Loop
    End Sub
    Private Function MakeColumnProperties(ByVal ColumnName As String, ByVal Expression As String, ByVal Break As Boolean) As IPropertySet
        '*********************************************************************
        'Purpose: Creates a set of properties to describe a column
        '
        'Inputs:    ColumnName - name of column
        '           Expression - Expression for column
        '
        'Returns: a property set of description properties
        '*********************************************************************
        Dim pColumnFontSymbol As ISymbol
        Dim bColumnBackground As Boolean
        Dim pBackgroundSymbol As ISymbol
        Dim bAlternateBackground As Boolean
        Dim pAlternateBackgroundSymbol As ISymbol
        Dim dColumnWidth As Double
        Dim dMarginTop As Double, dMarginBottom As Double, dMarginLeft As Double, dMarginRight As Double
        Dim sAlignment As String
        Dim bBreakColumn As Boolean
        Dim bBreakHeading As Boolean
        Dim bShowMissingLetters As Boolean
        Dim pClone As IClone
        Dim dBreakSpacing As Double
        Dim pBreakFontSymbol As ISymbol
        Dim sTitle As String
        Dim bShowTitle As Boolean
        Dim pTitleFontSymbol As ISymbol
        Dim pTitleBackgroundSymbol As ISymbol
        Dim sTitleAlignment As String

        Dim pColumnSymbol As ITextSymbol
        Dim pColorBk As IColor
        Dim pIFont As stdole.IFontDisp
        Dim pPropSet As IPropertySet
        Dim pBackgroundFill As IFillSymbol

        ' Column defaults come from two sources: with no current column font symbol, fixed values
        ' are built here; otherwise the current m_pTmp symbols and form fields are used. The other
        ' m_pTmp symbols are cloned in the second branch without a Nothing check, so they must be
        ' set whenever m_pTmpColumnFontSymbol is.
        If m_pTmpColumnFontSymbol Is Nothing Then
            'set default properties
            'column
            pIFont = New stdole.StdFont
            ' Default body text is 10 point Helvetica in black, centred vertically and aligned
            ' left. The column background is on with a white fill, and the alternate row fill is
            ' light grey but switched off.
            pIFont.Size = 10
            pIFont.Name = "Helvetica"
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(0, 0, 0)
            pColumnSymbol = New TextSymbol
            pColumnSymbol.Font = pIFont
            pColumnSymbol.Color = pColorBk
            pColumnSymbol.Text = pIFont.Name & " " & Str(pColumnSymbol.Size)
            pColumnSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
            pColumnSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pColumnFontSymbol = pColumnSymbol
            bColumnBackground = True
            bAlternateBackground = False
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(255, 255, 255)
            pBackgroundFill = New SimpleFillSymbol
            pBackgroundFill.Color = pColorBk
            pBackgroundSymbol = pBackgroundFill
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(225, 225, 225)
            pBackgroundFill = New SimpleFillSymbol
            pBackgroundFill.Color = pColorBk
            pAlternateBackgroundSymbol = pBackgroundFill
            ' Widths and margins are in inches, as noted in the other branch: a 2 inch column with
            ' 0.05 inch on each side.
            dColumnWidth = 2
            dMarginTop = 0.05
            dMarginBottom = 0.05
            dMarginLeft = 0.05
            dMarginRight = 0.05
            sAlignment = "Left"
            ' Break only decides the two break flags. ShowMissingLetters is False in either case,
            ' and in both branches.
            If Break Then
                bBreakColumn = True
                bBreakHeading = True
                bShowMissingLetters = False
            Else
                bBreakColumn = False
                bBreakHeading = False
                bShowMissingLetters = False
            End If

            dBreakSpacing = 0.1 ' in inches
            'set default break font symbol
            pIFont = New stdole.StdFont
            pIFont.Size = 10
            pIFont.Name = "Helvetica"
            pIFont.Bold = True
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(0, 0, 0)
            pColumnSymbol = New TextSymbol
            pColumnSymbol.Font = pIFont
            pColumnSymbol.Color = pColorBk
            pColumnSymbol.Text = pIFont.Name & " " & Str(pColumnSymbol.Size)
            pColumnSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
            pColumnSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pBreakFontSymbol = pColumnSymbol

            'title group
            sTitle = ColumnName
            bShowTitle = True
            pIFont = New stdole.StdFont
            pIFont.Size = 12
            pIFont.Name = "Helvetica"
            pIFont.Bold = True
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(0, 0, 0)
            pColumnSymbol = New TextSymbol
            pColumnSymbol.Font = pIFont
            pColumnSymbol.Color = pColorBk
            pColumnSymbol.Text = pIFont.Name & " " & Str(pColumnSymbol.Size)
            pColumnSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
            pColumnSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTitleFontSymbol = pColumnSymbol
            pColorBk = New RgbColor
            pColorBk.RGB = RGB(225, 225, 225)
            pBackgroundFill = New SimpleFillSymbol
            pBackgroundFill.Color = pColorBk
            pTitleBackgroundSymbol = pBackgroundFill
            sTitleAlignment = "Left"
        Else
            'use current default
            'column
            'use column properties not set columns header
            ' Each symbol is cloned so the column owns its own copy and later edits to the shared
            ' m_pTmp symbols do not change columns already built.
            pClone = m_pTmpColumnFontSymbol
            pColumnFontSymbol = pClone.Clone
            ' The background switches are read from the check boxes, so a column built here takes
            ' whatever the page currently shows.
            bColumnBackground = (chkColumnBackground.CheckState = CheckState.Checked)
            bAlternateBackground = (chkAlternateBackground.CheckState = CheckState.Checked)
            pClone = m_pTmpBackgroundSymbol
            pBackgroundSymbol = pClone.Clone
            pClone = m_pTmpAlternateBackgroundSymbol
            pAlternateBackgroundSymbol = pClone.Clone
            dColumnWidth = 2 ' in inches
            dMarginTop = 0.05 ' in inches
            dMarginBottom = 0.05 ' in inches
            dMarginLeft = 0.05 ' in inches
            dMarginRight = 0.05 ' in inches
            ' Each text box replaces its default only when IsNumeric accepts it. A width of "1.5"
            ' gives 1.5, while "abc" leaves the width at 2.
            If IsNumeric(txtColumnWidth.Text) Then dColumnWidth = CDbl(txtColumnWidth.Text)
            If IsNumeric(txtTopMargin.Text) Then dMarginTop = CDbl(txtTopMargin.Text)
            If IsNumeric(txtBottomMargin.Text) Then dMarginBottom = CDbl(txtBottomMargin.Text)
            If IsNumeric(txtLeftMargin.Text) Then dMarginLeft = CDbl(txtLeftMargin.Text)
            If IsNumeric(txtRightMargin.Text) Then dMarginRight = CDbl(txtRightMargin.Text)
            ' Alignment is copied as the combo box text, so whatever text the combo holds becomes
            ' the stored value.
            sAlignment = cmbAlignment.Text

            If Break Then
                bBreakColumn = True
                bBreakHeading = True
                bShowMissingLetters = False
            Else
                bBreakColumn = False
                bBreakHeading = False
                bShowMissingLetters = False
            End If
            ' Break spacing falls back to 0.1 inch when the box is not numeric, the same value the
            ' first branch uses.
            If IsNumeric(txtBreakSpacing.Text) Then
                dBreakSpacing = CDbl(txtBreakSpacing.Text)
            Else
                dBreakSpacing = 0.1 ' in inches 
            End If
            'break font
            pClone = m_pTmpBreakFontSymbol
            pBreakFontSymbol = pClone.Clone

            'title
            sTitle = ColumnName
            bShowTitle = True
            pClone = m_pTmpTitleFontSymbol
            pTitleFontSymbol = pClone.Clone
            pClone = m_pTmpTitleBackgroundSymbol
            pTitleBackgroundSymbol = pClone.Clone
            sTitleAlignment = cmbTitleAlignment.Text
        End If

        ' Each value is stored under a fixed name in a new property set, with Version 1 stored
        ' alongside. The symbols stored are either newly built or clones, never the shared m_pTmp
        ' symbols themselves.
        pPropSet = New PropertySet
        pPropSet.SetProperty("Expression", Expression)
        pPropSet.SetProperty("ColumnFontSymbol", pColumnFontSymbol)
        pPropSet.SetProperty("ColorBackground", bColumnBackground)
        pPropSet.SetProperty("BackgroundSymbol", pBackgroundSymbol)
        pPropSet.SetProperty("AlternateBackground", bAlternateBackground)
        pPropSet.SetProperty("AlternateBackgroundSymbol", pAlternateBackgroundSymbol)
        pPropSet.SetProperty("ColumnWidth", dColumnWidth)
        pPropSet.SetProperty("MarginTop", dMarginTop)
        pPropSet.SetProperty("MarginBottom", dMarginBottom)
        pPropSet.SetProperty("MarginLeft", dMarginLeft)
        pPropSet.SetProperty("MarginRight", dMarginRight)
        pPropSet.SetProperty("Alignment", sAlignment)
        pPropSet.SetProperty("BreakColumn", bBreakColumn)
        pPropSet.SetProperty("BreakHeading", bBreakHeading)
        pPropSet.SetProperty("ShowMissingLetters", bShowMissingLetters)
        pPropSet.SetProperty("BreakSpacing", dBreakSpacing)
        pPropSet.SetProperty("BreakFontSymbol", pBreakFontSymbol)
        pPropSet.SetProperty("Title", sTitle)
        pPropSet.SetProperty("ShowTitle", bShowTitle)
        pPropSet.SetProperty("TitleFontSymbol", pTitleFontSymbol)
        pPropSet.SetProperty("TitleBackgroundSymbol", pTitleBackgroundSymbol)
        pPropSet.SetProperty("TitleAlignment", sTitleAlignment)
        pPropSet.SetProperty("Version", 1)

        MakeColumnProperties = pPropSet
    End Function
    Private Function GetFileName(ByVal sPath As String) As String
        '****************************************************
        'Purpose: To get filename from fully qualified pathname
        '
        'Inputs:    sPath - pathname to deconstruct
        '
        'Returns:   filename
        '****************************************************
        Dim sDelim As String
        Dim sName As String
        Dim sSplit() As String

        ' The path is split on backslashes and the last piece is kept: "C:\maps\a.mxd" gives
        ' "a.mxd", and a path with no backslash comes back whole.
        sDelim = "\"
        sSplit = Split(sPath, sDelim)
        sName = sSplit(UBound(sSplit))

        GetFileName = sName
    End Function
    Private Function RemoveFileName(ByVal sPath As String) As String
        '****************************************************
        'Purpose: To get pathname from fully qualified pathname
        '
        'Inputs:    sPath - pathname to deconstruct
        '
        'Returns:   pathname
        '****************************************************
        Dim sDelim As String
        Dim I As Short
        Dim sPName As String
        Dim sSplit() As String

        sDelim = "\"
        ' Every piece but the last is rejoined with backslashes. Joining only starts once sPName
        ' is non-empty, so empty leading pieces are dropped. "C:\maps\a.mxd" gives "C:\maps", and
        ' a bare file name leaves no folder part.
        sSplit = Split(sPath, sDelim)
        sPName = ""
        For I = 0 To UBound(sSplit) - 1
            If sPName = "" Then
                sPName = sSplit(I)
            Else
                sPName = sPName & "\" & sSplit(I)
            End If
        Next
        ' UNC paths lose their leading "\\" in the join, so it is put back. "\\server\share\a.mxd"
        ' splits to "", "", "server", "share", "a.mxd", joins to "server\share", and returns
        ' "\\server\share".
        If Strings.Left(sPath, 2) = "\\" Then sPName = "\\" & sPName

        RemoveFileName = sPName
    End Function
    Private Sub DefineColumns()
        '*******************************************************
        'Purpose: To assign names to columns
        '*******************************************************
        Dim pColumnProps As IPropertySet
        'define standard columns:
        'Listing, Grid

        m_pColumnNames = New PropertySet
        ' The name, display order and sort order sets are replaced, but m_pColumnsProperties is
        ' not. The Listing and Grid entries are overwritten in it, while any other keys it already
        ' holds stay.
        m_pColumnDisplayOrder = New PropertySet
        m_pColumnSortOrder = New PropertySet
        ' The Listing column differs only in its expression: empty when listings come from the
        ' source feature, "$$ANNOTATION" otherwise. It is built with breaks on.
        If optListingSourceFeature.Checked Then
            pColumnProps = MakeColumnProperties("Listing", "", True)
            Call m_pColumnsProperties.SetProperty("Listing", pColumnProps)
            Call m_pColumnNames.SetProperty("Listing", "Listing")
            Call m_pColumnDisplayOrder.SetProperty("Listing", "Listing")
            Call m_pColumnSortOrder.SetProperty("Listing", True)
        Else
            pColumnProps = MakeColumnProperties("Listing", "$$ANNOTATION", True)
            Call m_pColumnsProperties.SetProperty("Listing", pColumnProps)
            Call m_pColumnNames.SetProperty("Listing", "Listing")
            Call m_pColumnDisplayOrder.SetProperty("Listing", "Listing")
            Call m_pColumnSortOrder.SetProperty("Listing", True)
        End If
        ' Grid uses the expression "$$ROW-$$COLUMN" with breaks off; like Listing, it is stored
        ' with a sort flag of True.
        pColumnProps = MakeColumnProperties("Grid", "$$ROW-$$COLUMN", False)
        Call m_pColumnsProperties.SetProperty("Grid", pColumnProps)
        Call m_pColumnNames.SetProperty("Grid", "Grid")
        Call m_pColumnDisplayOrder.SetProperty("Grid", "Grid")
        Call m_pColumnSortOrder.SetProperty("Grid", True)

        ' m_bInitializing is held True while the lists are refilled. It is cleared before the
        ' selection handler is called once more, so that last call runs with the flag off.
        m_bInitializing = True
        'populate starting lists
        Call UpdateColumnLists()
        m_bInitializing = False
        Call lstListingColumns_SelectedIndexChanged(lstListingColumns, New System.EventArgs())
    End Sub
End Class
