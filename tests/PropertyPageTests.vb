Imports System.Reflection
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports LorvoNia
Imports LorvoNia.Example
Imports LorvoNia.Example.SampleDocument

''' <summary>The property page driven as the host drives it. The licence stand-in refuses, so the
''' tabs are disabled: the tests raise the controls' own events, which reach the joined handlers.</summary>
Public Class PropertyPageTests
    Implements IComPropertyPageSite

    ''' <summary>
    ''' These flags reach the private fields and protected On... methods that the helpers below read
    ''' and invoke.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private element As IGroupElement
    Private page As PageIndexPropertyPage
    ''' <summary>
    ''' siteChanges counts the page's PageChanged calls to this site. Edits raise it, and Apply adds
    ''' exactly one more.
    ''' </summary>
    Private siteChanges As Integer
    Private inset As IMap

    Public Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        siteChanges += 1
    End Sub

    ''' <summary>
    ''' Counts its Execute calls. Registered under the refresh command's name, it shows how often
    ''' Apply runs that command.
    ''' </summary>
    Private Class Command
        Implements ICommandItem
        Public Runs As Integer
        Public Sub Execute() Implements ICommandItem.Execute
            Runs += 1
        End Sub
    End Class

    ''' <summary>Map "Layers" holds Streets, annotation Anno and Cover, Parcels in a group layer and
    ''' graphics sublayer Labels; frame "Inset" sits in a group; the page index lists Streets in
    ''' columns Listing, Grid, Page (its settings then changed by change). The page is shown.</summary>
    Private Sub Open(Optional ByVal change As Action(Of IPropertySet) = Nothing)
        Dim doc = StartDocument()
        Dim map As IMap = doc.Maps.Item(0)
        Dim shapes As New Dictionary(Of String, IGeometry) From {{"Main St", Line(50, 700, 1150, 700)}}
        AddLayer(map, "Streets", shapes)
        ' Anno and Cover must appear in the annotation list and Parcels in the layer list even
        ' though it sits in a group layer, so each source's combo has something to tell apart.
        map.AddLayer(New FDOGraphicsLayer With {.Name = "Anno"})
        map.AddLayer(New CoverageAnnotationLayer With {.Name = "Cover"})
        Dim group As New GroupLayer
        ' Parcels is built on a separate map by AddLayer and then moved into the group layer.
        group.Add(AddLayer(New Map, "Parcels", shapes))
        map.AddLayer(group)
        CType(map.BasicGraphicsLayer, ICompositeGraphicsLayer).AddLayer("Labels", Nothing)
        Dim frames As IGroupElement = New GroupElement
        inset = New Map With {.Name = "Inset"}
        ' The Inset frame is nested in a group element, yet the page still lists it among the data
        ' frames.
        frames.AddElement(New MapFrame With {.Name = "Inset", .Geometry = Box(8, 8, 9, 9), .Map = inset})
        CType(doc.PageLayout, IGraphicsContainer).AddElement(frames, 0)
        element = AddPageIndex(doc, Box(0.5, 0.5, 8, 4.5), "Streets", 0, {"Listing", "[NAME]"}, {"Grid", "$$ROW-$$COLUMN"}, {"Page", "$$CENTERX"})
        ' The settings change before the page reads them, so Activate fills the controls from the
        ' changed values.
        If change IsNot Nothing Then change(Settings(element))
        Dim objects As ISet = New [Set]
        objects.Add(element)
        page = New PageIndexPropertyPage
        ' The objects go in before the site is set and the page is activated. Activate fills the
        ' controls and may show warnings, which is why some tests wrap Open in Seen.
        page.SetObjects(objects)
        page.PageSite = Me
        page.Activate()
        page.Show()
    End Sub

    Private Shared Function Settings(ByVal element As IGroupElement) As IPropertySet
        Return CType(CType(element, IElementProperties).CustomProperty, IPropertySet).GetProperty("SelriNexProperties").GetProperty("PageIndexProperties")
    End Function

    ''' <summary>A setting of the page's working set.</summary>
    Private Function Stored(ByVal key As String) As Object
        ' The page edits its own set, separate from the element until Apply, so edits show here at
        ' once but on the element only after Apply.
        Return CType(GetType(PageIndexPropertyPage).GetField("m_PageIndexProperties", Hidden).GetValue(page), IPropertySet).GetProperty(key)
    End Function

    Private Shared Function Column(ByVal props As IPropertySet, ByVal name As String) As IPropertySet
        Return props.GetProperty("ColumnsProperties").GetProperty(name)
    End Function

    ''' <summary>A column's setting in the page's working set.</summary>
    Private Function Listing(ByVal key As String, Optional ByVal name As String = "Listing") As Object
        ' Without a name, the column is Listing, the first one AddPageIndex defines.
        Return Stored("ColumnsProperties").GetProperty(name).GetProperty(key)
    End Function

    Private Shared Function Keys(ByVal props As IPropertySet) As String()
        Dim names As Object = Nothing, values As Object = Nothing
        ' Names come back in the set's own order, which the display and sort order assertions
        ' depend on.
        props.GetAllProperties(names, values)
        Return CType(names, IEnumerable).Cast(Of Object).Select(Function(n) CStr(n)).ToArray
    End Function

    Private Shared Function Items(ByVal list As Object) As String()
        ' The list is late bound, so any combo or list box with an Items collection works.
        Return CType(list.Items, IEnumerable).Cast(Of Object).Select(Function(i) i.ToString).ToArray
    End Function

    ''' <summary>Whether each control itself is enabled (Enabled also asks the parents; Mono's field).</summary>
    Private Shared Function OwnEnabled(ParamArray controls() As Control) As Boolean()
        Return controls.Select(Function(c) CBool(GetType(Control).GetField("is_enabled", Hidden).GetValue(c))).ToArray
    End Function

    ''' <summary>Raises a control's event through its protected On... method (a click by default).</summary>
    Private Shared Sub Raise(ByVal control As Control, Optional ByVal name As String = "OnClick", Optional ByVal e As EventArgs = Nothing)
        ' Invoking the protected method fires the event the way user input would, so the page's
        ' handlers run even when the control is disabled.
        control.GetType().GetMethod(name, Hidden).Invoke(control, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Runs body answering each dialog it opens (with OK by default); their texts.</summary>
    Private Shared Function Seen(ByVal body As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        ' Each dialog's text is recorded before it is answered, so a dialog the answer closes is
        ' still counted.
        Dialogs.Answering(Sub(f)
                              texts.Add(Dialogs.Message(f))
                              If answer Is Nothing Then Dialogs.Click(f, "OK") Else answer(f)
                          End Sub, body)
        Return texts
    End Function

    Private Shared Function Clicking(ByVal button As Control, ByVal answer As Action(Of Form)) As String
        Return String.Join(" ", Seen(Sub() Raise(button), answer))
    End Function

    Private Shared Function Answer(ByVal text As String) As Action(Of Form)
        Return Sub(f) Dialogs.Click(f, text)
    End Function

    ''' <summary>Types text into the dialog's text box, if it has one, and clicks OK.</summary>
    Private Shared Function Typing(ByVal text As String) As Action(Of Form)
        Return Sub(f)
                   ' A follow-up message box has no text box, so it just gets OK. For example, the
                   ' "already in use" warning after a taken name.
                   Dim box = Dialogs.Controls(f).OfType(Of TextBox).FirstOrDefault
                   If box IsNot Nothing Then box.Text = text
                   Dialogs.Click(f, "OK")
               End Sub
    End Function

    ''' <summary>Answers a symbol picker: size 14 in the font dialog, red in the colour dialog.</summary>
    Private Shared Sub Pick(ByVal f As Form)
        Dim all = Dialogs.Controls(f)
        If f.Text = "Font" Then
            ' The first list box found is taken as the size list. Size 14 is chosen there, and a
            ' swatch is picked by its private colour field in the colour dialog.
            Dim sizes = all.OfType(Of ListBox).First
            sizes.SelectedItem = sizes.Items.Cast(Of Object).First(Function(i) i.ToString = "14")
        Else
            Dim swatches = all.Where(Function(c) c.GetType().Name = "SmallColorControl")
            Raise(swatches.First(Function(c) CType(c.GetType().GetField("internalcolor", Hidden).GetValue(c), Color).ToArgb = Color.Red.ToArgb))
        End If
        Dialogs.Click(f, "OK")
    End Sub

    <Fact>
    Public Sub ActivateFillsEveryControlFromTheSettingsBehindTheLicenceCheck()
        Open(Sub(s)
                 Dim order As IPropertySet = New PropertySet, sort As IPropertySet = New PropertySet
                 ' The display order is Page, Listing, Grid, and every column but Listing is
                 ' checked for sorting. Both orders differ from the column definition order, so
                 ' the lists can be told apart.
                 For Each name In {"Page", "Listing", "Grid"}
                     order.SetProperty(name, name)
                     sort.SetProperty(name, name <> "Listing")
                 Next
                 Dim values() As Object = {"SelectionOption", 2, "ColumnDisplayOrder", order, "ColumnSortOrder", sort,
                     "SortColumns", False, "SortAscending", False, "DisplayLeftToRight", False, "RepeatColumns", False,
                     "RepeatSpacing", 0.25, "CombineListings", True, "CombineWithNewLine", False, "CombineDelimeter", " / ",
                     "CombineFirstAndLast", True, "ClearRepeatingText", True, "AddStartingBreak", True, "WrapText", True,
                     "IndexCenterOnly", True, "AllowFrameExpansion", True}
                 For i As Integer = 0 To values.Length - 1 Step 2
                     s.SetProperty(values(i), values(i + 1))
                 Next
             End Sub)
        ' Inset is found even though its frame sits inside a group element.
        Assert.Equal({"<None>", "Layers", "Inset"}, Items(page.cmbDataFrame))
        Assert.Equal("Layers", page.cmbDataFrame.Text)
        ' Layers nested in the group are included, and the list runs opposite to the order the
        ' layers were added. Only the two annotation layers reach the annotation list, and the
        ' label list offers <Default> before the graphics sublayer.
        Assert.Equal({"<None>", "Parcels", "Cover", "Anno", "Streets"}, Items(page.cmbIndexLayer))
        Assert.Equal({"<None>", "Cover", "Anno"}, Items(page.cmbAnnotationLayer))
        Assert.Equal({"<None>", "<Default>", "Labels"}, Items(page.cmbLabelLayer))
        Assert.True(page.optListingSourceFeature.Checked)
        Assert.Equal("Streets", page.cmbIndexLayer.Text)
        ' The feature source is chosen, so only its combo is enabled.
        Assert.Equal({True, False, False}, OwnEnabled(page.cmbIndexLayer, page.cmbAnnotationLayer, page.cmbLabelLayer))
        Assert.Equal("Intersect index polygon", page.cmbSelectionOptions.Text)
        Assert.Equal({"Listing", "Grid", "Page"}, Items(page.lstListingColumns))
        ' lstDisplayOrder follows ColumnDisplayOrder, while lstListingColumns keeps the order the
        ' columns were defined in. Only the columns stored True appear checked in lstSortOrder.
        Assert.Equal({"Page", "Listing", "Grid"}, Items(page.lstDisplayOrder))
        Assert.Equal({"Page", "Grid"}, page.lstSortOrder.CheckedItems.Cast(Of String))
        Assert.False(page.chkSortIndex.Checked Or page.chkMultipleColumnGroups.Checked)
        Assert.True(page.OptSortOrderDescending.Checked And page.OptDisplayDirectionRtoL.Checked And page.optCombineListingsChar.Checked)
        Assert.Equal({"0.25", " / "}, {page.txtGroupSpacing.Text, page.txtCombineDelimeter.Text})
        Assert.All({page.chkCombineListings, page.chkCombineFirstAndLast, page.chkClearRepeatingText, page.chkAddStartingBreak,
                    page.chkWrapText, page.chkIndexCenterOnly, page.chkAllowFrameExpansion}, Sub(c) Assert.True(c.Checked, c.Name))
        ' Listing's width, alignment and title are the defaults AddPageIndex gives; only its
        ' expression comes from the columns passed in.
        Assert.Equal({"[NAME]", "2", "Left", "Listing"}, {page.txtExpression.Text, page.txtColumnWidth.Text, page.cmbAlignment.Text, page.txtColumnTitle.Text})
        Assert.True(page.chkBreakColumn.Checked And page.chkColumnBackground.Checked And Not page.chkAlternateBackground.Checked)
        Assert.NotNull(page.picColumnFont.Image)
        ' The Columns tab page itself is enabled because a frame and layer are resolved. Its
        ' parent tab control, however, is disabled.
        Assert.Equal({True}, OwnEnabled(page.SSTabPageIndexProperties.TabPages(1)))
        Assert.False(page.IsPageDirty)
        ' The licence refuses: the tabs and Add/Remove are disabled, so the swatch and the
        ' expression box open nothing.
        Assert.Equal({False, False, False}, OwnEnabled(page.SSTabPageIndexProperties, page.cmdAdd, page.cmdRemove))
        ' A single left-button click at (1,1).
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
        Assert.Empty(Seen(Sub()
                              Raise(page.picColumnFont, "OnMouseClick", click)
                              Raise(page.txtExpression, "OnMouseClick", click)
                          End Sub, Sub(f) f.Close()))
    End Sub

    <Fact>
    Public Sub AppliesOnlyToPageIndexGroupElements()
        Open()
        Dim objects As ISet = New [Set]
        ' An empty set fails, as does a set holding only a plain group element. One page index
        ' element among other objects is enough to pass.
        Assert.False(page.Applies(objects))
        objects.Add(New GroupElement)
        Assert.False(page.Applies(objects))
        objects.Add(element)
        Assert.True(page.Applies(objects))
    End Sub

    <Fact>
    Public Sub ActivateWarnsOfExpressionsTheLayerLacksAndColumnsWiderThanTheFrame()
        ' Both warnings appear during Open, in this order: the expressions cannot be checked
        ' against a layer, then the widened Page column no longer fits the frame.
        Dim texts = Seen(Sub() Open(Sub(s)
                                        s.SetProperty("DataFrameName", "Gone")
                                        Column(s, "Page").SetProperty("ColumnWidth", 4.0)
                                    End Sub))
        Assert.Equal(2, texts.Count)
        Assert.Contains("column expression definitions are invalid", texts(0))
        Assert.Contains("wider than the width of the Page Index Frame", texts(1))
        ' The unknown frame name falls back to <None>, so the layer list is empty apart from
        ' <None> and the Columns tab stays disabled.
        Assert.Equal("<None>", page.cmbDataFrame.Text)
        Assert.Equal({"<None>"}, Items(page.cmbIndexLayer))
        Assert.Equal({False}, OwnEnabled(page.SSTabPageIndexProperties.TabPages(1)))
    End Sub

    <Fact>
    Public Sub ActivateSelectsAnAnnotationOrGraphicsSourceAndTheBuilderOffersItsTokens()
        ' ListingSource 1 takes an annotation layer and 2 a graphics layer. Each tuple pairs the
        ' source with a layer name in the matching combo.
        For Each source In {(1, "Cover"), (2, "Labels")}
            Open(Sub(s)
                     s.SetProperty("ListingSource", source.Item1)
                     s.SetProperty("LayerName", source.Item2)
                     Column(s, "Listing").SetProperty("Expression", "$$ANNOTATION")
                 End Sub)
            Dim combos = {page.cmbIndexLayer, page.cmbAnnotationLayer, page.cmbLabelLayer}
            Dim options = {page.optListingSourceFeature, page.optListingSourceAnno, page.optListingSourceGraphic}
            Assert.Equal(options.Select(Function(o, i) i = source.Item1), options.Select(Function(o) o.Checked))
            Assert.Equal(source.Item2, combos(source.Item1).Text)
            Assert.Equal(combos.Select(Function(c, i) i = source.Item1), OwnEnabled(combos))
            Assert.Equal({True}, OwnEnabled(page.SSTabPageIndexProperties.TabPages(1)))
            Dim offered As String() = Nothing
            Clicking(page.cmdExpression, Sub(f)
                                             offered = Items(Dialogs.Controls(f).First(Function(c) c.Name = "lstFields"))
                                             Dialogs.Click(f, "Cancel")
                                         End Sub)
            ' For these sources the builder offers only the tokens, $$ANNOTATION included, and no
            ' field names.
            Assert.Equal({"$$ROW", "$$COLUMN", "$$CENTERX", "$$CENTERY", "$$DOTS", "$$ANNOTATION"}, offered)
        Next
    End Sub

    <Fact>
    Public Sub ChoosingFrameSourceAndLayerEnablesTheColumnsTabAndTheFirstLayerDefinesListingAndGrid()
        Open(Sub(s)
                 s.SetProperty("DataFrameName", "<None>")
                 s.SetProperty("LayerName", "<None>")
                 ' Emptying the four column sets leaves no columns, so choosing a layer has to
                 ' create them.
                 For Each name In {"ColumnNames", "ColumnsProperties", "ColumnDisplayOrder", "ColumnSortOrder"}
                     s.SetProperty(name, New PropertySet)
                 Next
             End Sub)
        Dim tab = page.SSTabPageIndexProperties.TabPages(1)
        Assert.Equal({False}, OwnEnabled(tab))
        ' Index 1 is "Layers". The frame is stored at once, but the tab waits for a layer.
        page.cmbDataFrame.SelectedIndex = 1
        Assert.Equal({"<None>", "Parcels", "Cover", "Anno", "Streets"}, Items(page.cmbIndexLayer))
        Assert.Equal("Layers", Stored("DataFrameName"))
        Assert.Equal({False}, OwnEnabled(tab))

        ' Index 4 is Streets. Because no columns exist, Listing is created with an empty
        ' expression and a break column, and Grid with the cell tokens and no break column. Both
        ' are checked for sorting.
        page.cmbIndexLayer.SelectedIndex = 4
        Assert.Equal({True}, OwnEnabled(tab))
        Assert.Equal({"Listing", "Grid"}, Items(page.lstListingColumns))
        Assert.Equal({"Listing", "Grid"}, Items(page.lstDisplayOrder))
        Assert.Equal({"Listing", "Grid"}, page.lstSortOrder.CheckedItems.Cast(Of String))
        Assert.Equal({"Streets", 0}, {Stored("LayerName"), Stored("ListingSource")})
        Assert.Equal({"", True}, {Listing("Expression"), Listing("BreakColumn")})
        Assert.Equal({"$$ROW-$$COLUMN", False}, {Listing("Expression", "Grid"), Listing("BreakColumn", "Grid")})

        ' Another source: its list alone is enabled and the tab waits for its layer, which
        ' warns of a field reference annotation lacks.
        page.txtExpression.Text = "[NAME]"
        page.optListingSourceAnno.Checked = True
        Assert.Equal({False, True, False}, OwnEnabled(page.cmbIndexLayer, page.cmbAnnotationLayer, page.cmbLabelLayer))
        Assert.Equal({False}, OwnEnabled(tab))
        Assert.Equal(1, Stored("ListingSource"))
        ' Index 2 of the annotation list is Anno, after <None> and Cover.
        Assert.Contains("column expression definitions are invalid", Assert.Single(Seen(Sub() page.cmbAnnotationLayer.SelectedIndex = 2)))
        Assert.Equal({True}, OwnEnabled(tab))
        Assert.Equal("Anno", Stored("LayerName"))

        page.optListingSourceGraphic.Checked = True
        Assert.Equal({False, False, True}, OwnEnabled(page.cmbIndexLayer, page.cmbAnnotationLayer, page.cmbLabelLayer))
        ' Index 1 is <Default>, which is stored as the layer name with source 2.
        Seen(Sub() page.cmbLabelLayer.SelectedIndex = 1)
        Assert.Equal({"<Default>", 2}, {Stored("LayerName"), Stored("ListingSource")})

        ' Going back to <None> disables the tab again and leaves the label list with only <None>.
        page.cmbDataFrame.SelectedIndex = 0
        Assert.Equal({False}, OwnEnabled(tab))
        Assert.Equal({"<None>"}, Items(page.cmbLabelLayer))
    End Sub

    <Fact>
    Public Sub AnotherFrameHoldingALayerOfTheSameNameKeepsItChosen()
        Open()
        ' The inset frame gets its own Streets layer after the page has opened.
        AddLayer(inset, "Streets", New Dictionary(Of String, IGeometry) From {{"Elm St", Line(0, 0, 1, 1)}})
        ' Switching to Inset keeps the Streets choice because that frame has a layer of the same
        ' name. No warning appears, and the tab stays enabled.
        Assert.Empty(Seen(Sub() page.cmbDataFrame.SelectedIndex = 2))
        Assert.Equal("Streets", page.cmbIndexLayer.Text)
        Assert.Equal({True}, OwnEnabled(page.SSTabPageIndexProperties.TabPages(1)))
        Assert.Equal({"Inset", "Streets"}, {Stored("DataFrameName"), Stored("LayerName")})
    End Sub

    <Fact>
    Public Sub AddAsksTheNameCleansItAndRefusesATakenOne()
        Open()
        ' The typed name is cleaned to "my_col_nam": trimmed to "my col name long", spaces
        ' replaced by underscores to give "my_col_name_long", then cut to ten characters. The new
        ' column takes that name as its title, starts with an empty expression, and joins all
        ' three lists checked for sorting.
        Assert.Contains("Enter Column Name", Clicking(page.cmdAdd, Typing("  my col name long ")))
        Dim names = {"Listing", "Grid", "Page", "my_col_nam"}
        Assert.Equal(names, Items(page.lstListingColumns))
        Assert.Equal(names, Items(page.lstDisplayOrder))
        Assert.Equal(names, page.lstSortOrder.CheckedItems.Cast(Of String))
        Assert.Equal({"my_col_nam", ""}, {Listing("Title", "my_col_nam"), Listing("Expression", "my_col_nam")})
        ' Taken names are compared ignoring case, so "LISTING" clashes with Listing.
        Assert.Contains("Column name already in use!", Clicking(page.cmdAdd, Typing("LISTING")))
        ' Cancelling the prompt adds nothing, so the stored names still match the list above.
        Clicking(page.cmdAdd, Answer("Cancel"))
        Assert.Equal(names, Keys(Stored("ColumnNames")))
    End Sub

    <Fact>
    Public Sub RemoveAsksAndDropsTheColumnFromEveryList()
        Open()
        ' Index 1 selects Grid.
        page.lstListingColumns.SelectedIndex = 1
        Assert.Contains("Remove selected Column?", Clicking(page.cmdRemove, Answer("No")))
        Assert.Equal(3, page.lstListingColumns.Items.Count)
        Clicking(page.cmdRemove, Answer("Yes"))
        ' After removal, Grid is gone from the three lists and from all four stored sets alike.
        For Each names In {Items(page.lstListingColumns), Items(page.lstDisplayOrder), Items(page.lstSortOrder), Keys(Stored("ColumnNames")),
                           Keys(Stored("ColumnsProperties")), Keys(Stored("ColumnDisplayOrder")), Keys(Stored("ColumnSortOrder"))}
            Assert.Equal({"Listing", "Page"}, names)
        Next
        ' After a removal another column stays selected: its editors now show Listing's
        ' expression, and the next two removals empty every column without a new selection.
        Assert.Equal("[NAME]", page.txtExpression.Text)
        Clicking(page.cmdRemove, Answer("Yes"))
        Clicking(page.cmdRemove, Answer("Yes"))
        Assert.Empty(Keys(Stored("ColumnNames")))
    End Sub

    <Fact>
    Public Sub EveryColumnEditIsStoredAndSwitchingColumnsKeepsEachColumnsOwn()
        Open()
        ' Each edit is stored in the working set as soon as the control changes. Clicking a check
        ' box toggles its stored value.
        Dim edit = Sub(change As Action, key As String, expected As Object)
                       change()
                       Assert.Equal(key & "=" & expected.ToString, key & "=" & Listing(key).ToString)
                   End Sub
        edit(Sub() page.txtExpression.Text = "[NAME]$$DOTS", "Expression", "[NAME]$$DOTS")
        edit(Sub() page.txtColumnWidth.Text = "1.5", "ColumnWidth", 1.5)
        edit(Sub() page.txtTopMargin.Text = "0.1", "MarginTop", 0.1)
        edit(Sub() page.txtBottomMargin.Text = "0.2", "MarginBottom", 0.2)
        edit(Sub() page.txtLeftMargin.Text = "0.3", "MarginLeft", 0.3)
        edit(Sub() page.txtRightMargin.Text = "0.4", "MarginRight", 0.4)
        edit(Sub() page.cmbAlignment.SelectedIndex = 1, "Alignment", "Center")
        edit(Sub() Raise(page.chkColumnBackground), "ColorBackground", False)
        edit(Sub() Raise(page.chkAlternateBackground), "AlternateBackground", True)
        edit(Sub() Raise(page.chkBreakColumn), "BreakColumn", False)
        edit(Sub() Raise(page.chkBreakHeader), "BreakHeading", False)
        edit(Sub() Raise(page.chkMissingHeaders), "ShowMissingLetters", True)
        edit(Sub() page.txtBreakSpacing.Text = "0.25", "BreakSpacing", 0.25)
        edit(Sub() page.txtColumnTitle.Text = "Street", "Title", "Street")
        edit(Sub() Raise(page.chkDisplayTitle), "ShowTitle", False)
        edit(Sub() page.cmbTitleAlignment.SelectedIndex = 2, "TitleAlignment", "Right")
        ' Switching to Grid and back reloads each column's own values, so edits made to Listing do
        ' not spill into Grid.
        page.lstListingColumns.SelectedIndex = 1
        Assert.Equal({"$$ROW-$$COLUMN", "Grid"}, {page.txtExpression.Text, page.txtColumnTitle.Text})
        page.lstListingColumns.SelectedIndex = 0
        Assert.Equal({"[NAME]$$DOTS", "1.5", "Center", "Street"}, {page.txtExpression.Text, page.txtColumnWidth.Text, page.cmbAlignment.Text, page.txtColumnTitle.Text})
        Assert.False(page.chkDisplayTitle.Checked)
        Assert.Equal("$$ROW-$$COLUMN", Listing("Expression", "Grid"))
        Assert.True(page.IsPageDirty And siteChanges > 0)
    End Sub

    <Fact>
    Public Sub ExpressionBuilderOffersTheFieldsAndTokensAndCancelKeepsTheExpression()
        Open()
        Dim offered As String() = Nothing
        Clicking(page.cmdExpression, Sub(f)
                                         Dim all = Dialogs.Controls(f)
                                         offered = Items(all.First(Function(c) c.Name = "lstFields"))
                                         ' Text typed in the builder and confirmed with OK goes to
                                         ' both the expression box and the stored Listing column.
                                         all.First(Function(c) c.Name = "txtExpression").Text = "[NAME] $$DOTS"
                                         Dialogs.Click(f, "OK")
                                     End Sub)
        Assert.Subset(New HashSet(Of String)(offered), New HashSet(Of String) From {"[NAME]", "$$ROW", "$$COLUMN", "$$CENTERX", "$$CENTERY", "$$DOTS"})
        Assert.Equal({"[NAME] $$DOTS", "[NAME] $$DOTS"}, {page.txtExpression.Text, Listing("Expression")})
        ' Cancel leaves the expression unchanged.
        Clicking(page.cmdExpression, Answer("Cancel"))
        Assert.Equal("[NAME] $$DOTS", page.txtExpression.Text)
    End Sub

    <Fact>
    Public Sub PickersReplaceTheSymbolsAndTheirPreviews()
        Open()
        ' Each tuple is a picker button, its preview box, and the Listing column key it writes.
        ' Text symbols are checked for size 14, fills for red.
        For Each picker In {(page.cmdColumnFont, page.picColumnFont, "ColumnFontSymbol"), (page.cmdBreakFont, page.picBreakFont, "BreakFontSymbol"),
                            (page.cmdTitleFont, page.picTitleFont, "TitleFontSymbol"), (page.cmdColumnBackgroundsymbol, page.picBackgroundSymbol, "BackgroundSymbol"),
                            (page.cmdAlternateBackgroundSymbol, page.picAlternateBackgroundSymbol, "AlternateBackgroundSymbol"),
                            (page.cmdTitleBackground, page.picTitleBackground, "TitleBackgroundSymbol")}
            Dim preview = picker.Item2.Image
            Clicking(picker.Item1, AddressOf Pick)
            Dim symbol As Object = Listing(picker.Item3)
            If TypeOf symbol Is ITextSymbol Then
                Assert.Equal({"14", "Helvetica  14"}, {symbol.Font.Size.ToString, symbol.Text})
            Else
                Assert.Equal(ColorTranslator.ToWin32(Color.Red), symbol.Color.RGB)
            End If
            Assert.NotSame(preview, picker.Item2.Image)
        Next
        ' After Cancel, the size picked earlier stays.
        Clicking(page.cmdColumnFont, Answer("Cancel"))
        Assert.Equal(14D, Listing("ColumnFontSymbol").Font.Size)
    End Sub

    <Fact>
    Public Sub ToAllButtonsGiveEveryColumnTheShownColumnsSettings()
        ' Grid and Page start with fonts of sizes 8 and 9 and a different fill, so the copy from
        ' Listing can be seen.
        Open(Sub(s)
                 For Each name In {"Grid", "Page"}
                     Column(s, name).SetProperty("ColumnFontSymbol", SampleDocument.TextSymbol(8, False))
                     Column(s, name).SetProperty("TitleFontSymbol", SampleDocument.TextSymbol(9, False))
                     Column(s, name).SetProperty("BackgroundSymbol", Fill(100))
                 Next
             End Sub)
        ' Listing's AlternateBackground flips to True and its top margin becomes 0.2 before
        ' copying.
        Raise(page.chkAlternateBackground)
        page.txtTopMargin.Text = "0.2"
        For Each button In {page.cmdColumnFontToAll, page.cmdTitleSymbolsToAll, page.cmdBackgroundToAll, page.cmdMarginsToAll}
            Raise(button)
        Next
        For Each name In {"Grid", "Page"}
            ' Together the four buttons give Grid and Page Listing's font sizes (10 and 12), its
            ' white background, the alternate background flag, and its margins.
            Assert.Equal({10D, 12D}, {Listing("ColumnFontSymbol", name).Font.Size, Listing("TitleFontSymbol", name).Font.Size})
            Assert.Equal({True, &HFFFFFF, 0.2}, {Listing("AlternateBackground", name), Listing("BackgroundSymbol", name).Color.RGB, Listing("MarginTop", name)})
        Next
    End Sub

    <Fact>
    Public Sub DisplayOrderMovesAndDirectionAreStored()
        Open()
        Dim move = Sub(button As Button, expected As String())
                       Raise(button)
                       Assert.Equal(expected, Keys(Stored("ColumnDisplayOrder")))
                       Assert.Equal(expected, Items(page.lstDisplayOrder))
                   End Sub
        ' The moved item stays selected. Down on Listing, then Bottom, then Top each move Listing,
        ' and Up then moves Grid from index 2.
        page.lstDisplayOrder.SelectedIndex = 0
        move(page.cmdOrderDown, {"Grid", "Listing", "Page"})
        move(page.cmdOrderBottom, {"Grid", "Page", "Listing"})
        move(page.cmdOrderTop, {"Listing", "Grid", "Page"})
        page.lstDisplayOrder.SelectedIndex = 2
        move(page.cmdOrderUp, {"Listing", "Page", "Grid"})
        ' With nothing selected, a move button changes nothing.
        page.lstDisplayOrder.SelectedIndex = -1
        move(page.cmdOrderDown, {"Listing", "Page", "Grid"})
        page.OptDisplayDirectionRtoL.Checked = True
        Assert.False(Stored("DisplayLeftToRight"))
        page.OptDisplayDirectionLtoR.Checked = True
        Assert.True(Stored("DisplayLeftToRight"))
    End Sub

    <Fact>
    Public Sub SortOrderMovesKeepTheChecksAndSortingIsStored()
        Open()
        Dim move = Sub(button As Button, expected As String)
                       If button IsNot Nothing Then Raise(button)
                       Dim order As IPropertySet = Stored("ColumnSortOrder")
                       Assert.Equal(expected, String.Join(" ", Keys(order).Select(Function(k) k & "=" & order.GetProperty(k))))
                   End Sub
        ' Unchecking Grid stores False for it at once.
        page.lstSortOrder.SetItemChecked(1, False)
        move(Nothing, "Listing=True Grid=False Page=True")
        page.lstSortOrder.SelectedIndex = 1
        ' Moving an entry carries its check value with it, so Grid stays False wherever it goes.
        move(page.cmdSortTop, "Grid=False Listing=True Page=True")
        move(page.cmdSortBottom, "Listing=True Page=True Grid=False")
        move(page.cmdSortUp, "Listing=True Grid=False Page=True")
        move(page.cmdSortDown, "Listing=True Page=True Grid=False")
        page.lstSortOrder.SelectedIndex = -1
        move(page.cmdSortUp, "Listing=True Page=True Grid=False")
        Assert.Equal({"Listing", "Page"}, page.lstSortOrder.CheckedItems.Cast(Of String))
        ' SortColumns starts True, so the click turns it off.
        Raise(page.chkSortIndex)
        Assert.False(Stored("SortColumns"))
        page.OptSortOrderDescending.Checked = True
        Assert.False(Stored("SortAscending"))
        page.OptSortOrderAscending.Checked = True
        Assert.True(Stored("SortAscending"))
    End Sub

    <Fact>
    Public Sub OptionsTabEditsAreStored()
        Open()
        Dim edit = Sub(change As Action, key As String, expected As Object)
                       change()
                       Assert.Equal(key & "=" & expected.ToString, key & "=" & Stored(key).ToString)
                   End Sub
        edit(Sub() Raise(page.chkMultipleColumnGroups), "RepeatColumns", False)
        edit(Sub() page.txtGroupSpacing.Text = "0.3", "RepeatSpacing", 0.3)
        edit(Sub() Raise(page.chkCombineListings), "CombineListings", True)
        edit(Sub() page.optCombineListingsChar.Checked = True, "CombineWithNewLine", False)
        edit(Sub() page.txtCombineDelimeter.Text = " / ", "CombineDelimeter", " / ")
        edit(Sub() Raise(page.chkCombineFirstAndLast), "CombineFirstAndLast", True)
        edit(Sub() Raise(page.chkClearRepeatingText), "ClearRepeatingText", True)
        edit(Sub() Raise(page.chkAddStartingBreak), "AddStartingBreak", True)
        edit(Sub() Raise(page.chkWrapText), "WrapText", True)
        edit(Sub() Raise(page.chkIndexCenterOnly), "IndexCenterOnly", True)
        edit(Sub() Raise(page.chkAllowFrameExpansion), "AllowFrameExpansion", True)
        edit(Sub() page.optCombineListingsNewLine.Checked = True, "CombineWithNewLine", True)
        ' Text that is not a number stores 0.1, not the previous 0.3.
        edit(Sub() page.txtGroupSpacing.Text = "wide", "RepeatSpacing", 0.1)
    End Sub

    <Fact>
    Public Sub ApplyStoresACopyOnTheElementRefreshesTheLayoutAndClearsTheDirtyFlag()
        Open()
        Dim refresh As New Command
        ' The counting command is registered under the refresh command's name, so Apply runs it
        ' instead of a real refresh.
        CType(CType(CreateObject("esriFramework.AppRef"), IApplication).Document.CommandBars, CommandBars).Register("FENDEVEXLayoutsCmds.RefreshLayout", refresh)
        page.txtColumnTitle.Text = "Street"
        Assert.True(page.IsPageDirty)
        Dim changes = siteChanges
        page.Apply()
        Assert.False(page.IsPageDirty)
        ' Apply tells the site once more and runs the refresh command once.
        Assert.Equal({changes + 1, 1}, {siteChanges, refresh.Runs})
        Assert.Equal("Street", Column(Settings(element), "Listing").GetProperty("Title"))
        Assert.False(CType(element, IFrameElement).DraftMode)
        ' The element holds a copy of the settings, so edits after Apply do not reach it until the
        ' next Apply.
        page.txtColumnTitle.Text = "Road"
        Assert.Equal("Street", Column(Settings(element), "Listing").GetProperty("Title"))
        Dim manager As New LorvoNiaManager
        manager.SetIndexElement(element)
        manager.RefreshIndex()
        ' Redrawing uses the applied title "Street" in the title row.
        Assert.Contains("Street | Grid | Page", DrawnRows(element))
    End Sub

    <Fact>
    Public Sub ApplyOfAnIndexThatCannotBeDrawnGoesToDraftModeWithAMessage()
        Open()
        ' Choosing <None> as the frame makes the index undrawable. Apply still stores the
        ' settings, puts the element in draft mode, shows the message and clears the dirty flag.
        page.cmbDataFrame.SelectedIndex = 0
        Assert.Contains("Page Index can not be drawn with current properties.", Assert.Single(Seen(AddressOf page.Apply)))
        Assert.True(CType(element, IFrameElement).DraftMode)
        Assert.Equal("<None>", Settings(element).GetProperty("DataFrameName"))
        Assert.False(page.IsPageDirty)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheElementAndDeactivateDisposesThePage()
        Open()
        page.txtColumnTitle.Text = "Street"
        ' Cancel drops the working edits, and the element keeps its title "Listing".
        page.Cancel()
        Assert.False(page.IsPageDirty)
        Assert.Equal("Listing", Column(Settings(element), "Listing").GetProperty("Title"))
        page.Deactivate()
        Assert.True(page.IsDisposed)
    End Sub

    <Fact>
    Public Sub RegistrationAddsAndRemovesTheElementPropertyPageCategory()
        Dim key = "CLSID\{72476E99-62F7-4BD4-A0A3-81B1F5898CAC}"
        Dim category = key & "\Implemented Categories\{B56A7C49-83D4-11D2-A2E9-080009B6F22B}"
        Try
            ' Registering adds the category subkey under the class key, and unregistering removes
            ' it again.
            PageIndexPropertyPage.RegisterFunction(GetType(PageIndexPropertyPage))
            Assert.NotNull(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(category))
            PageIndexPropertyPage.UnregisterFunction(GetType(PageIndexPropertyPage))
            Assert.Null(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(category))
        Finally
            ' DeleteSubKeyTree with False does not throw if the key is already gone, so the
            ' cleanup runs whatever happened above.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(key, False)
        End Try
    End Sub

End Class
