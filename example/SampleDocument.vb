Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>The host's part: a document whose page layout holds a map frame (a map of streets with
''' an index grid) and a page index group element set for those streets.</summary>
Public Module SampleDocument

    ''' <summary>Starts the application with a new document: map "Layers" (extent 0..1200 x
    ''' 0..800) in a frame at (0.5, 5)-(8, 10) inches on the page, with a 3 x 2 index grid.</summary>
    Public Function StartDocument() As MxDocument
        Dim doc As New MxDocument
        Dim map As New Map With {.Name = "Layers"}
        Dim extent As IEnvelope = New Envelope
        extent.PutCoords(0, 0, 1200, 800)
        map.Extent = extent
        doc.Maps.Add(map)
        ' The frame keeps the map's name, Layers, which AddPageIndex stores as DataFrameName. Its
        ' box is in page inches, while the map extent is in map units.
        Dim frame As New MapFrame With {.Name = "Layers", .Geometry = Box(0.5, 5, 8, 10), .Map = map}
        ' Three columns and two rows over the 1200 by 800 extent give cells 400 units wide and 400
        ' units high.
        frame.AddMapGrid(New IndexGrid With {.ColumnCount = 3, .RowCount = 2})
        CType(doc.PageLayout, IGraphicsContainer).AddElement(frame, 0)
        Dim app As New ESRI.ArcGIS.Framework.Application(doc)
        Return doc
    End Function

    ''' <summary>
    ''' Builds an envelope from two corner points. The same helper serves page boxes in inches and
    ''' map extents in map units.
    ''' </summary>
    Public Function Box(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As IEnvelope
        Box = New Envelope
        Box.PutCoords(xMin, yMin, xMax, yMax)
    End Function

    ''' <summary>
    ''' The numbers are read as x, y pairs, so Line(50, 700, 1150, 700) gives a polyline from (50,
    ''' 700) to (1150, 700). An odd count makes the last pair read past the end of the array and
    ''' throw.
    ''' </summary>
    Public Function Line(ParamArray xy() As Double) As IGeometry
        Dim points As IPointCollection = New Polyline
        For i As Integer = 0 To xy.Length - 1 Step 2
            points.AddPoint(New Point With {.X = xy(i), .Y = xy(i + 1)})
        Next
        Return points
    End Function

    ''' <summary>A feature layer of the given shapes with a NAME field, added to the map.</summary>
    Public Function AddLayer(ByVal map As IMap, ByVal name As String, ByVal features As IEnumerable(Of KeyValuePair(Of String, IGeometry))) As IFeatureLayer
        Dim fields As IFieldsEdit = New Fields
        ' The feature class gets a NAME text field 50 characters long, which the Listing column's
        ' [NAME] expression refers to.
        fields.AddField(New Field With {.Name = "NAME", .Type = esriFieldType.esriFieldTypeString, .Length = 50})
        Dim featureClass As IFeatureClass = New FeatureClass(name, fields)
        For Each item In features
            ' Each entry's key becomes the NAME value and its geometry becomes the shape. Store
            ' saves the feature before the next one is made.
            Dim feature As IFeature = featureClass.CreateFeature
            feature.Value(featureClass.FindField("NAME")) = item.Key
            feature.Shape = item.Value
            feature.Store()
        Next
        Dim layer As IFeatureLayer = New FeatureLayer With {.Name = name}
        layer.FeatureClass = featureClass
        ' The layer carries the given name, which AddPageIndex later stores as LayerName, such as
        ' Streets.
        map.AddLayer(layer)
        Return layer
    End Function

    Public Function TextSymbol(ByVal size As Decimal, ByVal bold As Boolean) As ITextSymbol
        TextSymbol = New TextSymbol
        TextSymbol.Font = New stdole.StdFont With {.Name = "Helvetica", .Size = size, .Bold = bold}
        TextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
        TextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
    End Function

    ''' <summary>
    ''' The same value in red, green and blue gives a grey: 255 is white and 225 is a light grey.
    ''' </summary>
    Public Function Fill(ByVal grey As Integer) As IFillSymbol
        Fill = New SimpleFillSymbol
        Fill.Color = New RgbColor With {.Red = grey, .Green = grey, .Blue = grey}
    End Function

    ''' <summary>A column's settings, with the page's defaults (2 inch column, 0.05 inch margins).</summary>
    Public Function ColumnProperties(ByVal title As String, ByVal expression As String, ByVal break As Boolean) As IPropertySet
        Dim props As IPropertySet = New PropertySet
        ' Keys and values alternate, so the array must hold an even number of items. These are the
        ' defaults each column gets here; only the title, the expression and the break flags vary.
        Dim values() As Object = {"Expression", expression, "ColumnFontSymbol", TextSymbol(10, False),
            "ColorBackground", True, "BackgroundSymbol", Fill(255), "AlternateBackground", False,
            "AlternateBackgroundSymbol", Fill(225), "ColumnWidth", 2.0, "MarginTop", 0.05,
            "MarginBottom", 0.05, "MarginLeft", 0.05, "MarginRight", 0.05, "Alignment", "Left",
            "BreakColumn", break, "BreakHeading", break, "ShowMissingLetters", False, "BreakSpacing", 0.1,
            "BreakFontSymbol", TextSymbol(10, True), "Title", title, "ShowTitle", True,
            "TitleFontSymbol", TextSymbol(12, True), "TitleBackgroundSymbol", Fill(225),
            "TitleAlignment", "Left", "Version", 1}
        For i As Integer = 0 To values.Length - 1 Step 2
            props.SetProperty(values(i), values(i + 1))
        Next
        Return props
    End Function

    ''' <summary>A page index element in the index frame box, listing layerName of the data frame
    ''' "Layers" with the given columns (name, expression), all sorted, added to the page.</summary>
    Public Function AddPageIndex(ByVal doc As IMxDocument, ByVal frame As IEnvelope, ByVal layerName As String, ByVal listingSource As Integer, ParamArray columns()() As String) As IGroupElement
        Dim manager As New LorvoNia.LorvoNiaManager
        ' The manager supplies the base property set. The column sets and the frame, layer and
        ' listing settings below are then written into it.
        Dim props As IPropertySet = manager.MakePageIndexProperties()
        Dim names As IPropertySet = New PropertySet, columnProps As IPropertySet = New PropertySet
        Dim order As IPropertySet = New PropertySet, sortOrder As IPropertySet = New PropertySet
        ' Each column name becomes a key in four sets: names and display order map it to itself,
        ' properties holds its settings, and sort order starts as True.
        For Each column In columns
            names.SetProperty(column(0), column(0))
            ' Break column and break heading are turned on only for the column named Listing.
            columnProps.SetProperty(column(0), ColumnProperties(column(0), column(1), column(0) = "Listing"))
            order.SetProperty(column(0), column(0))
            sortOrder.SetProperty(column(0), True)
        Next
        props.SetProperty("DataFrameName", "Layers")
        props.SetProperty("LayerName", layerName)
        props.SetProperty("ListingSource", listingSource)
        props.SetProperty("ColumnNames", names)
        props.SetProperty("ColumnsProperties", columnProps)
        props.SetProperty("ColumnDisplayOrder", order)
        props.SetProperty("ColumnSortOrder", sortOrder)
        props.SetProperty("CombineListings", False)
        Dim element As IGroupElement = New GroupElement
        ' The group's geometry is the box the index is drawn in, such as (0.5, 0.5)-(8, 4.5)
        ' inches, below the map frame at 5 to 10 inches.
        CType(element, IElement).Geometry = frame
        manager.AddPageIndexProperties(element, props)
        CType(doc.PageLayout, IGraphicsContainer).AddElement(element, 0)
        Return element
    End Function

    ''' <summary>The text of each drawn row, title and break group, in drawing order: the texts of a
    ''' group joined with " | ".</summary>
    Public Function DrawnRows(ByVal element As IGroupElement) As List(Of String)
        Dim rows As New List(Of String)
        ' Only direct children named ROWGROUP, TITLEGROUP or BREAKGROUP give a line, in child
        ' order. Any other child is skipped.
        For i As Integer = 0 To element.ElementCount - 1
            Dim name As String = CType(element.Element(i), IElementProperties).Name
            If name = "ROWGROUP" Or name = "TITLEGROUP" Or name = "BREAKGROUP" Then
                rows.Add(String.Join(" | ", Texts(element.Element(i))))
            End If
        Next
        Return rows
    End Function

    Private Function Texts(ByVal element As IElement) As List(Of String)
        Texts = New List(Of String)
        ' Text elements give their text, and groups are walked depth first in child order. Any
        ' other element adds nothing, so a group with no text gives an empty joined row.
        If TypeOf element Is ITextElement Then
            Texts.Add(CType(element, ITextElement).Text)
        ElseIf TypeOf element Is IGroupElement Then
            Dim group As IGroupElement = element
            For i As Integer = 0 To group.ElementCount - 1
                ' Called with an argument, Texts runs again on the child. The bare name is the
                ' list being returned.
                Texts.AddRange(Texts(group.Element(i)))
            Next
        End If
    End Function

End Module
