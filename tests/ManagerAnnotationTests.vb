Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports LorvoNia
Imports LorvoNia.Example.SampleDocument

''' <summary>Listings of annotation and of graphic text. The map (0..1200 x 0..800) has a 3 x 2 grid:
''' rows A (top) and B, columns 1..3, cells 400 map units square.</summary>
Public Class ManagerAnnotationTests

    Private Shared Function Text(ByVal s As String, ByVal x As Double, ByVal y As Double) As IElement
        Return New TextElement With {.Text = s, .Geometry = New Point With {.X = x, .Y = y}}
    End Function

    ''' <summary>Places the texts (and a rectangle inside the frame) in the container.</summary>
    Private Shared Sub Place(ByVal container As IGraphicsContainer, ParamArray texts() As IElement)
        For Each element In texts
            container.AddElement(element, 0)
        Next
        ' The rectangle carries no text, and none of the expected listings has a row for it.
        container.AddElement(New RectangleElement With {.Geometry = Box(500, 500, 700, 700)}, 0)
    End Sub

    ''' <summary>A page index on the document listing layerName ("$$ANNOTATION" and the grid cell),
    ''' drawn; the drawn rows, after asserting that no error was shown.</summary>
    Private Shared Function Drawn(ByVal doc As MxDocument, ByVal layerName As String, ByVal source As Integer) As List(Of String)
        ' The box is given in page units, while the texts are placed in map units; the two fields
        ' ask each row for the annotation text and its grid cell as row letter, dash, column
        ' number.
        Dim element = AddPageIndex(doc, Box(0.5, 0.5, 8, 4.5), layerName, source, {"Listing", "$$ANNOTATION"}, {"Grid", "$$ROW-$$COLUMN"})
        Dim manager As New LorvoNiaManager, errors As New List(Of String)
        ' Each dialog that opens during the body is recorded by its message and closed with OK, so
        ' a modal box cannot stall the test; the record is checked empty afterwards.
        Dialogs.Answering(Sub(f)
                              errors.Add(Dialogs.Message(f))
                              Dialogs.Click(f, "OK")
                          End Sub, Sub()
                                       ' Runs inside the body so that any dialog these three calls
                                       ' open is answered.
                                       Assert.True(manager.CanDrawIndex(element))
                                       manager.SetIndexElement(element)
                                       manager.RefreshIndex()
                                   End Sub)
        Assert.Empty(errors)
        Return DrawnRows(element)
    End Function

    <Fact>
    Public Sub DatabaseAnnotationListsItsTextInsideTheFrameOnceWithItsCell()
        Dim doc = StartDocument()
        Dim anno As New FDOGraphicsLayer With {.Name = "Street Anno"}
        doc.Maps.Item(0).AddLayer(anno)
        Place(anno, Text("Oak Ave", 1000, 200), Text("Main St", 200, 600), Text("Off Map", 1500, 600), Text("Mill Rd", 600, 300))
        ' Mill Rd at (600, 300) lies below y = 400, so row B, and between x = 400 and 800, so
        ' column 2, giving B-2. Off Map at x = 1500 is past the 1200 edge and gets no row. The
        ' expected rows are alphabetical, with the heading row "O" before Oak Ave and the header
        ' row last.
        Assert.Equal({"Main St | A-1", "Mill Rd | B-2", "O |  ", "Oak Ave | B-3", "Listing | Grid"}, Drawn(doc, "Street Anno", 1))
    End Sub

    <Fact>
    Public Sub CoverageAnnotationListsTheTextItGeneratesInEachCell()
        Dim doc = StartDocument()
        Dim anno As New CoverageAnnotationLayer With {.Name = "Cover Anno"}
        doc.Maps.Item(0).AddLayer(anno)
        Place(anno, Text("Pine St", 1100, 700), Text("Elm St", 300, 100))
        ' Pine St at (1100, 700) is in the top row and the third column, giving A-3.
        Assert.Equal({"Elm St | B-1", "P |  ", "Pine St | A-3", "Listing | Grid"}, Drawn(doc, "Cover Anno", 1))
    End Sub

    <Fact>
    Public Sub DefaultGraphicsListsTheBasicGraphicsLayersOwnTextNotItsSublayers()
        Dim doc = StartDocument()
        Dim graphics As ICompositeGraphicsLayer = doc.Maps.Item(0).BasicGraphicsLayer
        Place(graphics, Text("Park", 900, 500), Text("Lake", 100, 100))
        ' Hidden sits in the "Labels" sublayer, so the expected listing for "<Default>" leaves it
        ' out.
        Place(graphics.AddLayer("Labels", Nothing), Text("Hidden", 300, 300))
        Assert.Equal({"Lake | B-1", "P |  ", "Park | A-3", "Listing | Grid"}, Drawn(doc, "<Default>", 2))
    End Sub

    <Fact>
    Public Sub NamedGraphicsSublayerListsOnlyItsOwnText()
        Dim doc = StartDocument()
        Dim graphics As ICompositeGraphicsLayer = doc.Maps.Item(0).BasicGraphicsLayer
        Place(graphics, Text("Default", 300, 300))
        Place(graphics.AddLayer("Other", Nothing), Text("Other", 300, 300))
        ' Off Map at x = -100 is left of the map and is absent, as are the texts of the default
        ' layer and of "Other" at the same point.
        Place(graphics.AddLayer("Labels", Nothing), Text("School", 700, 700), Text("Off Map", -100, 100))
        Assert.Equal({"School | A-2", "Listing | Grid"}, Drawn(doc, "Labels", 2))
    End Sub

    <Fact>
    Public Sub AnIndexCannotBeDrawnFromALayerOfTheWrongKindOrAMissingSublayer()
        Dim doc = StartDocument()
        Dim map As IMap = doc.Maps.Item(0)
        AddLayer(map, "Streets", {New KeyValuePair(Of String, IGeometry)("Main St", Line(50, 700, 1150, 700))})
        Dim manager As New LorvoNiaManager
        ' A line layer holds no annotation, so neither source 1 nor source 2 lets the index be
        ' drawn from it.
        Assert.False(manager.CanDrawIndex(AddPageIndex(doc, Box(0.5, 0.5, 8, 4.5), "Streets", 1, {"Listing", "$$ANNOTATION"})))
        Assert.False(manager.CanDrawIndex(AddPageIndex(doc, Box(0.5, 0.5, 8, 4.5), "Streets", 2, {"Listing", "$$ANNOTATION"})))
    End Sub

End Class
