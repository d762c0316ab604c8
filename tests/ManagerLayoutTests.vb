Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports LorvoNia
Imports LorvoNia.Example.SampleDocument

''' <summary>How the rows are sorted, merged and laid out in the frame. The map (0..1200 x 0..800) has a 3 x 2 grid: rows A (top) and B,
''' columns 1..3, cells 400 map units square. Each street is a short line at (x, y).</summary>
Public Class ManagerLayoutTests

    ''' <summary>
    ''' Frame is 7.5 by 4 page units; ShortFrame keeps that width but is only 1 unit tall, so a
    ''' short list already overflows it and has to repeat to the right. ListingAndGrid defines two
    ''' columns: the street name, and its grid cell built from the row and column tokens.
    ''' </summary>
    Private Shared ReadOnly Frame As IEnvelope = Box(0.5, 0.5, 8, 4.5)
    Private Shared ReadOnly ShortFrame As IEnvelope = Box(0.5, 0.5, 8, 1.5)
    Private Shared ReadOnly ListingAndGrid()() As String = {New String() {"Listing", "[NAME]"}, New String() {"Grid", "$$ROW-$$COLUMN"}}

    ''' <summary>Draws a page index in frame over streets ("name,x,y;..."), after setup changed
    ''' its page index properties.</summary>
    Private Shared Function Draw(ByVal frame As IEnvelope, ByVal streets As String, ByVal setup As Action(Of IPropertySet), ByVal columns()() As String, Optional ByVal doc As IMxDocument = Nothing) As IGroupElement
        ' A caller that needs extra layout content, such as the wrapping test's legend, passes its
        ' own document; otherwise each call starts from a fresh sample.
        doc = If(doc, StartDocument())
        Dim features As New List(Of KeyValuePair(Of String, IGeometry))
        For Each street In streets.Split(";"c)
            Dim parts = street.Split(","c)
            features.Add(New KeyValuePair(Of String, IGeometry)(parts(0), Line(parts(1), parts(2), parts(1) + 50, parts(2))))
        Next
        AddLayer(doc.Maps.Item(0), "Streets", features)
        Dim element = AddPageIndex(doc, frame, "Streets", 0, columns)
        ' The setup changes the live PageIndexProperties set held on the element, so it has to run
        ' before RefreshIndex for its settings to affect the drawing.
        If setup IsNot Nothing Then setup(CType(CType(element, IElementProperties).CustomProperty, IPropertySet).GetProperty("SelriNexProperties").GetProperty("PageIndexProperties"))
        ' The manager has to be given the element before RefreshIndex; the drawn row, title and
        ' break groups are then children of the returned element.
        Dim manager As New LorvoNiaManager
        manager.SetIndexElement(element)
        manager.RefreshIndex()
        Return element
    End Function

    ''' <summary>A setup setting the given properties (name, value, ...); "Listing.Title" names a
    ''' column's property.</summary>
    Private Shared Function Setting(ParamArray values() As Object) As Action(Of IPropertySet)
        ' The values come in name/value pairs, so an odd count makes values(i + 1) fail on the
        ' last name. A name with exactly one dot, such as "Listing.Title", sets that property on
        ' the column named before the dot. Any other name, including one with two dots, sets the
        ' top-level property named by its first part.
        Return Sub(p)
                   For i As Integer = 0 To values.Length - 1 Step 2
                       Dim name() As String = CStr(values(i)).Split("."c)
                       If name.Length = 2 Then p.GetProperty("ColumnsProperties").GetProperty(name(0)).SetProperty(name(1), values(i + 1)) Else p.SetProperty(name(0), values(i + 1))
                   Next
               End Sub
    End Function

    ''' <summary>The drawn groups named (ROWGROUP, TITLEGROUP, BREAKGROUP) in drawing order.</summary>
    Private Shared Function Groups(ByVal element As IGroupElement, ParamArray names() As String) As List(Of IGroupElement)
        ' Only direct children are checked, and they are kept in the element's own order, so
        ' callers can compare neighbours by position.
        Groups = New List(Of IGroupElement)
        For i As Integer = 0 To element.ElementCount - 1
            If names.Contains(CType(element.Element(i), IElementProperties).Name) Then Groups.Add(element.Element(i))
        Next
    End Function

    ''' <summary>The texts of a group's column cells joined with " | ".</summary>
    Private Shared Function Text(ByVal group As IGroupElement) As String
        Dim texts As New List(Of String)
        For i As Integer = 0 To group.ElementCount - 1
            ' Each child of a drawn group is a cell group: element 0 is its background and element
            ' 1 is its text. A cell cleared by ClearRepeatingText therefore still adds an entry, a
            ' single space.
            texts.Add(CType(CType(group.Element(i), IGroupElement).Element(1), ITextElement).Text)
        Next
        Return String.Join(" | ", texts)
    End Function

    Private Shared Function Rows(ByVal element As IGroupElement) As List(Of String)
        ' Title and break groups are left out, so the result holds only listed features.
        Return Groups(element, "ROWGROUP").Select(AddressOf Text).ToList
    End Function

    Private Shared Function Env(ByVal element As IElement) As IEnvelope
        Return element.Geometry.Envelope
    End Function

    <Fact>
    Public Sub SortIsNumberAwareOnTheCheckedColumnsAscendingOrDescending()
        ' Default order is ascending and number-aware: "Street 2" comes before "Street 10",
        ' although plain string order would put "Street 10" first. The grid cells follow from the
        ' coordinates: (100,100) is B-1, (500,500) is A-2 and (900,500) is A-3.
        Const streets As String = "Street 10,100,100;Street 2,500,500;Avenue 3,900,500"
        Assert.Equal({"Avenue 3 | A-3", "Street 2 | A-2", "Street 10 | B-1"}, Rows(Draw(Frame, streets, Nothing, ListingAndGrid)))
        Assert.Equal({"Street 10 | B-1", "Street 2 | A-2", "Avenue 3 | A-3"}, Rows(Draw(Frame, streets, Setting("SortAscending", False), ListingAndGrid)))
        ' Listing is unchecked in ColumnSortOrder, so only Grid sorts, descending: B-1, then A-3,
        ' then A-2. The names play no part.
        Assert.Equal({"Street 10 | B-1", "Avenue 3 | A-3", "Street 2 | A-2"}, Rows(Draw(Frame, streets, Sub(p)
                p.SetProperty("SortAscending", False)
                p.GetProperty("ColumnSortOrder").SetProperty("Listing", False)
            End Sub, ListingAndGrid)))
        ' With SortColumns off, rows keep the order the features were added in.
        Assert.Equal({"Street 10", "Street 2", "Avenue 3"}, Rows(Draw(Frame, streets, Setting("SortColumns", False), {New String() {"Listing", "[NAME]"}})))
    End Sub

    <Fact>
    Public Sub DuplicateRowsAreRemovedIgnoringCase()
        ' At (100,500), (150,550), (200,600) and (300,700) the streets all fall in A-1, so "MAIN
        ' ST" and the second "Main St" there repeat the first row, ignoring case, and are dropped.
        ' The "Main St" at (100,100) is in B-1 and stays.
        Assert.Equal({"Main St | A-1", "Main St | B-1", "Oak Ave | A-1"}, Rows(Draw(Frame, "Main St,100,500;Oak Ave,150,550;MAIN ST,200,600;Main St,100,100;Main St,300,700", Nothing, ListingAndGrid)))
    End Sub

    <Fact>
    Public Sub CombiningJoinsTheLastColumnOfNeighbouringRowsWithADelimiterANewLineOrFirstAndLast()
        ' Main St touches A-1, A-2, A-3 (900,500) and B-2 (500,100). Combining folds these four
        ' rows into one, joining the last column's texts; Oak Ave stays a separate row. With
        ' CombineFirstAndLast only the first and last cells, A-1 and B-2, are kept.
        Const streets As String = "Main St,100,500;Main St,500,500;Oak Ave,100,600;Main St,900,500;Main St,500,100"
        Dim combine = Function(newLine As Boolean, firstAndLast As Boolean) Rows(Draw(Frame, streets,
            Setting("CombineListings", True, "CombineWithNewLine", newLine, "CombineDelimeter", "; ", "CombineFirstAndLast", firstAndLast), ListingAndGrid))
        Assert.Equal({"Main St | A-1; A-2; A-3; B-2", "Oak Ave | A-1"}, combine(False, False))
        Assert.Equal({"Main St | A-1" & vbCrLf & "A-2" & vbCrLf & "A-3" & vbCrLf & "B-2", "Oak Ave | A-1"}, combine(True, False))
        Assert.Equal({"Main St | A-1; B-2", "Oak Ave | A-1"}, combine(False, True))
    End Sub

    <Fact>
    Public Sub RepeatingTextIsClearedUpToTheFirstDifferingColumnSkippingGridColumns()
        ' The second Main St row repeats Listing and Kind from the row above, so both of those
        ' cells become a single space. Its Grid text A-2 differs and stays. Oak Ave differs in the
        ' first column, so nothing on its row is cleared.
        Dim element = Draw(Frame, "Main St,100,500;Main St,500,500;Oak Ave,100,600", Setting("ClearRepeatingText", True), {New String() {"Listing", "[NAME]"}, New String() {"Kind", "Road"}, New String() {"Grid", "$$ROW-$$COLUMN"}})
        Assert.Equal({"Main St | Road | A-1", "  |   | A-2", "Oak Ave | Road | A-1"}, Rows(element))
    End Sub

    <Fact>
    Public Sub BreakRowsHeadEachNewFirstLetterAndTheStartingBreakTopsTheList()
        ' A break heading shows the first letter of its group, and letters are grouped ignoring
        ' case, so "Main St" and "mill Rd" share one heading. When sorting descending, the heading
        ' takes the letter as written on the group's first row ("m"). "12 Main" never gets a
        ' heading of its own: ascending, it comes first and nothing precedes it without a starting
        ' break; descending, it follows the A group.
        Const streets As String = "12 Main,100,100;Avenue 3,200,200;Main St,300,300;mill Rd,400,400;Street 2,500,500"
        Dim names = {New String() {"Listing", "[NAME]"}}
        Assert.Equal({"12 Main", "A", "Avenue 3", "M", "Main St", "mill Rd", "S", "Street 2", "Listing"}, DrawnRows(Draw(Frame, streets, Nothing, names)))
        Assert.Equal({"S", "Street 2", "m", "mill Rd", "Main St", "A", "Avenue 3", "12 Main", "Listing"}, DrawnRows(Draw(Frame, streets, Setting("SortAscending", False, "AddStartingBreak", True), names)))
        ' Substring(16) drops "12 Main,100,100;". With BreakHeading off, each break row still
        ' takes its place but shows a space, and ShowTitle False removes the title row.
        Assert.Equal({" ", "Avenue 3", " ", "Main St", "mill Rd", " ", "Street 2"}, DrawnRows(Draw(Frame, streets.Substring(16),
            Setting("AddStartingBreak", True, "Listing.BreakHeading", False, "Listing.ShowTitle", False), names)))
    End Sub

    <Fact>
    Public Sub ColumnGroupsWithTitlesRepeatToTheRightUntilTheFrameIsFullUnlessItMayExpand()
        ' Street 1 to Street 14 all sit at x = 100, with y rising 20 at a time, so they share cell
        ' B-1 and sort number-aware as 1..14.
        Dim streets = String.Join(";", Enumerable.Range(1, 14).Select(Function(i) "Street " & i & ",100," & i * 20))
        Dim setup = Function(expand As Boolean) Setting("RepeatSpacing", 0.3, "AllowFrameExpansion", expand, "Listing.Title", "Streets", "Listing.BreakColumn", False)
        Dim element = Draw(ShortFrame, streets, setup(False), {New String() {"Listing", "[NAME]"}})
        Dim placed = Groups(element, "ROWGROUP"), titles = Groups(element, "TITLEGROUP")
        ' tops holds the distinct left edges of the row groups, one per column group. In the frame
        ' 1 unit tall, the rows fill three groups before the frame's width runs out, so some rows
        ' go undrawn.
        Dim tops = placed.Select(Function(r) Env(r).XMin).Distinct.ToList
        Assert.Equal(3, tops.Count)
        Assert.True(placed.Count < 14)
        Assert.Equal(tops.Count, titles.Count)
        For i As Integer = 0 To titles.Count - 1
            Assert.Equal("Streets", Text(titles(i)))
            Assert.Equal(ShortFrame.YMax, Env(titles(i)).YMax, 6)
            Assert.Equal(tops(i), Env(titles(i)).XMin, 6)
        Next
        ' Rows inside a group stack downward without overlapping. A new group starts only once the
        ' previous row reaches the frame's bottom exactly, and it begins RepeatSpacing (0.3) to
        ' the right of that row's right edge.
        For i As Integer = 1 To placed.Count - 1
            Assert.True(Env(placed(i)).YMin >= ShortFrame.YMin - 0.000001)
            If Env(placed(i)).XMin = Env(placed(i - 1)).XMin Then
                Assert.True(Env(placed(i)).YMax <= Env(placed(i - 1)).YMin + 0.000001)
            Else
                Assert.Equal(Env(placed(i - 1)).XMax + 0.3, Env(placed(i)).XMin, 6)
                Assert.Equal(ShortFrame.YMin, Env(placed(i - 1)).YMin, 6)
            End If
        Next
        ' The drawn rows are Street 1..n in order, so the rows left out are the tail of the list.
        Assert.Equal(Enumerable.Range(1, placed.Count).Select(Function(i) "Street " & i), Rows(element))

        ' With AllowFrameExpansion, all 14 rows are placed, and the last group starts beyond the
        ' frame's right edge.
        element = Draw(ShortFrame, streets, setup(True), {New String() {"Listing", "[NAME]"}})
        Assert.Equal(14, Groups(element, "ROWGROUP").Count)
        Assert.True(Env(Groups(element, "ROWGROUP").Last).XMin > ShortFrame.XMax)
    End Sub

    <Fact>
    Public Sub ALastRowThatOverflowsOpensANewColumnGroupUnderItsTitle()
        Dim streets = String.Join(";", Enumerable.Range(1, 10).Select(Function(i) "Street " & i & ",100," & i * 20))
        ' The frame is 6 by 1.14 units, the column 1.7 wide and the spacing 0.25. The tenth row
        ' does not fit below the third group, so a fourth group opens with its own title, and the
        ' row is placed directly under that title.
        Dim element = Draw(Box(0.5, 0.5, 6.5, 1.64), streets, Setting("RepeatSpacing", 0.25, "AllowFrameExpansion", True, "Listing.ColumnWidth", 1.7, "Listing.Title", "Streets", "Listing.BreakColumn", False), {New String() {"Listing", "[NAME]"}})
        Dim placed = Groups(element, "ROWGROUP"), titles = Groups(element, "TITLEGROUP")
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) "Street " & i), Rows(element))
        Assert.Equal(4, titles.Count)
        Assert.Equal(Env(titles(3)).XMin, Env(placed(9)).XMin, 6)
        Assert.Equal(Env(titles(3)).YMin, Env(placed(9)).YMax, 6)
    End Sub

    <Fact>
    Public Sub AnIndexWhoseColumnsAreWiderThanItsFrameCannotBeDrawn()
        Dim doc = StartDocument()
        AddLayer(doc.Maps.Item(0), "Streets", New Dictionary(Of String, IGeometry) From {{"Main St", Line(100, 100, 200, 100)}})
        Dim manager As New LorvoNiaManager
        ' The same two-column setup cannot be drawn in a frame 3 units wide but can in one 4 units
        ' wide, so the columns together need more than 3 units and at most 4.
        Assert.False(manager.CanDrawIndex(AddPageIndex(doc, Box(0.5, 0.5, 3.5, 4.5), "Streets", 0, ListingAndGrid)))
        Assert.True(manager.CanDrawIndex(AddPageIndex(doc, Box(0.5, 0.5, 4.5, 4.5), "Streets", 0, ListingAndGrid)))
    End Sub

    <Fact>
    Public Sub RightToLeftMirrorsColumnsAndColumnGroupsInTheFrame()
        Dim streets = "Avenue 9,100,180;" & String.Join(";", Enumerable.Range(1, 8).Select(Function(i) "Street " & i & ",100," & i * 20))
        ' Two columns 1.5 wide make each row 3 units wide. Nine sorted rows overflow the short
        ' frame into a second group.
        Dim element = Draw(ShortFrame, streets, Setting("DisplayLeftToRight", False, "Listing.ColumnWidth", 1.5, "Grid.ColumnWidth", 1.5), ListingAndGrid)
        Dim placed = Groups(element, "ROWGROUP")
        ' Right to left, the first group is flush with the frame's right edge and later groups lie
        ' to its left.
        Assert.Equal(ShortFrame.XMax, Env(placed(0)).XMax, 6)
        Assert.True(Env(placed.Last).XMax < Env(placed(0)).XMin)
        For Each group In placed.Concat(Groups(element, "TITLEGROUP", "BREAKGROUP"))
            ' Inside every row, title and break group, cell 0 (Listing) sits to the right of cell
            ' 1 (Grid): the left edge of the first meets the right edge of the second.
            Assert.Equal(Env(group.Element(0)).XMin, Env(group.Element(1)).XMax, 6)
        Next
    End Sub

    <Fact>
    Public Sub WrappingMovesRowsBelowALayoutElementOverlappingTheFrame()
        Dim doc = StartDocument()
        ' The legend covers (1,3.5)..(3,4.5), which overlaps the top of Frame, whose top is at
        ' 4.5.
        Dim legend As IElement = New RectangleElement With {.Name = "Legend", .Geometry = Box(1, 3.5, 3, 4.5)}
        CType(doc.PageLayout, IGraphicsContainer).AddElement(legend, 0)
        Dim element = Draw(Frame, "Main St,100,100;Oak Ave,500,100;Street 2,900,100", Setting("WrapText", True), ListingAndGrid, doc)
        Dim placed = Groups(element, "TITLEGROUP").Concat(Groups(element, "BREAKGROUP", "ROWGROUP")).ToList
        ' With WrapText on, the title moves below the legend and every later group stacks below
        ' the one before it. The break rows "O" and "S" show a space in the Grid column.
        Assert.Equal({"Listing | Grid", "Main St | B-1", "O |  ", "Oak Ave | B-2", "S |  ", "Street 2 | B-3"}, placed.Select(AddressOf Text))
        Assert.True(Env(placed(0)).YMax < Env(legend).YMin)
        For i As Integer = 1 To placed.Count - 1
            Assert.True(Env(placed(i)).YMax <= Env(placed(i - 1)).YMin + 0.000001)
        Next
        ' Without WrapText, the same document draws its title at the frame's top even though the
        ' legend overlaps it.
        Assert.Equal(Frame.YMax, Env(Groups(Draw(Frame, "Main St,100,100", Nothing, ListingAndGrid, doc), "TITLEGROUP")(0)).YMax, 6)
    End Sub

    <Fact>
    Public Sub LongTextSplitsToTheColumnWidthAndDotsFillIt()
        Const streets As String = "Martin Luther King Boulevard,100,100;Oak Ave,100,200"
        ' $$DOTS fills whatever part of the column width the text leaves with dots.
        Dim drawn = Function(width As Double) Groups(Draw(Frame, streets, Setting("Listing.Expression", "[NAME]$$DOTS", "Listing.ColumnWidth", width), ListingAndGrid), "ROWGROUP")
        Dim narrow = drawn(1.2), wide = drawn(2.5)
        Dim longText = Text(narrow(0)), shortText = Text(narrow(1))
        Assert.Matches("^Martin Luther\s+King\s+Boulevard\.+ \| B-1$", longText.Replace(vbCrLf, " "))
        Assert.Contains(vbCrLf, longText)
        Assert.True(Env(narrow(0)).Height > Env(narrow(1)).Height)
        Dim backgrounds = {0, 1}.Select(Function(c) Env(CType(narrow(0).Element(c), IGroupElement).Element(0))).ToList
        Assert.Equal({backgrounds(0).YMin, backgrounds(0).YMax}, {backgrounds(1).YMin, backgrounds(1).YMax})
        Assert.Matches("^Oak Ave\.+ \| B-1$", shortText)
        ' At width 2.5, Oak Ave gets more dots, and the long name fits on one line.
        Assert.Matches("^Oak Ave\.+ \| B-1$", Text(wide(1)))
        Assert.True(Text(wide(1)).Length > shortText.Length)
        Assert.DoesNotContain(vbCrLf, Text(wide(0)))
    End Sub

End Class
