Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports LorvoNia
Imports LorvoNia.Example.SampleDocument

''' <summary>What the manager lists from the map: the sample document (map 0..1200 x 0..800 in a 3 x 2
''' index grid of 400-unit cells, columns 1-3, rows A (top) and B) with a layer "Streets".</summary>
Public Class ManagerSourceTests

    ''' <summary>
    ''' Sample sets all four fields, so every test calls it before using them.
    ''' </summary>
    Private m_pDoc As IMxDocument
    Private m_pMap As IMap
    Private m_pLayer As IFeatureLayer
    Private m_pElement As IGroupElement

    ''' <summary>The streets (name, x1, y1, x2, y2 ...) on the map and a page index listing them in
    ''' the given columns (name, expression).</summary>
    Private Sub Sample(ByVal streets As Object()(), ParamArray columns()() As String)
        m_pDoc = StartDocument()
        m_pMap = m_pDoc.Maps.Item(0)
        ' Each row of streets is a name followed by coordinate values. These become a line through
        ' those points, so five values after the name give two points.
        m_pLayer = AddLayer(m_pMap, "Streets",
            streets.Select(Function(s) New KeyValuePair(Of String, IGeometry)(s(0), Line(s.Skip(1).Select(Function(v) CDbl(v)).ToArray))))
        m_pElement = AddPageIndex(m_pDoc, Box(0.5, 0.5, 8, 4.5), "Streets", 0, columns)
    End Sub

    Private Function Settings() As IPropertySet
        ' The returned set is the one stored on the element, not a copy, so SetProperty on it
        ' changes what the next Drawn call lists.
        Dim pCustom As IPropertySet = CType(m_pElement, IElementProperties).CustomProperty
        Return CType(pCustom.GetProperty("SelriNexProperties"), IPropertySet).GetProperty("PageIndexProperties")
    End Function

    Private Shared Function Area(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As IGeometry
        ' The polygon is built in map units and used for the map series page areas.
        Dim pPolygon As ISegmentCollection = New Polygon
        pPolygon.SetRectangle(Box(xMin, yMin, xMax, yMax))
        Return pPolygon
    End Function

    Private Function Frame() As IElement
        ' The frame found for the map holds the grids and custom properties that the grid and
        ' page-only listings read.
        Return CType(m_pDoc.PageLayout, IGraphicsContainer).FindFrame(m_pMap)
    End Function

    ''' <summary>Draws the index as the host does and gives its rows, the title row left out.</summary>
    Private Function Drawn(Optional ByVal pageNumber As Integer = 0) As String
        ' A new manager draws each time, so settings changed between calls are read afresh. Any
        ' drawn row starting with "Name" is dropped, including a street whose name begins that
        ' way.
        Dim manager As New LorvoNiaManager
        manager.SetIndexElement(m_pElement)
        manager.RefreshIndex(pageNumber)
        Return String.Join("; ", DrawnRows(m_pElement).Where(Function(r) Not r.StartsWith("Name")))
    End Function

    <Fact>
    Public Sub FeatureListingFollowsSelectionOptionCenterOnlyAndDefinitionQuery()
        ' The map extent is 0..1200 by 0..800. Inside lies wholly within it, Edge and Half cross
        ' its right edge, and Outside lies entirely right of it.
        Sample({New Object() {"Inside", 100, 100, 300, 300}, New Object() {"Edge", 1000, 100, 1500, 100},
                New Object() {"Half", 700, 500, 1300, 500}, New Object() {"Outside", 1300, 0, 1400, 900}},
               {"Name", "[NAME]"})
        Assert.Equal("Edge; Half; Inside", Drawn())
        ' SelectionOption 1 keeps only features wholly inside the extent.
        Settings.SetProperty("SelectionOption", 1)
        Assert.Equal("Inside", Drawn())
        Settings.SetProperty("SelectionOption", 0)
        ' IndexCenterOnly tests the feature's centre. Half's centre, (1000,500), is inside the
        ' extent; Edge's, (1250,100), is not.
        Settings.SetProperty("IndexCenterOnly", True)
        Assert.Equal("Half; Inside", Drawn())
        CType(m_pLayer, IFeatureLayerDefinition).DefinitionExpression = "NAME <> 'Half'"
        Assert.Equal("Inside", Drawn())
    End Sub

    <Fact>
    Public Sub GridListingGivesTheCellsOfEachFeature()
        ' Main St runs across row A through A-1, A-2 and A-3. Oak Ave crosses from B-1 into A-1.
        ' Street 10 stays in B-3.
        Sample({New Object() {"Main St", 50, 700, 1150, 700}, New Object() {"Oak Ave", 300, 100, 300, 750},
                New Object() {"Street 10", 900, 50, 1000, 350}},
               {"Name", "[NAME]"}, {"Grid", "$$ROW-$$COLUMN"})
        Assert.Equal("Main St | A-1; Main St | A-2; Main St | A-3; Oak Ave | A-1; Oak Ave | B-1; Street 10 | B-3", Drawn())
        ' The centres are (600,700) for Main St, so A-2; (300,425) for Oak Ave, so A-1 because y
        ' 425 is above 400; and (950,200) for Street 10, so B-3.
        Settings.SetProperty("IndexCenterOnly", True)
        Assert.Equal("Main St | A-2; Oak Ave | A-1; Street 10 | B-3", Drawn())
        ' With the grid hidden, the row and column tokens give nothing and only the dash remains.
        CType(Frame(), IMapGrids).MapGrid(0).Visible = False
        Assert.Equal("Main St | -; Oak Ave | -; Street 10 | -", Drawn())
    End Sub

    <Fact>
    Public Sub PageOnlyListingIndexesTheMapSeriesPage()
        ' Page 1 covers (0,0)..(400,400) and page 2 covers (800,400)..(1200,800). West lies in
        ' page 1, Across crosses page 1's right edge at y 200, and East lies in page 2.
        Sample({New Object() {"West", 100, 100, 300, 300}, New Object() {"Across", 300, 200, 500, 200},
                New Object() {"East", 900, 500, 1100, 700}}, {"Name", "[NAME]"})
        AddLayer(m_pMap, "Pages", {New KeyValuePair(Of String, IGeometry)("1", Area(0, 0, 400, 400)),
            New KeyValuePair(Of String, IGeometry)("2", Area(800, 400, 1200, 800))})
        ' The series settings sit on the map frame under the same SelriNexProperties nesting the
        ' index uses. They name the page layer and current page 2.
        Dim series As IPropertySet = New PropertySet, selriNex As IPropertySet = New PropertySet, custom As IPropertySet = New PropertySet
        series.SetProperty("IndexLayerName", "Pages")
        series.SetProperty("CurrentPage", 2)
        selriNex.SetProperty("MapSeriesProperties", series)
        custom.SetProperty("SelriNexProperties", selriNex)
        Dim seriesFrame As IElementProperties = Frame()
        seriesFrame.CustomProperty = custom
        Settings.SetProperty("SelectionOption", 2)
        ' With page number 0, the series' CurrentPage (2) decides, so only East is listed.
        ' Drawn(1) asks for page 1 instead.
        Assert.Equal("East", Drawn())
        Assert.Equal("Across; West", Drawn(1))
        ' SelectionOption 3 keeps only features wholly inside the page, which drops Across.
        Settings.SetProperty("SelectionOption", 3)
        Assert.Equal("West", Drawn(1))
        ' Without series properties on the frame, the page-only option no longer narrows the list
        ' to a page, so all three streets are listed.
        seriesFrame.CustomProperty = Nothing
        Assert.Equal("Across; East; West", Drawn(1))
    End Sub

    <Fact>
    Public Sub RotatedDataFrameListsFeaturesInTheTurnedCells()
        Sample({New Object() {"North", 700, 750, 900, 750}, New Object() {"South", 700, -150, 900, -150},
                New Object() {"West", 100, 400, 150, 400}}, {"Name", "[NAME]"}, {"Grid", "$$ROW-$$COLUMN"})
        ' Turned 90 degrees, the frame shows a different part of the map: South, below the
        ' unturned extent, is listed, and West, inside it, is not. The cells follow the turn.
        CType(m_pMap, IActiveView).ScreenDisplay.DisplayTransformation.Rotation = 90
        Assert.Equal("North | A-1; South | A-3", Drawn())
        CType(Frame(), IMapGrids).MapGrid(0).Visible = False
        Assert.Equal("North | -; South | -", Drawn())
    End Sub

    <Fact>
    Public Sub DraftModeRemovesTheDrawnRows()
        Sample({New Object() {"West", 100, 100, 300, 300}}, {"Name", "[NAME]"})
        Dim manager As New LorvoNiaManager
        manager.SetIndexElement(m_pElement)
        manager.RefreshIndex()
        ' The two drawn rows are the column title and West.
        Assert.Equal(2, DrawnRows(m_pElement).Count)
        manager.DraftMode()
        Assert.Empty(DrawnRows(m_pElement))
    End Sub

    <Fact>
    Public Sub UnresolvedFrameLayerOrColumnCannotBeDrawnAndRefreshReportsIt()
        Sample({New Object() {"West", 100, 100, 300, 300}}, {"Name", "[NAME]"})
        Dim manager As New LorvoNiaManager
        Assert.True(manager.CanDrawIndex(m_pElement))
        ' Each unresolved name makes CanDrawIndex false on its own: the data frame, the layer, and
        ' a column expression naming a field ([STREET]) that the layer lacks.
        Settings.SetProperty("DataFrameName", "Other")
        Assert.False(manager.CanDrawIndex(m_pElement))
        Settings.SetProperty("DataFrameName", "Layers")
        Settings.SetProperty("LayerName", "Other")
        Assert.False(manager.CanDrawIndex(m_pElement))
        Settings.SetProperty("LayerName", "Streets")
        CType(Settings.GetProperty("ColumnsProperties"), IPropertySet).GetProperty("Name").SetProperty("Expression", "[STREET]")
        Assert.False(manager.CanDrawIndex(m_pElement))
        Dim message As String = ""
        ' While the refresh runs, the handler answers each dialog it opens with OK and keeps the
        ' text of the last one.
        Dialogs.Answering(Sub(form)
                              message = Dialogs.Message(form)
                              Dialogs.Click(form, "OK")
                          End Sub, Sub()
                                       manager.SetIndexElement(m_pElement)
                                       manager.RefreshIndex()
                                   End Sub)
        Assert.Contains("properties have not been set", message)
        Assert.Empty(DrawnRows(m_pElement))
    End Sub

    <Fact>
    Public Sub GeometryHelpersConvertEnvelopesUnitsAndAngles()
        Dim manager As New LorvoNiaManager
        ' The 3 by 2 box gives area 6, and the polygon keeps the box's bounds.
        Dim polygon As IPolygon = manager.Env2Polygon(Box(1, 2, 4, 4))
        Assert.Equal(6, CType(polygon, IArea).Area, 6)
        Assert.Equal("1 2 4 4", String.Join(" ", polygon.Envelope.XMin, polygon.Envelope.YMin, polygon.Envelope.XMax, polygon.Envelope.YMax))
        Dim doc = StartDocument()
        Assert.Equal(0.0254, manager.PageUnitsToMapUnits(doc.PageLayout, doc.Maps.Item(0)), 6)
        Assert.Equal(Math.PI / 2, manager.Deg2Rad(90), 9)
    End Sub

End Class
