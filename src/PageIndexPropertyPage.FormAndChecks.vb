' Moves the page index settings between this property page's controls and its stored members, and
' validates the column definitions. PopulateForm rebuilds every list from the running ArcMap
' document and the m_ fields, restores earlier choices by name, then runs CheckColumnExpressions
' and CheckColumnSizing. UpdateProperties later reads the controls back into m_PageIndexProperties
' and notifies the page site. Four validity flags are set during population and by the checks:
' m_bValidDataFrame, m_bValidLayer, m_bValidColumnDefinitions and m_bValidSizing. UpdateProperties
' combines them into CanDrawIndex. PopulateForm must run before either check, because it creates
' the expression evaluator they call.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Imports FENDEVEXMapSeries
Imports FENDEVEXExpressions

Partial Public Class PageIndexPropertyPage
    Inherits UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

#Region "Methods"

    ''' <summary>
    ''' Each call starts from new evaluator objects and empty collections, and every combo begins
    ''' with a single "&lt;None&gt;" entry at index 0. Nothing from an earlier call survives, and
    ''' index 0 in these combos means no choice.
    ''' </summary>
    Private Sub PopulateForm()
        m_pMapSeriesManager = New FENDEVEXMapSeriesManager
        m_pExpressionBuilder = New FENDEVEXExpressionEvaluator

        m_pDataFrames = New Collection
        m_pIndexLayers = New Collection
        m_pAnnotationLayers = New Collection

        cmbDataFrame.Items.Clear()
        cmbDataFrame.Items.Add("<None>")
        cmbIndexLayer.Items.Clear()
        cmbIndexLayer.Items.Add("<None>")
        cmbAnnotationLayer.Items.Clear()
        cmbAnnotationLayer.Items.Add("<None>")
        cmbLabelLayer.Items.Clear()
        cmbLabelLayer.Items.Add("<None>")

        cmbDataFrame.SelectedIndex = 0
        cmbIndexLayer.SelectedIndex = 0
        cmbAnnotationLayer.SelectedIndex = 0
        cmbLabelLayer.SelectedIndex = 0

        Dim pApp As ESRI.ArcGIS.Framework.IApplication

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pPageLayout As ESRI.ArcGIS.Carto.IPageLayout

        ' AppRef yields the running ArcMap application, whose active document supplies the page
        ' layout that is searched for map frames.
        pApp = CreateObject("esriFramework.AppRef")

        pMxDoc = pApp.Document
        pPageLayout = pMxDoc.PageLayout
        GetDataFrames(pPageLayout)

        Dim bFound As Boolean
        Dim i As Object
        Dim iIndex As Integer
        bFound = False

        ' m_pDataFrames is a one-based Collection, and "<None>" already sits at combo index 0, so
        ' frame number i lands at combo index i. That is why iIndex can be reused as SelectedIndex
        ' below. Example: a match on the second frame gives iIndex 2, which is the second frame
        ' name in the combo. If several frames share the stored name, the last one wins.
        For i = 1 To m_pDataFrames.Count
            'Add info to the list
            Dim pMapFrame As IMapFrame
            Dim pElement As IElement
            Dim pElementProps As IElementProperties
            Dim sName As String
            ' The frame's name is read through its IElementProperties interface, reached by
            ' assigning the same object to interface-typed variables.
            pMapFrame = m_pDataFrames(i)
            pElement = pMapFrame
            pElementProps = pElement
            sName = pElementProps.Name
            If sName = m_sDataFrameName Then
                m_pDataFrame = pMapFrame
                bFound = True
                iIndex = i
            End If
            cmbDataFrame.Items.Add(sName)
        Next i


        If bFound = True Then
            cmbDataFrame.SelectedIndex = iIndex
            m_bValidDataFrame = True
            Dim j As Object
            ' Composite layers are expanded through GetCompositeLayerLayers, and every other
            ' layer, feature or not, goes to AddLayerToLists. The IFeatureLayer test comes first,
            ' so a layer implementing both interfaces is added as a single layer.
            For j = 0 To m_pDataFrame.Map.LayerCount - 1

                If TypeOf m_pDataFrame.Map.Layer(j) Is IFeatureLayer Then
                    AddLayerToLists(m_pDataFrame.Map.Layer(j))
                ElseIf TypeOf m_pDataFrame.Map.Layer(j) Is ICompositeLayer Then
                    GetCompositeLayerLayers(m_pDataFrame.Map.Layer(j))
                Else
                    AddLayerToLists(m_pDataFrame.Map.Layer(j))
                End If

            Next j
            Dim pMap As IMap
            Dim pComGrLyr As ICompositeGraphicsLayer
            Dim pCompLyr As ICompositeLayer
            Dim k As Object

            ' Graphics choices are appended as "<Default>" followed by the name of each sublayer
            ' of the map's basic graphics layer. They are only added when the stored data frame
            ' was found.
            cmbLabelLayer.Items.Add("<Default>")

            pMap = m_pDataFrame.Map
            pComGrLyr = pMap.BasicGraphicsLayer

            pCompLyr = pComGrLyr
            For k = 0 To pCompLyr.Count - 1
                cmbLabelLayer.Items.Add(pCompLyr.Layer(k).Name)
            Next k

        End If

        Dim bFoundLayer As Boolean
        bFoundLayer = False


        ' Only the combo for the stored listing source is searched, by exact text match against
        ' m_sLayerName. If nothing matches, bFoundLayer stays False and the layer is treated as
        ' invalid. When no data frame matched, these lists hold only "<None>".
        Select Case m_lListingSource
            Case enumListingSource.Layer
                optListingSourceFeature.Checked = True
                For i = 0 To cmbIndexLayer.Items.Count - 1
                    Dim sName As String
                    sName = cmbIndexLayer.Items(i).ToString
                    If sName = m_sLayerName Then
                        bFoundLayer = True
                        cmbIndexLayer.Text = sName
                    End If
                Next i
            Case enumListingSource.Annotation
                optListingSourceAnno.Checked = True
                For i = 0 To cmbAnnotationLayer.Items.Count - 1
                    Dim sName As String
                    sName = cmbAnnotationLayer.Items(i).ToString
                    If sName = m_sLayerName Then
                        bFoundLayer = True
                        cmbAnnotationLayer.Text = sName
                    End If
                Next i
            Case enumListingSource.Graphics
                optListingSourceGraphic.Checked = True
                For i = 0 To cmbLabelLayer.Items.Count - 1
                    Dim sName As String
                    sName = cmbLabelLayer.Items(i).ToString
                    If sName = m_sLayerName Then
                        bFoundLayer = True
                        cmbLabelLayer.Text = sName
                    End If
                Next i
        End Select

        m_bValidLayer = bFoundLayer

        ' Only the combo belonging to the checked source option is enabled. If no option is
        ' checked, the enabled states are left as they were.
        If optListingSourceFeature.Checked = True Then
            cmbIndexLayer.Enabled = True
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = False
        ElseIf optListingSourceAnno.Checked = True Then
            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = True
            cmbLabelLayer.Enabled = False
        ElseIf optListingSourceGraphic.Checked = True Then
            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = True
        End If

        ' The four options are added in a fixed order that doubles as their stored code, 0 to 3.
        ' m_lSelectionOption must lie in that range to be used as an index here; UpdateProperties
        ' reads the code back from SelectedIndex.
        cmbSelectionOptions.Items.Clear()
        cmbSelectionOptions.Items.Add("Intersect map extent")
        cmbSelectionOptions.Items.Add("Are completely within map extent")
        cmbSelectionOptions.Items.Add("Intersect index polygon")
        cmbSelectionOptions.Items.Add("Are completely within index polygon")

        cmbSelectionOptions.Text = cmbSelectionOptions.Items(m_lSelectionOption).ToString
        cmbSelectionOptions.SelectedIndex = m_lSelectionOption

        If m_bSortColumns = True Then
            chkSortIndex.CheckState = CheckState.Checked
        Else
            chkSortIndex.CheckState = CheckState.Unchecked
        End If

        cmbAlignment.Items.Clear()
        cmbAlignment.Items.Add("Left")
        cmbAlignment.Items.Add("Center")
        cmbAlignment.Items.Add("Right")
        cmbAlignment.Items.Add("Justify")

        cmbTitleAlignment.Items.Clear()
        cmbTitleAlignment.Items.Add("Left")
        cmbTitleAlignment.Items.Add("Center")
        cmbTitleAlignment.Items.Add("Right")
        cmbTitleAlignment.Items.Add("Justify")

        m_sLastColumnName = ""

        'Populate listbox for List Listing Columns
        '
        'refresh column names
        Dim vaNames As Object, vaKeys As Object
        ' GetAllProperties returns parallel key and value arrays. The listing column list shows
        ' the values, while the display order and sort order lists below show the keys.
        m_pColumnNames.GetAllProperties(vaKeys, vaNames)

        lstListingColumns.Items.Clear()
        For i = 0 To m_pColumnNames.Count - 1
            lstListingColumns.Items.Add(vaNames(i))
        Next i

        If lstListingColumns.Items.Count > 0 Then
            lstListingColumns.SelectedIndex = 0
            ' The column property tabs are usable only when at least one column exists, and the
            ' first column is preselected.
            SSTabColumnProps.Enabled = True

        Else
            SSTabColumnProps.Enabled = False
        End If

        'Populate Listbox for Display Order
        '
        'refresh column names
        m_pColumnDisplayOrder.GetAllProperties(vaKeys, vaNames)
        lstDisplayOrder.Items.Clear()
        For i = 0 To m_pColumnDisplayOrder.Count - 1
            lstDisplayOrder.Items.Add(vaKeys(i))
        Next i
        If lstDisplayOrder.Items.Count > 0 Then
            lstDisplayOrder.SelectedIndex = 0
        End If

        ' Both option buttons are driven from one flag, so exactly one of them ends up checked.
        OptDisplayDirectionLtoR.Checked = m_bDisplayLeftToRight
        OptDisplayDirectionRtoL.Checked = Not m_bDisplayLeftToRight

        'Populate Listbox for Sort Order
        '
        'refresh column names
        m_pColumnSortOrder.GetAllProperties(vaKeys, vaNames)
        lstSortOrder.Items.Clear()
        For i = 0 To m_pColumnSortOrder.Count - 1
            lstSortOrder.Items.Add(vaKeys(i))
            ' Each sort order entry's stored value is used as its check state, so the values in
            ' m_pColumnSortOrder are treated as Booleans.
            lstSortOrder.SetItemChecked(i, m_pColumnSortOrder.GetProperty(vaKeys(i)))
        Next i
        '
        If lstSortOrder.Items.Count > 0 Then
            lstSortOrder.SelectedIndex = 0
        End If

        OptSortOrderAscending.Checked = m_bSortAscending
        OptSortOrderDescending.Checked = Not m_bSortAscending

        If m_bRepeatColumns = True Then
            chkMultipleColumnGroups.CheckState = CheckState.Checked
        Else
            chkMultipleColumnGroups.CheckState = CheckState.Unchecked
        End If

        ' The spacing is shown as text; UpdateProperties parses it back and falls back to 0.1 when
        ' it is not numeric.
        txtGroupSpacing.Text = m_dRepeatSpacing

        If m_bCombineListings = True Then
            chkCombineListings.CheckState = CheckState.Checked
        Else
            chkCombineListings.CheckState = CheckState.Unchecked
        End If

        optCombineListingsNewLine.Checked = m_bCombineWithNewLine
        optCombineListingsChar.Checked = Not m_bCombineWithNewLine
        txtCombineDelimeter.Text = m_sCombineDelimeter

        If m_bCombineFirstAndLast = True Then
            chkCombineFirstAndLast.CheckState = CheckState.Checked
        Else
            chkCombineFirstAndLast.CheckState = CheckState.Unchecked
        End If

        If m_bAddStartingBreak = True Then
            chkAddStartingBreak.CheckState = CheckState.Checked
        Else
            chkAddStartingBreak.CheckState = CheckState.Unchecked
        End If

        If m_bClearRepeatingText = True Then
            chkClearRepeatingText.CheckState = CheckState.Checked
        Else
            chkClearRepeatingText.CheckState = CheckState.Unchecked
        End If

        If m_bWrapText = True Then
            chkWrapText.CheckState = CheckState.Checked
        Else
            chkWrapText.CheckState = CheckState.Unchecked
        End If

        If m_bIndexCenterOnly = True Then
            chkIndexCenterOnly.CheckState = CheckState.Checked
        Else
            chkIndexCenterOnly.CheckState = CheckState.Unchecked
        End If

        If m_bAllowFrameExpansion = True Then
            chkAllowFrameExpansion.CheckState = CheckState.Checked
        Else
            chkAllowFrameExpansion.CheckState = CheckState.Unchecked
        End If

        ' With at least one column defined, its properties are shown and both checks run with
        ' pop-ups on. Opening the page with bad expressions or oversized columns therefore shows a
        ' message box at once. With no columns, the two validity flags keep whatever values they
        ' already had.
        If m_pColumnsProperties.Count > 0 Then
            PopulateColumnProperties()
            CheckColumnExpressions(True)
            CheckColumnSizing(True)
        End If

        ' The second tab stays disabled unless both a data frame and a layer were matched by name
        ' above.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Copies every control value into m_PageIndexProperties under fixed key names, marks the page
    ''' dirty and tells the page site. Calls made while m_bInitializing is True return at once and
    ''' leave the stored properties untouched.
    ''' </summary>
    Private Sub UpdateProperties()
        If m_bInitializing = True Then
            Exit Sub
        End If

        Dim sDataFrameName As String
        Dim sLayerName As String
        Dim lListingSource As Integer
        Dim lSelectionOption As Integer
        Dim pColumnNames As IPropertySet
        Dim pColumnsProperties As IPropertySet
        Dim bDisplayLeftToRight As Boolean
        Dim pColumnDisplayOrder As IPropertySet
        Dim bSortColumns As Boolean
        Dim pColumnSortOrder As IPropertySet
        Dim bSortAscending As Boolean
        Dim bRepeatColumns As Boolean
        Dim bClearRepeatingLabels As Boolean
        Dim bAddStartingBreak As Boolean
        Dim dRepeatSpacing As Double
        Dim bCombineListings As Boolean
        Dim bCombineWithNewLine As Boolean
        Dim sCombineDelimeter As String
        Dim bCombineFirstAndLast As Boolean
        Dim bWrapText As Boolean
        Dim bIndexCenterOnly As Boolean
        Dim bAllowFrameExpansion As Boolean
        Dim bCanDrawIndex As Boolean

        ' The data frame and layer names come from the members, not from the combos. They change
        ' only where those members are updated.
        sDataFrameName = m_sDataFrameName
        sLayerName = m_sLayerName

        If optListingSourceFeature.Checked = True Then
            lListingSource = enumListingSource.Layer
        ElseIf optListingSourceAnno.Checked = True Then
            lListingSource = enumListingSource.Annotation
        ElseIf optListingSourceGraphic.Checked = True Then
            lListingSource = enumListingSource.Graphics
        End If

        Dim sSelection As String
        sSelection = cmbSelectionOptions.Text
        If sSelection = "Intersect map extent" Then
            lSelectionOption = 0
        ElseIf sSelection = "Are completely within map extent" Then
            lSelectionOption = 1
        ElseIf sSelection = "Intersect index polygon" Then
            lSelectionOption = 2
        ElseIf sSelection = "Are completely within index polygon" Then
            lSelectionOption = 3
        End If

        ' The stored option is the combo position, which overrides the text match above. It gives
        ' the same 0 to 3 code because the items were added in that order; with nothing selected
        ' it is -1.
        lSelectionOption = cmbSelectionOptions.SelectedIndex

        pColumnNames = m_pColumnNames

        Dim pObjectCopy As IObjectCopy
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopyClass
        ' ColumnsProperties is stored as a copy made by IObjectCopy, so later edits to
        ' m_pColumnsProperties on this page do not change the saved set. The names, display order
        ' and sort order sets are stored without such a copy.
        pColumnsProperties = pObjectCopy.Copy(m_pColumnsProperties)

        pColumnDisplayOrder = m_pColumnDisplayOrder
        bDisplayLeftToRight = OptDisplayDirectionLtoR.Checked
        bSortColumns = chkSortIndex.CheckState = CheckState.Checked
        pColumnSortOrder = m_pColumnSortOrder
        bSortAscending = OptSortOrderAscending.Checked
        bRepeatColumns = chkMultipleColumnGroups.CheckState = CheckState.Checked
        bClearRepeatingLabels = chkClearRepeatingText.CheckState = CheckState.Checked
        bAddStartingBreak = chkAddStartingBreak.CheckState = CheckState.Checked

        ' A non-numeric spacing falls back to 0.1. For example, "0.25" is stored as 0.25, while
        ' "abc" or an empty box becomes 0.1.
        If IsNumeric(txtGroupSpacing.Text) Then
            dRepeatSpacing = CDbl(txtGroupSpacing.Text)
        Else
            dRepeatSpacing = 0.1
        End If
        bCombineListings = chkCombineListings.CheckState = CheckState.Checked
        bCombineWithNewLine = optCombineListingsNewLine.Checked
        sCombineDelimeter = txtCombineDelimeter.Text
        bCombineFirstAndLast = chkCombineFirstAndLast.CheckState = CheckState.Checked
        bWrapText = chkWrapText.CheckState = CheckState.Checked
        bIndexCenterOnly = chkIndexCenterOnly.CheckState = CheckState.Checked
        bAllowFrameExpansion = chkAllowFrameExpansion.CheckState = CheckState.Checked

        ' The index can be drawn only when all four validity flags are True. A single failed
        ' check, such as columns wider than the frame, stores CanDrawIndex as False.
        If m_bValidDataFrame = True And m_bValidColumnDefinitions = True And m_bValidLayer = True And m_bValidSizing = True Then
            bCanDrawIndex = True
        Else
            bCanDrawIndex = False
        End If

        m_PageIndexProperties.SetProperty("DataFrameName", sDataFrameName)
        m_PageIndexProperties.SetProperty("LayerName", sLayerName)
        m_PageIndexProperties.SetProperty("ListingSource", lListingSource)
        m_PageIndexProperties.SetProperty("SelectionOption", lSelectionOption)
        m_PageIndexProperties.SetProperty("ColumnNames", pColumnNames)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pColumnsProperties)
        m_PageIndexProperties.SetProperty("DisplayLeftToRight", bDisplayLeftToRight)
        m_PageIndexProperties.SetProperty("ColumnDisplayOrder", pColumnDisplayOrder)
        m_PageIndexProperties.SetProperty("SortColumns", bSortColumns)
        m_PageIndexProperties.SetProperty("ColumnSortOrder", pColumnSortOrder)
        m_PageIndexProperties.SetProperty("SortAscending", bSortAscending)
        m_PageIndexProperties.SetProperty("RepeatColumns", bRepeatColumns)
        m_PageIndexProperties.SetProperty("RepeatSpacing", dRepeatSpacing)
        m_PageIndexProperties.SetProperty("CombineListings", bCombineListings)
        m_PageIndexProperties.SetProperty("CombineWithNewLine", bCombineWithNewLine)
        m_PageIndexProperties.SetProperty("CombineDelimeter", sCombineDelimeter)
        m_PageIndexProperties.SetProperty("CombineFirstAndLast", bCombineFirstAndLast)
        m_PageIndexProperties.SetProperty("ClearRepeatingText", bClearRepeatingLabels)
        m_PageIndexProperties.SetProperty("AddStartingBreak", bAddStartingBreak)
        m_PageIndexProperties.SetProperty("WrapText", bWrapText)
        m_PageIndexProperties.SetProperty("IndexCenterOnly", bIndexCenterOnly)
        m_PageIndexProperties.SetProperty("AllowFrameExpansion", bAllowFrameExpansion)
        m_PageIndexProperties.SetProperty("CanDrawIndex", bCanDrawIndex)
        m_PageIndexProperties.SetProperty("Version", 2)

        Dim pFrame As IFrameElement

        pFrame = m_PageIndexElement
        ' The frame element is switched out of draft mode before the change is reported.
        pFrame.DraftMode = False

        m_dirtyFlag = True

        'NOTIFY PAGE SITE THAT PROPERTY HAS CHANGED
        If Not m_pageSite Is Nothing Then
            ' The page site is told of the change only when one is attached; the dirty flag above
            ' is set either way.
            m_pageSite.PageChanged()
        End If

    End Sub

    ''' <summary>
    ''' Sums the ColumnWidth of every column named in m_pColumnNames and compares the total with the
    ''' width of the index element's envelope. Example: widths 1.5, 2.0 and 1.0 total 4.5, which
    ''' exceeds a 4.0-wide frame and clears m_bValidSizing. A total exactly equal to the width
    ''' passes, and with no columns the total of 0 passes. Each key in m_pColumnNames needs an entry
    ''' in m_pColumnsProperties that holds a ColumnWidth. bPopUpStatus only decides whether the
    ''' message box appears.
    ''' </summary>
    Private Sub CheckColumnSizing(ByRef bPopUpStatus As Boolean)
        Dim i As Object
        Dim sColumnName As String
        Dim pColProps As IPropertySet
        Dim pElement As IElement
        Dim pEnv As IEnvelope
        Dim dFrameWidth As Double
        pElement = m_PageIndexElement
        pEnv = pElement.Geometry.Envelope
        dFrameWidth = pEnv.Width

        Dim vaNames As Object, vaKeys As Object
        m_pColumnNames.GetAllProperties(vaKeys, vaNames)

        Dim dTotalLength As Double
        dTotalLength = 0

        For i = 0 To m_pColumnNames.Count - 1
            sColumnName = vaKeys(i)
            pColProps = m_pColumnsProperties.GetProperty(sColumnName)
            dTotalLength = dTotalLength + pColProps.GetProperty("ColumnWidth")
        Next i

        If dTotalLength > dFrameWidth Then

            m_bValidSizing = False

            If bPopUpStatus = True Then
                MsgBox("The total width of the defined columns is wider than the width of the Page Index Frame." & vbCrLf & _
                    vbCrLf & _
                    "Please update column widths!", _
                    MsgBoxStyle.Critical, "Invalid Column Text Expression!")
            End If
        Else
            m_bValidSizing = True
        End If

    End Sub

    ''' <summary>
    ''' Checks every column's Expression with the expression evaluator. All columns are checked, and
    ''' m_bValidColumnDefinitions becomes False if any single one fails. The table passed depends on
    ''' the stored m_lListingSource, not the option buttons: a layer source with a layer chosen uses
    ''' that layer's display table, and everything else passes Nothing. bPopUpStatus only controls
    ''' the message box.
    ''' </summary>
    Private Sub CheckColumnExpressions(ByRef bPopUpStatus As Boolean)
        Dim i As Object
        Dim sColumnName As String
        Dim pColProps As IPropertySet
        Dim sExp As String
        Dim bIsValid As Boolean
        Dim bColumnValid As Boolean

        Dim vaNames As Object, vaKeys As Object
        m_pColumnNames.GetAllProperties(vaKeys, vaNames)

        bIsValid = True

        For i = 0 To m_pColumnNames.Count - 1

            sColumnName = vaKeys(i)
            pColProps = m_pColumnsProperties.GetProperty(sColumnName)
            sExp = pColProps.GetProperty("Expression")

            If m_lListingSource = enumListingSource.Layer Then
                'It's a Feature Layer...get its fields
                If cmbIndexLayer.Text = "<None>" Then
                    'No Feature Layer selected...
                    'let's look at the Data Frame Map
                    bColumnValid = m_pExpressionBuilder.VerifyExpression(Nothing, sExp)
                Else
                    Dim pIndexLayer As IFeatureLayer
                    Dim pDistTab As IDisplayTable
                    Dim pIndexTable As ITable
                    ' "<None>" holds combo index 0, so SelectedIndex is used directly as the
                    ' position in the one-based m_pIndexLayers collection. The combo and the
                    ' collection must therefore list layers in the same order. The display table
                    ' is used rather than the feature class table, so fields from joins count when
                    ' the expression is verified.
                    pIndexLayer = m_pIndexLayers(cmbIndexLayer.SelectedIndex)
                    pDistTab = pIndexLayer
                    pIndexTable = pDistTab.DisplayTable
                    bColumnValid = m_pExpressionBuilder.VerifyExpression(pIndexTable, sExp)
                End If

            Else
                'we have a graphics layer...its an empty table!
                bColumnValid = m_pExpressionBuilder.VerifyExpression(Nothing, sExp)
            End If

            If bColumnValid = False Then
                bIsValid = False
            End If

        Next i

        If bIsValid = False Then
            m_bValidColumnDefinitions = False
        Else
            m_bValidColumnDefinitions = True
        End If

        If bPopUpStatus = True And bIsValid = False Then
            MsgBox("Some of the column expression definitions are invalid for the selected Layer." & vbCrLf & _
                vbCrLf & _
            "Please update column properties!", _
            MsgBoxStyle.Critical, "Invalid Column Text Expression!")
        End If

    End Sub

#End Region

End Class
