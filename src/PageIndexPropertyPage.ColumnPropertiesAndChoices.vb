' Moves one listing column's settings between its property set and the page's controls, reorders
' the display and sort lists, and reacts to control changes. PopulateColumnProperties reads the
' selected column's entry from m_pColumnsProperties into the controls and keeps cloned symbols in
' the m_pTmp fields. UpdateColumnProperties reads the controls back into a new property set and
' stores it under m_sLastColumnName. It then copies the whole columns set into
' m_PageIndexProperties and calls UpdateProperties. Every handler returns at once while
' m_bInitializing is true, so loads made by code do not write back. The data-frame and layer
' handlers keep m_sLayerName, m_bValidDataFrame and m_bValidLayer current, and the second tab is
' enabled only when both flags are true.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display

Partial Public Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage


#Region "Form Code"

    '*******************************************************************************
    'Purpose:  Load a listing column's display options and expression into the controls.
    '
    'Inputs:
    '
    'Outputs: Displays the column's options
    '
    '
    'Date: May 30, 2003
    '*******************************************************************************
    Private Sub PopulateColumnProperties()

        ' The list's current text is the key into m_pColumnsProperties, so it must match the key
        ' UpdateColumnProperties used when it stored this column's set.
        Dim Column As String = lstListingColumns.Text 'column name
        'this function load all property values from Page Index Property pMSet into local variables
        Dim pPSet As IPropertySet = m_pColumnsProperties.GetProperty(Column) 'get the pSet for this column from the columns property pMSet
        ' The locals mirror the keys one to one, so a key added here needs a matching SetProperty
        ' in UpdateColumnProperties, or the next load reads a key that was never written.
        Dim Expression As String, ColBackground As Boolean, AltBackground As Boolean, ColWidth As Double
        Dim TopMargin As Double, BottomMargin As Double, LeftMargin As Double, RightMargin As Double
        Dim Alignment As String, BreakColumn As Boolean, BreakHeading As Boolean, MissingHeading As Boolean
        Dim BreakSpacing As Double, BreakFont As ISymbol, Title As String, ShowTitle As Boolean
        Dim BackgroundSymbol As ISymbol, AlternateBackgroundSymbol As ISymbol, ColumnFontSymbol As ISymbol
        Dim TitleBackgroundSymbol As ISymbol, TitleFontSymbol As ISymbol, TitleAlignment As String
        Dim pIClone As IClone

        ' Some key names differ from the locals they fill: "ColorBackground" fills ColBackground
        ' and "ShowMissingLetters" fills MissingHeading. With Option Strict Off, each Object value
        ' is converted implicitly to the local's type.
        Expression = pPSet.GetProperty("Expression")
        ColumnFontSymbol = pPSet.GetProperty("ColumnFontSymbol")
        ColBackground = pPSet.GetProperty("ColorBackground")
        BackgroundSymbol = pPSet.GetProperty("BackgroundSymbol")
        AltBackground = pPSet.GetProperty("AlternateBackground")
        AlternateBackgroundSymbol = pPSet.GetProperty("AlternateBackgroundSymbol")
        ColWidth = pPSet.GetProperty("ColumnWidth")
        TopMargin = pPSet.GetProperty("MarginTop")
        BottomMargin = pPSet.GetProperty("MarginBottom")
        LeftMargin = pPSet.GetProperty("MarginLeft")
        RightMargin = pPSet.GetProperty("MarginRight")
        Alignment = pPSet.GetProperty("Alignment")
        BreakColumn = pPSet.GetProperty("BreakColumn")
        BreakHeading = pPSet.GetProperty("BreakHeading")
        MissingHeading = pPSet.GetProperty("ShowMissingLetters")
        BreakSpacing = pPSet.GetProperty("BreakSpacing")
        BreakFont = pPSet.GetProperty("BreakFontSymbol")
        Title = pPSet.GetProperty("Title")
        ShowTitle = pPSet.GetProperty("ShowTitle")
        TitleFontSymbol = pPSet.GetProperty("TitleFontSymbol")
        TitleBackgroundSymbol = pPSet.GetProperty("TitleBackgroundSymbol")
        TitleAlignment = pPSet.GetProperty("TitleAlignment")

        txtExpression.Text = Expression
        ' Each symbol is cloned into an m_pTmp field, so changes to that field leave the stored
        ' set untouched until UpdateColumnProperties clones it back. The preview image is drawn at
        ' the picture box's client size.
        pIClone = ColumnFontSymbol
        m_pTmpColumnFontSymbol = pIClone.Clone 'make a copy for updates
        picColumnFont.Image = ImageFromSymbol(m_pTmpColumnFontSymbol, picColumnFont.ClientRectangle.Width, picColumnFont.ClientRectangle.Height)
        ' These CheckState assignments can raise the CheckStateChanged handlers below, and those
        ' handlers skip UpdateColumnProperties only while m_bInitializing is true.
        If ColBackground Then
            chkColumnBackground.CheckState = CheckState.Checked
        Else
            chkColumnBackground.CheckState = CheckState.Unchecked
        End If
        If AltBackground Then
            chkAlternateBackground.CheckState = CheckState.Checked
        Else
            chkAlternateBackground.CheckState = CheckState.Unchecked
        End If
        pIClone = BackgroundSymbol
        m_pTmpBackgroundSymbol = pIClone.Clone
        picBackgroundSymbol.Image = ImageFromSymbol(m_pTmpBackgroundSymbol, picBackgroundSymbol.ClientRectangle.Width, picBackgroundSymbol.ClientRectangle.Height)
        pIClone = AlternateBackgroundSymbol
        m_pTmpAlternateBackgroundSymbol = pIClone.Clone
        picAlternateBackgroundSymbol.Image = ImageFromSymbol(m_pTmpAlternateBackgroundSymbol, picAlternateBackgroundSymbol.ClientRectangle.Width, picAlternateBackgroundSymbol.ClientRectangle.Height)
        ' Option Strict Off lets each Double go into Text directly, formatted in the current
        ' culture, so a margin of 0.05 shows as "0.05" where the decimal separator is a period.
        txtColumnWidth.Text = ColWidth
        txtTopMargin.Text = TopMargin
        txtBottomMargin.Text = BottomMargin
        txtLeftMargin.Text = LeftMargin
        txtRightMargin.Text = RightMargin
        cmbAlignment.Text = Alignment
        If BreakColumn Then
            chkBreakColumn.CheckState = CheckState.Checked
        Else
            chkBreakColumn.CheckState = CheckState.Unchecked
        End If
        If BreakHeading Then
            chkBreakHeader.CheckState = CheckState.Checked
        Else
            chkBreakHeader.CheckState = CheckState.Unchecked
        End If

        ' The "ShowMissingLetters" value drives the missing-headers check box.
        If MissingHeading Then
            chkMissingHeaders.CheckState = CheckState.Checked
        Else
            chkMissingHeaders.CheckState = CheckState.Unchecked
        End If
        txtBreakSpacing.Text = BreakSpacing
        ' The break font gets the same clone-and-preview treatment as the other symbols, so its
        ' preview and temporary copy stay in step.
        pIClone = BreakFont
        m_pTmpBreakFontSymbol = pIClone.Clone
        picBreakFont.Image = ImageFromSymbol(m_pTmpBreakFontSymbol, picBreakFont.ClientRectangle.Width, picBreakFont.ClientRectangle.Height)
        txtColumnTitle.Text = Title
        If ShowTitle Then
            chkDisplayTitle.CheckState = CheckState.Checked
        Else
            chkDisplayTitle.CheckState = CheckState.Unchecked
        End If
        pIClone = TitleFontSymbol
        m_pTmpTitleFontSymbol = pIClone.Clone
        picTitleFont.Image = ImageFromSymbol(m_pTmpTitleFontSymbol, picTitleFont.ClientRectangle.Width, picTitleFont.ClientRectangle.Height)
        pIClone = TitleBackgroundSymbol
        m_pTmpTitleBackgroundSymbol = pIClone.Clone
        picTitleBackground.Image = ImageFromSymbol(m_pTmpTitleBackgroundSymbol, picTitleBackground.ClientRectangle.Width, picTitleBackground.ClientRectangle.Height)
        ' With the title alignment set, every value read from the set has been placed in a control
        ' or an m_pTmp field.
        cmbTitleAlignment.Text = TitleAlignment

    End Sub
    '/**********************************************************/
    '/*** Function: UpdateColumnProperties      May 8th, 2003 ***/
    '/**********************************************************/
    '/**  Purpose: Update all listing column options and display options per the New option and save to the memory index
    '/**  Inputs: Displays the New option
    '/**
    '/**  Outputs:
    '/**
    '/**  Dependancies:  m_pColumnsProperties
    '/**                           m_sLastColumnName
    '/**
    '/**********************************************************/
    Private Sub UpdateColumnProperties()

        'this function saves all local variable property values into Page Index Property pMSet

        Dim Expression As String, ColBackground As Boolean, AltBackground As Boolean, ColWidth As Double
        Dim TopMargin As Double, BottomMargin As Double, LeftMargin As Double, RightMargin As Double
        Dim Alignment As String, BreakColumn As Boolean, BreakHeading As Boolean, MissingHeading As Boolean
        Dim BreakSpacing As Double, BreakFont As ISymbol, Title As String, ShowTitle As Boolean
        Dim BackgroundSymbol As ISymbol, AlternateBackgroundSymbol As ISymbol, ColumnFontSymbol As ISymbol
        Dim TitleBackgroundSymbol As ISymbol, TitleFontSymbol As ISymbol, TitleAlignment As String
        Dim pIClone As IClone, pTmpPropertySet As IPropertySet
        Dim pNewPropSet As IPropertySet, pObjectCopy As IObjectCopy

        ' Everything is read from the controls and the m_pTmp fields, not from the stored set, so
        ' the controls must already hold a loaded column's values.
        Expression = txtExpression.Text
        ' The temporary symbols are cloned again before storing, so the saved set never shares an
        ' object with the m_pTmp fields that later edits change.
        pIClone = m_pTmpColumnFontSymbol
        ColumnFontSymbol = pIClone.Clone
        ColBackground = (chkColumnBackground.CheckState = CheckState.Checked)
        AltBackground = (chkAlternateBackground.CheckState = CheckState.Checked)
        pIClone = m_pTmpBackgroundSymbol
        BackgroundSymbol = pIClone.Clone
        pIClone = m_pTmpAlternateBackgroundSymbol
        AlternateBackgroundSymbol = pIClone.Clone
        ' These defaults apply whenever a text box fails IsNumeric. An empty or "abc" width
        ' becomes 2, while "1.5" becomes 1.5. Each margin works the same way with 0.05.
        ColWidth = 2
        TopMargin = 0.05
        BottomMargin = 0.05
        LeftMargin = 0.05
        RightMargin = 0.05
        If IsNumeric(txtColumnWidth.Text) Then ColWidth = CDbl(txtColumnWidth.Text)
        If IsNumeric(txtTopMargin.Text) Then TopMargin = CDbl(txtTopMargin.Text)
        If IsNumeric(txtBottomMargin.Text) Then BottomMargin = CDbl(txtBottomMargin.Text)
        If IsNumeric(txtLeftMargin.Text) Then LeftMargin = CDbl(txtLeftMargin.Text)
        If IsNumeric(txtRightMargin.Text) Then RightMargin = CDbl(txtRightMargin.Text)
        Alignment = cmbAlignment.Text
        BreakColumn = (chkBreakColumn.CheckState = CheckState.Checked)
        BreakHeading = (chkBreakHeader.CheckState = CheckState.Checked)
        MissingHeading = (chkMissingHeaders.CheckState = CheckState.Checked)
        ' Break spacing falls back to 0.1, so a blank box is saved as 0.1 rather than 0.
        If IsNumeric(txtBreakSpacing.Text) Then
            BreakSpacing = CDbl(txtBreakSpacing.Text)
        Else
            BreakSpacing = 0.1
        End If
        pIClone = m_pTmpBreakFontSymbol
        BreakFont = pIClone.Clone
        Title = txtColumnTitle.Text
        ShowTitle = (chkDisplayTitle.CheckState = CheckState.Checked)
        pIClone = m_pTmpTitleFontSymbol
        TitleFontSymbol = pIClone.Clone
        pIClone = m_pTmpTitleBackgroundSymbol
        TitleBackgroundSymbol = pIClone.Clone
        TitleAlignment = cmbTitleAlignment.Text
        'now save off to the column property pSet
        pTmpPropertySet = New PropertySet
        ' A new PropertySet replaces the column's entry as a whole, so every key that
        ' PopulateColumnProperties reads must be set here too.
        pTmpPropertySet.SetProperty("Expression", Expression)
        pTmpPropertySet.SetProperty("ColumnFontSymbol", ColumnFontSymbol)
        pTmpPropertySet.SetProperty("ColorBackground", ColBackground)
        pTmpPropertySet.SetProperty("BackgroundSymbol", BackgroundSymbol)
        pTmpPropertySet.SetProperty("AlternateBackground", AltBackground)
        pTmpPropertySet.SetProperty("AlternateBackgroundSymbol", AlternateBackgroundSymbol)
        pTmpPropertySet.SetProperty("ColumnWidth", ColWidth)
        pTmpPropertySet.SetProperty("MarginTop", TopMargin)
        pTmpPropertySet.SetProperty("MarginBottom", BottomMargin)
        pTmpPropertySet.SetProperty("MarginLeft", LeftMargin)
        pTmpPropertySet.SetProperty("MarginRight", RightMargin)
        pTmpPropertySet.SetProperty("Alignment", Alignment)
        pTmpPropertySet.SetProperty("BreakColumn", BreakColumn)
        pTmpPropertySet.SetProperty("BreakHeading", BreakHeading)
        pTmpPropertySet.SetProperty("ShowMissingLetters", MissingHeading)
        pTmpPropertySet.SetProperty("BreakSpacing", BreakSpacing)
        pTmpPropertySet.SetProperty("BreakFontSymbol", BreakFont)
        pTmpPropertySet.SetProperty("Title", Title)
        pTmpPropertySet.SetProperty("ShowTitle", ShowTitle)
        pTmpPropertySet.SetProperty("TitleFontSymbol", TitleFontSymbol)
        pTmpPropertySet.SetProperty("TitleBackgroundSymbol", TitleBackgroundSymbol)
        pTmpPropertySet.SetProperty("TitleAlignment", TitleAlignment)
        ' The set is stored under m_sLastColumnName, not under lstListingColumns.Text, which
        ' PopulateColumnProperties reads. The two refer to the same column only while
        ' m_sLastColumnName follows the selection.
        m_pColumnsProperties.SetProperty(m_sLastColumnName, pTmpPropertySet) 'add to column list
        'load off into main property set
        pObjectCopy = New ObjectCopy
        ' IObjectCopy.Copy makes a deep copy of the whole columns set, so m_PageIndexProperties
        ' holds its own snapshot and does not see later changes to m_pColumnsProperties until the
        ' next call.
        pNewPropSet = pObjectCopy.Copy(m_pColumnsProperties)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pNewPropSet)

        'and update all other options into the main property set
        UpdateProperties()


    End Sub
    ''' <summary>
    ''' Moves the selected display-order entry one step or to an end. sDirection is "Up", "Down",
    ''' "Top" or "Bottom"; any other value leaves the list as it is but still rebuilds
    ''' m_pColumnDisplayOrder and saves. An empty list or one with no entry selected exits
    ''' without saving anything.
    ''' </summary>
    Private Sub RearrangeColumnOrder(ByRef sDirection As String)

        'this function rearranges the listbox list

        If lstDisplayOrder.Items.Count = 0 Or lstDisplayOrder.SelectedIndex < 0 Then Exit Sub

        ' i is declared As Object, so under Option Strict Off the loop counter and the Items(i)
        ' index are late-bound.
        Dim i As Object
        Dim iIndex As Integer, sItemToMove As String, iTotalItems As Integer

        ' The index and text are captured before RemoveAt, because removing the item clears the
        ' selection and its text.
        iIndex = lstDisplayOrder.SelectedIndex()
        sItemToMove = lstDisplayOrder.Text
        iTotalItems = lstDisplayOrder.Items.Count

        ' Example with four items and index 2: "Up" removes at 2 and inserts at 1. "Bottom"
        ' removes at 2 and inserts at iTotalItems - 1 = 3, which after the removal equals the
        ' count, so the item is appended.
        If sDirection = "Up" Then
            If iIndex > 0 Then
                lstDisplayOrder.Items.RemoveAt(iIndex)
                lstDisplayOrder.Items.Insert(iIndex - 1, sItemToMove)
            End If
        ElseIf sDirection = "Down" Then
            If iIndex < iTotalItems - 1 Then
                lstDisplayOrder.Items.RemoveAt(iIndex)
                lstDisplayOrder.Items.Insert(iIndex + 1, sItemToMove)
            End If
        ElseIf sDirection = "Top" Then
            If iIndex > 0 Then
                lstDisplayOrder.Items.RemoveAt(iIndex)
                lstDisplayOrder.Items.Insert(0, sItemToMove)
            End If
        ElseIf sDirection = "Bottom" Then
            If iIndex < iTotalItems - 1 Then
                lstDisplayOrder.Items.RemoveAt(iIndex)
                lstDisplayOrder.Items.Insert(iTotalItems - 1, sItemToMove)
            End If
        End If
        ' Setting Text reselects the moved entry by its string, so repeated clicks keep moving the
        ' same entry. If two entries share a string, the first match is selected.
        lstDisplayOrder.Text = sItemToMove

        'update the m_pColumnDisplayOrder pPropSet

        m_pColumnDisplayOrder = New PropertySet
        ' The order is rebuilt from nothing. Keys are set from top to bottom, each value equals
        ' its key, and any previous order set is dropped.
        For i = 0 To lstDisplayOrder.Items.Count - 1
            m_pColumnDisplayOrder.SetProperty(lstDisplayOrder.Items(i).ToString, lstDisplayOrder.Items(i).ToString)
        Next

        UpdateProperties()


    End Sub

    ''' <summary>
    ''' Applies the same four moves as RearrangeColumnOrder to the checked sort list and carries the
    ''' moved entry's checked state with it. An empty list or no selection exits before anything is
    ''' saved.
    ''' </summary>
    Private Sub RearrangeSortOrder(ByRef sDirection As String)

        'this function rearranges the listbox list

        If lstSortOrder.Items.Count = 0 Or lstSortOrder.SelectedIndex < 0 Then Exit Sub

        Dim i As Object
        Dim iIndex As Integer, sItemToMove As String, iTotalItems As Integer, bCheckValue As Boolean

        iIndex = lstSortOrder.SelectedIndex
        sItemToMove = lstSortOrder.Text
        iTotalItems = lstSortOrder.Items.Count
        ' The checked state is read before RemoveAt, because the reinserted item starts unchecked.
        ' Each branch puts the state back at the item's new index.
        bCheckValue = lstSortOrder.GetItemChecked(iIndex)

        If sDirection = "Up" Then
            If iIndex > 0 Then
                lstSortOrder.Items.RemoveAt(iIndex)
                lstSortOrder.Items.Insert(iIndex - 1, sItemToMove)
                lstSortOrder.SetItemChecked(iIndex - 1, bCheckValue)
            End If
        ElseIf sDirection = "Down" Then
            If iIndex < iTotalItems - 1 Then
                lstSortOrder.Items.RemoveAt(iIndex)
                lstSortOrder.Items.Insert(iIndex + 1, sItemToMove)
                lstSortOrder.SetItemChecked(iIndex + 1, bCheckValue)
            End If
        ElseIf sDirection = "Top" Then
            If iIndex > 0 Then
                lstSortOrder.Items.RemoveAt(iIndex)
                lstSortOrder.Items.Insert(0, sItemToMove)
                lstSortOrder.SetItemChecked(0, bCheckValue)
            End If
        ElseIf sDirection = "Bottom" Then
            If iIndex < iTotalItems - 1 Then
                lstSortOrder.Items.RemoveAt(iIndex)
                lstSortOrder.Items.Insert(iTotalItems - 1, sItemToMove)
                lstSortOrder.SetItemChecked(iTotalItems - 1, bCheckValue)
            End If
        End If
        ' Reselects the moved entry by text, as in RearrangeColumnOrder, so the next move acts on
        ' the same entry.
        lstSortOrder.Text = sItemToMove

        'update the m_pColumnSortOrder pPropSet

        m_pColumnSortOrder = New PropertySet
        For i = 0 To lstSortOrder.Items.Count - 1
            ' Each entry's name is a key whose value is its checked flag, set in list order. For
            ' example, a checked second entry gives that name mapped to True.
            m_pColumnSortOrder.SetProperty(lstSortOrder.Items(i).ToString, lstSortOrder.GetItemChecked(i))
        Next

        UpdateProperties()


    End Sub

    ''' <summary>
    ''' Page-wide options like this one go straight to UpdateProperties. Handlers that call
    ''' UpdateColumnProperties also write the selected column's set before reaching
    ''' UpdateProperties.
    ''' </summary>
    Private Sub chkAddStartingBreak_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAddStartingBreak.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' This handler saves the selected column's whole set through UpdateColumnProperties, not only
    ''' the page-wide options.
    ''' </summary>
    Private Sub chkAllowFrameExpansion_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowFrameExpansion.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    ''' <summary>
    ''' The m_bInitializing guard stops the check box changes made by PopulateColumnProperties from
    ''' saving while a column is being loaded.
    ''' </summary>
    Private Sub chkAlternateBackground_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAlternateBackground.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    Private Sub chkBreakColumn_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBreakColumn.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    Private Sub chkBreakHeader_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBreakHeader.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub

    Private Sub chkClearRepeatingText_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkClearRepeatingText.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub


    Private Sub chkColumnBackground_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkColumnBackground.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    Private Sub ChkCombineFirstAndLast_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCombineFirstAndLast.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub chkCombineListings_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCombineListings.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub


    ''' <summary>
    ''' Toggling the title rewrites all of the column's keys, not just "ShowTitle", because
    ''' UpdateColumnProperties always rebuilds the whole set.
    ''' </summary>
    Private Sub chkDisplayTitle_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDisplayTitle.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    ''' <summary>
    ''' Like the other column-level check boxes, this saves through UpdateColumnProperties.
    ''' </summary>
    Private Sub chkIndexCenterOnly_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIndexCenterOnly.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub


    Private Sub chkMissingHeaders_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMissingHeaders.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub
    Private Sub chkMultipleColumnGroups_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultipleColumnGroups.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub


    Private Sub chkSortIndex_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSortIndex.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub


    Private Sub chkWrapText_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkWrapText.CheckStateChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' Only a change of selected index saves the alignment; this handler does not run on typed text
    ''' that selects no item.
    ''' </summary>
    Private Sub cmbAlignment_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        UpdateColumnProperties()
    End Sub

    ''' <summary>
    ''' The layer name is stored before the "&lt;None&gt;" test, so m_sLayerName becomes
    ''' "&lt;None&gt;" when nothing is chosen, and cmbDataFrame_SelectedIndexChanged later skips its
    ''' lookup.
    ''' </summary>
    Private Sub cmbAnnotationLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAnnotationLayer.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        m_sLayerName = cmbAnnotationLayer.Text
        If cmbAnnotationLayer.Text <> "<None>" Then
            m_bValidLayer = True
            ' Existing columns go to CheckColumnExpressions(True) and an empty column list goes to
            ' DefineColumns, so columns are only defined when none exist yet.
            If lstListingColumns.Items.Count > 0 Then
                CheckColumnExpressions(True)
            Else
                DefineColumns()
            End If
        Else
            m_bValidLayer = False
        End If
        ' Tab 1 is enabled only when both flags are true. For example, a valid frame with "<None>"
        ' as the layer disables it.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If
        UpdateProperties()
    End Sub


    ''' <summary>
    ''' Rebuilds the three layer lists for the newly chosen frame, then tries to reselect the
    ''' earlier layer in the list that matches m_lListingSource.
    ''' </summary>
    Private Sub cmbDataFrame_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDataFrame.SelectedIndexChanged
        Dim i As Integer
        Dim j As Integer
        Dim bFoundLayer As Boolean
        Dim pLayer As ILayer
        Dim pGraphicsLayer As ICompositeGraphicsLayer
        Dim pCompositeLayer As ICompositeLayer
        Dim pMap As IMap
        Dim sName As String


        If m_bInitializing Then Exit Sub
        ' Every layer list is reset to its "<None>" sentinel, because the layers of the previous
        ' frame do not apply to the new one. The lists' handlers stay quiet meanwhile, so that
        ' m_sLayerName keeps the earlier layer for the lookup below.
        m_bInitializing = True
        cmbIndexLayer.Items.Clear()
        cmbIndexLayer.Items.Add("<None>")
        cmbAnnotationLayer.Items.Clear()
        cmbAnnotationLayer.Items.Add("<None>")
        cmbLabelLayer.Items.Clear()
        cmbLabelLayer.Items.Add("<None>")
        cmbIndexLayer.Text = "<None>"
        cmbAnnotationLayer.Text = "<None>"
        cmbLabelLayer.Text = "<None>"
        m_bInitializing = False
        ' The expression box is cleared, because an expression written for the previous frame's
        ' layer may not fit the new one.
        txtExpression.Text = ""
        ' The name is stored before the "<None>" test, so choosing "<None>" still records it and
        ' marks the frame invalid.
        m_sDataFrameName = cmbDataFrame.Text
        If cmbDataFrame.Text <> "<None>" Then
            m_bValidDataFrame = True
            ' Fresh collections replace those of the previous frame, so no layer from the old
            ' frame remains in them.
            m_pIndexLayers = New Collection
            m_pAnnotationLayers = New Collection
            'load pDataFrame object
            m_pDataFrame = m_pDataFrames(cmbDataFrame.SelectedIndex)

            'POPULATE INDEX AND ANNOTATION LAYERS
            For j = 0 To m_pDataFrame.Map.LayerCount - 1
                ' Feature layers are tested first. Composite layers go to GetCompositeLayerLayers,
                ' and every other layer goes to AddLayerToLists, just as feature layers do.
                If TypeOf m_pDataFrame.Map.Layer(j) Is IFeatureLayer Then
                    AddLayerToLists(m_pDataFrame.Map.Layer(j))
                ElseIf TypeOf m_pDataFrame.Map.Layer(j) Is ICompositeLayer Then
                    Call GetCompositeLayerLayers(m_pDataFrame.Map.Layer(j))
                Else
                    AddLayerToLists(m_pDataFrame.Map.Layer(j))
                End If
            Next j

            'POPULATE LABEL COLLECTION
            cmbLabelLayer.Items.Add("<Default>")

            'popualte non-annotation layers collection
            pMap = m_pDataFrame.Map
            ' The label list takes each sublayer name of the map's basic graphics layer, after
            ' "<Default>". The composite graphics layer is reached through its ICompositeLayer
            ' interface to get Count and Layer.
            pGraphicsLayer = pMap.BasicGraphicsLayer
            pCompositeLayer = pGraphicsLayer
            For i = 0 To pCompositeLayer.Count - 1
                pLayer = pCompositeLayer.Layer(i)
                cmbLabelLayer.Items.Add(pLayer.Name)
            Next i

            ' By now m_bInitializing is false again, so setting a list's Text in the loops below
            ' can raise that list's own SelectedIndexChanged handler.
            bFoundLayer = False
            If m_sLayerName <> "<None>" Then
                ' The search runs only in the list matching the listing source. For example, with
                ' source Layer, a name present in the new frame's index list is selected there and
                ' m_bValidLayer becomes True; otherwise it becomes False.
                Select Case m_lListingSource
                    Case enumListingSource.Layer
                        For i = 0 To cmbIndexLayer.Items.Count - 1
                            sName = cmbIndexLayer.Items.Item(i).ToString
                            If sName = m_sLayerName Then
                                ' The loop does not stop at a match, so if two layers share the
                                ' name, the last one ends up selected.
                                bFoundLayer = True
                                cmbIndexLayer.Text = sName
                            End If
                        Next i
                    Case enumListingSource.Annotation
                        For i = 0 To cmbAnnotationLayer.Items.Count - 1
                            sName = cmbAnnotationLayer.Items.Item(i).ToString
                            If sName = m_sLayerName Then
                                bFoundLayer = True
                                cmbAnnotationLayer.Text = sName
                            End If
                        Next i
                    Case enumListingSource.Graphics
                        For i = 0 To cmbLabelLayer.Items.Count - 1
                            sName = cmbLabelLayer.Items.Item(i).ToString
                            If sName = m_sLayerName Then
                                bFoundLayer = True
                                cmbLabelLayer.Text = sName
                            End If
                        Next i
                End Select
                m_bValidLayer = bFoundLayer
            Else
                m_bValidLayer = False
            End If

        Else
            ' An invalid frame keeps whatever m_bValidLayer held before, but the check below
            ' disables the tab anyway.
            m_bValidDataFrame = False
        End If
        ' The tab is enabled only when both the frame and the layer are valid.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If
        UpdateProperties()
    End Sub


    ''' <summary>
    ''' Mirrors the annotation handler for the index layer list: it records the name, sets
    ''' m_bValidLayer, checks or defines columns, and then sets the tab state.
    ''' </summary>
    Private Sub cmbIndexLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbIndexLayer.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        m_sLayerName = cmbIndexLayer.Text
        If cmbIndexLayer.Text <> "<None>" Then
            m_bValidLayer = True
            If lstListingColumns.Items.Count > 0 Then
                CheckColumnExpressions(True)
            Else
                DefineColumns()
            End If
        Else
            m_bValidLayer = False
        End If
        ' Enables tab 1 only when both the frame and the layer are valid.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If
        UpdateProperties()
    End Sub


    ''' <summary>
    ''' Mirrors the other layer handlers for the label list. "&lt;Default&gt;" is not
    ''' "&lt;None&gt;", so choosing it counts as a valid layer.
    ''' </summary>
    Private Sub cmbLabelLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLabelLayer.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        m_sLayerName = cmbLabelLayer.Text
        If cmbLabelLayer.Text <> "<None>" Then
            m_bValidLayer = True
            If lstListingColumns.Items.Count > 0 Then
                CheckColumnExpressions(True)
            Else
                DefineColumns()
            End If
        Else
            m_bValidLayer = False
        End If
        ' Enables tab 1 only when both the frame and the layer are valid.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If
        UpdateProperties()
    End Sub


    ''' <summary>
    ''' A selection option touches no column settings, so only UpdateProperties runs.
    ''' </summary>
    Private Sub cmbSelectionOptions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSelectionOptions.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub
#End Region

End Class
