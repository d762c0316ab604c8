' Event handlers for a page-index property page, where the user edits listing columns, their
' symbols and margins, and the page-wide listing options. Edits are held in property sets keyed by
' column name (m_pColumnsProperties, m_pColumnNames, m_pColumnDisplayOrder, m_pColumnSortOrder)
' and in temporary symbols that are shown as preview images. Controls that belong to one column
' call UpdateColumnProperties, while page-wide controls and structural changes call
' UpdateProperties. m_bInitializing is raised while controls are refilled so that their change
' events return early. m_sLastColumnName names the column whose values the controls hold, so a
' column switch first saves into that column and then repopulates the controls.
Imports System.Runtime.InteropServices

Partial Public Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

    ''' <summary>
    ''' Prompts for a name and rejects duplicates, then saves the column being left. It registers
    ''' the new column under its name in all four column sets and rebuilds the lists with change
    ''' events suppressed.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        ' This event is called when a column is going to be added.

        Dim lColumnIndex As Object
        Dim pNewColumnsPropSet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim sColumnName As String

        Dim sCheckColumnName As String

        '   Add Column.
        '   Get Column Name.

        sColumnName = InputBox("Enter Column Name (Maximum of 10 characters, no spaces):", "Add")
        ' Trimming comes before the spaces are replaced, so only inner spaces become underscores.
        ' For example, "  my col name long " becomes "my_col_name_long" and is then cut to
        ' "my_col_nam".
        sColumnName = Trim(sColumnName)
        sColumnName = Replace(sColumnName, " ", "_")
        sColumnName = Strings.Left(sColumnName, 10)

        ' InputBox returns an empty string when cancelled, and input made only of spaces trims to
        ' empty as well, so both cases end here with nothing added.
        If sColumnName = "" Then
            Exit Sub
        End If

        '   Uniquness of Column Name.

        For lColumnIndex = 0 To lstListingColumns.Items.Count - 1
            ' StrComp with CompareMethod.Text ignores case, so "Name" and "NAME" count as the same
            ' name. The check runs on the cleaned and truncated name, so two long names that share
            ' their first ten characters collide.
            sCheckColumnName = lstListingColumns.Items.Item(lColumnIndex).ToString
            If StrComp(sColumnName, sCheckColumnName, CompareMethod.Text) = 0 Then
                MsgBox("Column name already in use!", MsgBoxStyle.Critical, "Invalid Name")
                Exit Sub
            End If
        Next

        'update the column that was just left
        If Not m_sLastColumnName = "" Then

            ' This must run before PopulateColumnProperties below overwrites the controls, or the
            ' edits for the column being left would be lost. It is skipped when no column has been
            ' shown yet.
            Call UpdateColumnProperties()
            Call CheckColumnExpressions(False)
            Call CheckColumnSizing(False)

        End If

        'add new column.

        pNewColumnsPropSet = MakeColumnProperties(sColumnName, "", False)
        ' The name is the key in each of the four sets. m_pColumnSortOrder starts at True, the
        ' same value lstSortOrder_ItemCheck stores for a checked item.
        m_pColumnsProperties.SetProperty(sColumnName, pNewColumnsPropSet)

        m_pColumnNames.SetProperty(sColumnName, sColumnName)
        m_pColumnDisplayOrder.SetProperty(sColumnName, sColumnName)
        m_pColumnSortOrder.SetProperty(sColumnName, True)

        ' Raised so that the SelectedIndexChanged and TextChanged events fired while the lists and
        ' controls are refilled return early, instead of saving partly filled controls into a
        ' column.
        m_bInitializing = True

        Call UpdateColumnLists()
        Call PopulateColumnProperties()

        m_bInitializing = False

        ' Records the list's current text as the column the controls now show, so the next
        ' selection change saves into it.
        m_sLastColumnName = lstListingColumns.Text

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' The symbol buttons share one pattern. The temporary symbol is loaded into a SymbolSelector
    ''' and the dialog is shown. On acceptance the temporary symbol is replaced, its preview is
    ''' redrawn at the picture box's client size, and it is saved into the current column.
    ''' </summary>
    Private Sub cmdAlternateBackgroundSymbol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAlternateBackgroundSymbol.Click

        'This select the alternate background symbol

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        ' The temporary symbol is Nothing until symbols have been loaded into the page, and the
        ' selector needs a symbol to edit, so the click does nothing in that case.
        If m_pTmpAlternateBackgroundSymbol Is Nothing Then
            Exit Sub
        End If

        'Get a symbol selector object
        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        If pSymSelector.AddSymbol(m_pTmpAlternateBackgroundSymbol) Then

            ' SelectSymbol shows the dialog owned by this control's window handle. It returns
            ' False when the user cancels, which leaves the temporary symbol and its preview
            ' unchanged.
            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'Replace the temporary symbol
                m_pTmpAlternateBackgroundSymbol = pSymSelector.GetSymbolAt(0)

                'Update the displayed symbol
                picAlternateBackgroundSymbol.Image = General_Functions.ImageFromSymbol(m_pTmpAlternateBackgroundSymbol, picAlternateBackgroundSymbol.ClientRectangle.Width, picAlternateBackgroundSymbol.ClientRectangle.Height)

                ' Saves the accepted symbol into the column currently shown. This needs no
                ' m_bInitializing check because it only runs from a click.
                Call UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same selector flow as the background buttons, except that the result is cast to a simple
    ''' text symbol so that its text can be set for the preview.
    ''' </summary>
    Private Sub cmdBreakFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBreakFont.Click

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        If m_pTmpBreakFontSymbol Is Nothing Then
            Exit Sub
        End If

        'Get a symbol selector object
        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        ' When AddSymbol returns False the click ends without showing the dialog.
        If pSymSelector.AddSymbol(m_pTmpBreakFontSymbol) Then

            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'Replace the temporary symbol

                m_pTmpBreakFontSymbol = CType(pSymSelector.GetSymbolAt(0), ESRI.ArcGIS.Display.ISimpleTextSymbol)
                ' The text is built from the font name and size so the preview reads as a font
                ' sample. Str puts a leading space before a positive number, so a font named
                ' "Serif" at size 10 gives "Serif  10", with two spaces.
                m_pTmpBreakFontSymbol.Text = m_pTmpBreakFontSymbol.Font.Name & " " & Str(m_pTmpBreakFontSymbol.Size)

                'Update the displayed symbol

                picBreakFont.Image = General_Functions.ImageFromSymbol(m_pTmpBreakFontSymbol, picBreakFont.ClientRectangle.Width, picBreakFont.ClientRectangle.Height)

                ' Writes into the current column only; the To All buttons are what copy a setting
                ' to every column.
                UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the alternate background button, applied to the column's main background
    ''' symbol.
    ''' </summary>
    Private Sub cmdColumnBackgroundsymbol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdColumnBackgroundsymbol.Click

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        If m_pTmpBackgroundSymbol Is Nothing Then
            Exit Sub
        End If

        'Get a symbol selector object
        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        If pSymSelector.AddSymbol(m_pTmpBackgroundSymbol) Then

            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'Replace the temporary symbol
                m_pTmpBackgroundSymbol = pSymSelector.GetSymbolAt(0)

                'Update the displayed symbol
                picBackgroundSymbol.Image = General_Functions.ImageFromSymbol(m_pTmpBackgroundSymbol, picBackgroundSymbol.ClientRectangle.Width, picBackgroundSymbol.ClientRectangle.Height)

                Call UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the break font button: the chosen symbol is cast to a simple text symbol, and
    ''' its text is rebuilt from the font name and size for the preview.
    ''' </summary>
    Private Sub cmdColumnFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdColumnFont.Click

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        If m_pTmpColumnFontSymbol Is Nothing Then
            Exit Sub
        End If

        'get a symbol selector object

        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        If pSymSelector.AddSymbol(m_pTmpColumnFontSymbol) Then

            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'replace the temporary symbol
                m_pTmpColumnFontSymbol = CType(pSymSelector.GetSymbolAt(0), ESRI.ArcGIS.Display.ISimpleTextSymbol)
                m_pTmpColumnFontSymbol.Text = m_pTmpColumnFontSymbol.Font.Name & " " & Str(m_pTmpColumnFontSymbol.Size)

                'update the displayed symbol
                picColumnFont.Image = General_Functions.ImageFromSymbol(m_pTmpColumnFontSymbol, picColumnFont.ClientRectangle.Width, picColumnFont.ClientRectangle.Height)

                Call UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Each of the four order buttons passes its direction as a string, so RearrangeColumnOrder
    ''' receives only "Top", "Up", "Down" or "Bottom" from these handlers.
    ''' </summary>
    Private Sub cmdOrderBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderBottom.Click
        Call RearrangeColumnOrder("Bottom")
    End Sub

    Private Sub cmdOrderDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderDown.Click
        Call RearrangeColumnOrder("Down")
    End Sub

    Private Sub cmdOrderTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderTop.Click
        Call RearrangeColumnOrder("Top")
    End Sub

    Private Sub cmdOrderUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderUp.Click
        Call RearrangeColumnOrder("Up")
    End Sub

    ''' <summary>
    ''' Asks for confirmation and removes the selected column from all four sets. It then rebuilds
    ''' the lists and reselects the first remaining column.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        Dim retVal As Object
        Dim sColumn As String

        'Remove currently selected column

        retVal = MsgBox("Remove selected Column?", MsgBoxStyle.YesNo, "Remove?")

        ' The box offers only Yes and No, so any answer other than No goes on to the removal.
        If retVal = MsgBoxResult.No Then Exit Sub

        ' The column removed is the list box's current text, the same string that served as the
        ' key when the column was added.
        sColumn = lstListingColumns.Text

        m_pColumnsProperties.RemoveProperty(sColumn)
        m_pColumnNames.RemoveProperty(sColumn)
        m_pColumnDisplayOrder.RemoveProperty(sColumn)
        m_pColumnSortOrder.RemoveProperty(sColumn)

        m_bInitializing = True
        Call UpdateColumnLists()
        ' PopulateColumnProperties is skipped once no column is left, since there would be no
        ' column to show.
        If m_pColumnsProperties.Count > 0 Then Call PopulateColumnProperties()
        m_bInitializing = False

        ' Record the column now shown before selecting index 0. The SelectedIndexChanged
        ' raised by SetSelected then saves into that column, which the controls already match,
        ' and shows the first column. With no column left there is nothing to select.
        m_sLastColumnName = lstListingColumns.Text

        If lstListingColumns.Items.Count > 0 Then lstListingColumns.SetSelected(0, True)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Takes the same four directions as the order buttons, but applies them to the sort order
    ''' through RearrangeSortOrder instead of the display order.
    ''' </summary>
    Private Sub cmdSortBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSortBottom.Click
        Call RearrangeSortOrder("Bottom")
    End Sub

    Private Sub cmdSortDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSortDown.Click
        Call RearrangeSortOrder("Down")
    End Sub

    Private Sub cmdSortTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSortTop.Click
        Call RearrangeSortOrder("Top")
    End Sub

    Private Sub cmdSortUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSortUp.Click
        Call RearrangeSortOrder("Up")
    End Sub

    ''' <summary>
    ''' Title alignment is a per-column setting, so a change saves straight into the current column,
    ''' except while the controls are being filled.
    ''' </summary>
    Private Sub cmbTitleAlignment_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTitleAlignment.SelectedIndexChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()
    End Sub

    ''' <summary>
    ''' Same selector flow, applied to the column title's background symbol.
    ''' </summary>
    Private Sub cmdTitleBackground_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTitleBackground.Click

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        If m_pTmpTitleBackgroundSymbol Is Nothing Then
            Exit Sub
        End If
        'Get a symbol selector object
        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        If pSymSelector.AddSymbol(m_pTmpTitleBackgroundSymbol) Then

            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'Replace the temporary symbol
                m_pTmpTitleBackgroundSymbol = pSymSelector.GetSymbolAt(0)

                'Update the displayed symbol
                picTitleBackground.Image = General_Functions.ImageFromSymbol(m_pTmpTitleBackgroundSymbol, picTitleBackground.ClientRectangle.Width, picTitleBackground.ClientRectangle.Height)

                Call UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the column font button, applied to the title font, whose text is also rebuilt
    ''' from the font name and size.
    ''' </summary>
    Private Sub cmdTitleFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTitleFont.Click

        Dim pSymSelector As ESRI.ArcGIS.DisplayUI.ISymbolSelector

        SSTabPageIndexProperties.Focus()

        If m_pTmpTitleFontSymbol Is Nothing Then
            Exit Sub
        End If
        'Get a symbol selector object
        pSymSelector = New ESRI.ArcGIS.DisplayUI.SymbolSelector
        If pSymSelector.AddSymbol(m_pTmpTitleFontSymbol) Then

            If pSymSelector.SelectSymbol(Me.Handle.ToInt32) Then

                'replace the temporary symbol
                m_pTmpTitleFontSymbol = CType(pSymSelector.GetSymbolAt(0), ESRI.ArcGIS.Display.ISimpleTextSymbol)
                m_pTmpTitleFontSymbol.Text = m_pTmpTitleFontSymbol.Font.Name & " " & Str(m_pTmpTitleFontSymbol.Size)

                'update the displayed symbol
                picTitleFont.Image = General_Functions.ImageFromSymbol(m_pTmpTitleFontSymbol, picTitleFont.ClientRectangle.Width, picTitleFont.ClientRectangle.Height)

                Call UpdateColumnProperties()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves the controls into the column being left, then fills them from the newly selected
    ''' column with change events suppressed.
    ''' </summary>
    Private Sub lstListingColumns_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstListingColumns.SelectedIndexChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        ' Empty on the first selection, when no column's values are in the controls yet, so there
        ' is nothing to save.
        If m_sLastColumnName <> "" Then

            Call UpdateColumnProperties()
            Call CheckColumnExpressions(False)
            Call CheckColumnSizing(False)

        End If

        ' Without the flag, each control set by PopulateColumnProperties would fire its change
        ' handler and write the new column's half-loaded values back.
        m_bInitializing = True

        Call PopulateColumnProperties()

        m_bInitializing = False

        ' Recorded last, once the controls show the new column, so the next switch saves into the
        ' right column.
        m_sLastColumnName = lstListingColumns.Text

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so the new state is read from
    ''' eventArgs.NewValue. Reading the item's checked state here would give the old value.
    ''' </summary>
    Private Sub lstSortOrder_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstSortOrder.ItemCheck

        If m_bInitializing = True Then
            Exit Sub
        End If

        ' The item's text is the column key. Indeterminate is stored as False, since only Checked
        ' compares equal.
        m_pColumnSortOrder.SetProperty(lstSortOrder.Items(eventArgs.Index).ToString, eventArgs.NewValue = System.Windows.Forms.CheckState.Checked)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Every keystroke in a margin box saves the column, so partly typed text such as "0." reaches
    ''' UpdateColumnProperties while the user is still typing.
    ''' </summary>
    Private Sub txtBottomMargin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBottomMargin.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    Private Sub txtBreakSpacing_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBreakSpacing.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    Private Sub txtColumnTitle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtColumnTitle.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    Private Sub txtColumnWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtColumnWidth.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    ''' <summary>
    ''' The delimiter is a page-wide setting, so it goes to UpdateProperties instead of
    ''' UpdateColumnProperties.
    ''' </summary>
    Private Sub txtCombineDelimeter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCombineDelimeter.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Clicking the expression box opens the editor by calling the button's handler directly. This
    ''' happens only when that button is enabled, so a disabled button also blocks this route.
    ''' </summary>
    Private Sub txtExpression_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtExpression.MouseClick
        If cmdExpression.Enabled Then
            cmdExpression_Click(cmdExpression, New System.EventArgs())
        End If
    End Sub

    Private Sub txtExpression_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExpression.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    ''' <summary>
    ''' Group spacing is page-wide like the delimiter, so it also goes to UpdateProperties.
    ''' </summary>
    Private Sub txtGroupSpacing_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtGroupSpacing.TextChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub txtLeftMargin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLeftMargin.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    Private Sub txtRightMargin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRightMargin.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    Private Sub txtTopMargin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTopMargin.TextChanged

        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateColumnProperties()

    End Sub

    ''' <summary>
    ''' Copies the current column font to every listed column, then stores a copy of the whole
    ''' column set in m_PageIndexProperties.
    ''' </summary>
    Private Sub cmdColumnFontToAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdColumnFontToAll.Click

        'this sets the font symbol to all columns

        Dim pTmpFontSymbol As ESRI.ArcGIS.esriSystem.IClone
        Dim pColumnFontSymbol As ESRI.ArcGIS.Display.ISymbol
        Dim lColumn As Object
        Dim sColumnName As String
        Dim pPropSet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pColumnsCopy As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy

        If m_pTmpColumnFontSymbol Is Nothing Then
            Exit Sub
        End If

        For lColumn = 0 To lstListingColumns.Items.Count - 1
            sColumnName = lstListingColumns.Items.Item(lColumn).ToString
            pPropSet = CType(m_pColumnsProperties.GetProperty(sColumnName), ESRI.ArcGIS.esriSystem.IPropertySet)
            ' Each column in this loop gets its own clone, so the columns do not share one symbol
            ' object and a later font edit on one column leaves the others alone.
            pTmpFontSymbol = CType(m_pTmpColumnFontSymbol, ESRI.ArcGIS.esriSystem.IClone)
            pColumnFontSymbol = CType(pTmpFontSymbol.Clone, ESRI.ArcGIS.Display.ISymbol)

            pPropSet.SetProperty("ColumnFontSymbol", pColumnFontSymbol)
            m_pColumnsProperties.SetProperty(sColumnName, pPropSet)
        Next lColumn

        'get a copy of the columns property set
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        ' ObjectCopy makes a deep copy. m_PageIndexProperties therefore holds column settings
        ' separate from m_pColumnsProperties, which later edits keep changing.
        pColumnsCopy = CType(pObjectCopy.Copy(m_pColumnsProperties), ESRI.ArcGIS.esriSystem.IPropertySet)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pColumnsCopy)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Applies the current background on/off choices and both background symbols to every column.
    ''' It needs both temporary symbols and does nothing if either one is missing.
    ''' </summary>
    Private Sub cmdBackgroundToAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBackgroundToAll.Click

        Dim lColumn As Object
        Dim sColumnName As String
        Dim pPropSet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pColumnsCopy As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim bColumnBackground As Boolean
        Dim bAlternateBackground As Boolean
        Dim pTmpBackgroundSymbol As ESRI.ArcGIS.esriSystem.IClone
        Dim pBackgroundSymbol As ESRI.ArcGIS.Display.ISymbol
        Dim pAlternateBackgroundSymbol As ESRI.ArcGIS.Display.ISymbol
        Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy

        If m_pTmpBackgroundSymbol Is Nothing Then
            Exit Sub
        End If

        If m_pTmpAlternateBackgroundSymbol Is Nothing Then
            Exit Sub
        End If

        For lColumn = 0 To lstListingColumns.Items.Count - 1
            sColumnName = lstListingColumns.Items.Item(lColumn).ToString
            pPropSet = CType(m_pColumnsProperties.GetProperty(sColumnName), ESRI.ArcGIS.esriSystem.IPropertySet)

            'get the background symbols
            bColumnBackground = (chkColumnBackground.CheckState = System.Windows.Forms.CheckState.Checked)
            bAlternateBackground = (chkAlternateBackground.CheckState = System.Windows.Forms.CheckState.Checked)

            pTmpBackgroundSymbol = CType(m_pTmpBackgroundSymbol, ESRI.ArcGIS.esriSystem.IClone)
            ' Both symbols are cloned separately for each column, for the same reason as in the
            ' font button.
            pBackgroundSymbol = CType(pTmpBackgroundSymbol.Clone, ESRI.ArcGIS.Display.ISymbol)
            pTmpBackgroundSymbol = CType(m_pTmpAlternateBackgroundSymbol, ESRI.ArcGIS.esriSystem.IClone)
            pAlternateBackgroundSymbol = CType(pTmpBackgroundSymbol.Clone, ESRI.ArcGIS.Display.ISymbol)

            pPropSet.SetProperty("ColorBackground", bColumnBackground)
            pPropSet.SetProperty("BackgroundSymbol", pBackgroundSymbol)
            pPropSet.SetProperty("AlternateBackground", bAlternateBackground)
            pPropSet.SetProperty("AlternateBackgroundSymbol", pAlternateBackgroundSymbol)

            m_pColumnsProperties.SetProperty(sColumnName, pPropSet)
        Next lColumn

        'get a copy of the columns property set
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        pColumnsCopy = CType(pObjectCopy.Copy(m_pColumnsProperties), ESRI.ArcGIS.esriSystem.IPropertySet)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pColumnsCopy)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Applies the four margin boxes to every column. A box whose text is not numeric gives 0.05
    ''' for that margin.
    ''' </summary>
    Private Sub cmdMarginsToAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMarginsToAll.Click

        Dim lColumn As Object
        Dim sColumnName As String
        Dim pPropSet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pColumnsCopy As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim dTopMargin As Double
        Dim dBottomMargin As Double
        Dim dLeftMargin As Double
        Dim dRightMargin As Double
        Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy

        If m_pTmpBackgroundSymbol Is Nothing Then
            Exit Sub
        End If

        If m_pTmpAlternateBackgroundSymbol Is Nothing Then
            Exit Sub
        End If


        For lColumn = 0 To lstListingColumns.Items.Count - 1
            sColumnName = lstListingColumns.Items.Item(lColumn).ToString
            pPropSet = CType(m_pColumnsProperties.GetProperty(sColumnName), ESRI.ArcGIS.esriSystem.IPropertySet)

            'get the margins
            dTopMargin = 0.05
            dBottomMargin = 0.05
            dLeftMargin = 0.05
            dRightMargin = 0.05

            ' IsNumeric guards CDbl, which would throw on text such as "abc". For example, a top
            ' box of "0.1" with a bottom box of "abc" stores 0.1 and 0.05. Both functions follow
            ' the current culture's number format.
            If IsNumeric(txtTopMargin.Text) Then dTopMargin = CDbl(txtTopMargin.Text)
            If IsNumeric(txtBottomMargin.Text) Then dBottomMargin = CDbl(txtBottomMargin.Text)
            If IsNumeric(txtLeftMargin.Text) Then dLeftMargin = CDbl(txtLeftMargin.Text)
            If IsNumeric(txtRightMargin.Text) Then dRightMargin = CDbl(txtRightMargin.Text)

            pPropSet.SetProperty("MarginTop", dTopMargin)
            pPropSet.SetProperty("MarginBottom", dBottomMargin)

            pPropSet.SetProperty("MarginLeft", dLeftMargin)
            pPropSet.SetProperty("MarginRight", dRightMargin)

            m_pColumnsProperties.SetProperty(sColumnName, pPropSet)
        Next lColumn

        'get a copy of the columns property set
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        pColumnsCopy = CType(pObjectCopy.Copy(m_pColumnsProperties), ESRI.ArcGIS.esriSystem.IPropertySet)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pColumnsCopy)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Copies the title font and title background symbols to every column, cloning each one per
    ''' column. It exits unless both temporary symbols exist.
    ''' </summary>
    Private Sub cmdTitleSymbolsToAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTitleSymbolsToAll.Click

        'This sets the title symbols to all the columns
        Dim pTmpSymbol As ESRI.ArcGIS.esriSystem.IClone
        Dim pTitleFontSymbol As ESRI.ArcGIS.Display.ISymbol
        Dim pTitleBackgroundSymbol As ESRI.ArcGIS.Display.ISymbol
        Dim lColumn As Object
        Dim sColumnName As String
        Dim pPropSet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pColumnsCopy As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy

        If m_pTmpTitleFontSymbol Is Nothing Then Exit Sub
        If m_pTmpTitleBackgroundSymbol Is Nothing Then Exit Sub

        For lColumn = 0 To lstListingColumns.Items.Count - 1
            sColumnName = lstListingColumns.Items.Item(lColumn).ToString
            pPropSet = CType(m_pColumnsProperties.GetProperty(sColumnName), ESRI.ArcGIS.esriSystem.IPropertySet)

            pTmpSymbol = CType(m_pTmpTitleFontSymbol, ESRI.ArcGIS.esriSystem.IClone)
            pTitleFontSymbol = CType(pTmpSymbol.Clone, ESRI.ArcGIS.Display.ISymbol)
            pTmpSymbol = CType(m_pTmpTitleBackgroundSymbol, ESRI.ArcGIS.esriSystem.IClone)
            pTitleBackgroundSymbol = CType(pTmpSymbol.Clone, ESRI.ArcGIS.Display.ISymbol)

            pPropSet.SetProperty("TitleFontSymbol", pTitleFontSymbol)
            pPropSet.SetProperty("TitleBackgroundSymbol", pTitleBackgroundSymbol)

            m_pColumnsProperties.SetProperty(sColumnName, pPropSet)
        Next lColumn

        'get a copy of the coloumns property set
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        pColumnsCopy = CType(pObjectCopy.Copy(m_pColumnsProperties), ESRI.ArcGIS.esriSystem.IPropertySet)
        m_PageIndexProperties.SetProperty("ColumnsProperties", pColumnsCopy)

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' When the paired option buttons share one group, CheckedChanged is raised both for the button
    ''' turning off and for the one turning on. Because these handlers do not filter on Checked, a
    ''' switch calls UpdateProperties twice.
    ''' </summary>
    Private Sub OptDisplayDirectionLtoR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptDisplayDirectionLtoR.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub OptDisplayDirectionRtoL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptDisplayDirectionRtoL.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub OptSortOrderAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptSortOrderAscending.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub OptSortOrderDescending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptSortOrderDescending.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub optCombineListingsNewLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCombineListingsNewLine.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    Private Sub optCombineListingsChar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCombineListingsChar.CheckedChanged
        If m_bInitializing = True Then
            Exit Sub
        End If

        Call UpdateProperties()
    End Sub

    ''' <summary>
    ''' Runs only for the button that is becoming checked. It then sets the layer name, the layer
    ''' validity, the enabled combo box and the listing source from whichever of the three source
    ''' options is checked.
    ''' </summary>
    Private Sub optListingSourceFeature_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optListingSourceFeature.CheckedChanged

        'bail if control is not checked
        If Not sender.Checked Then
            Exit Sub
        End If

        If m_bInitializing = True Then
            Exit Sub
        End If

        If optListingSourceFeature.Checked = True Then
            m_sLayerName = cmbIndexLayer.Text
            ' "<None>" in the combo box marks that no layer is chosen, which makes the layer
            ' invalid.
            If Not cmbIndexLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If
            ' Only the combo box that matches the chosen source stays enabled.
            cmbIndexLayer.Enabled = True
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = False
            m_lListingSource = enumListingSource.Layer
        ElseIf optListingSourceAnno.Checked = True Then
            m_sLayerName = cmbAnnotationLayer.Text
            If Not cmbAnnotationLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If
            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = True
            cmbLabelLayer.Enabled = False
            m_lListingSource = enumListingSource.Annotation
        ElseIf optListingSourceGraphic.Checked = True Then
            m_sLayerName = cmbLabelLayer.Text
            If Not cmbLabelLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If
            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = True
            m_lListingSource = enumListingSource.Graphics
        End If

        ' The second tab is enabled only when both the data frame and the layer are valid; if
        ' either flag is False, the tab is disabled.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If

        Call UpdateProperties()

    End Sub

    ''' <summary>
    ''' Has the same body as the feature-source handler, so whichever option raised the event, the
    ''' state follows the option that is checked.
    ''' </summary>
    Private Sub optListingSourceAnno_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optListingSourceAnno.CheckedChanged

        'bail is control not checked
        If Not sender.Checked Then
            Exit Sub
        End If

        If m_bInitializing = True Then
            Exit Sub
        End If

        If optListingSourceFeature.Checked = True Then

            m_sLayerName = cmbIndexLayer.Text

            If Not cmbIndexLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If

            cmbIndexLayer.Enabled = True
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = False
            m_lListingSource = enumListingSource.Layer

        ElseIf optListingSourceAnno.Checked = True Then

            m_sLayerName = cmbAnnotationLayer.Text

            If Not cmbAnnotationLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If

            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = True
            cmbLabelLayer.Enabled = False
            m_lListingSource = enumListingSource.Annotation

        ElseIf optListingSourceGraphic.Checked = True Then

            m_sLayerName = cmbLabelLayer.Text

            If Not cmbLabelLayer.Text = "<None>" Then
                m_bValidLayer = True
            Else
                m_bValidLayer = False
            End If
            cmbIndexLayer.Enabled = False
            cmbAnnotationLayer.Enabled = False
            cmbLabelLayer.Enabled = True
            m_lListingSource = enumListingSource.Graphics

        End If

        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabPageIndexProperties.TabPages(1).Enabled = False
        Else
            SSTabPageIndexProperties.TabPages(1).Enabled = True
        End If

        Call UpdateProperties()

    End Sub

End Class
