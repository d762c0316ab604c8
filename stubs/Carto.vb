' Stand-in for the host's ArcObjects library ESRI.ArcGIS.Carto (not to be had here): only the types
' and members that LorvoNia, its example and its tests call. Maps, layers, the page layout and its
' elements live in memory.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    Public Interface IElement
        Property Geometry() As IGeometry
        ''' <summary>The element's bounds in page units (text measured in its font).</summary>
        Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope)
    End Interface

    Public Interface IElementProperties
        Property CustomProperty() As Object
        Property Name() As String
    End Interface

    Public Interface IEnumElement
        Function [Next]() As IElement
        Sub Reset()
    End Interface

    Public Interface IGroupElement
        ReadOnly Property ElementCount() As Integer
        ReadOnly Property Element(ByVal Index As Integer) As IElement
        Sub AddElement(ByVal Element As IElement)
        Sub DeleteElement(ByVal Element As IElement)
    End Interface

    Public Interface ITextElement
        Property Text() As String
        Property Symbol() As ITextSymbol
        Property ScaleText() As Boolean
    End Interface

    Public Interface IFillShapeElement
        Property Symbol() As IFillSymbol
    End Interface

    Public Interface IBoundsProperties
        Property FixedAspectRatio() As Boolean
    End Interface

    Public Interface IFrameElement
        Property DraftMode() As Boolean
    End Interface

    Public Interface IActiveView
        Property Extent() As IEnvelope
        ReadOnly Property ScreenDisplay() As IScreenDisplay
    End Interface

    Public Interface IGraphicsContainer
        Sub Reset()
        Function [Next]() As IElement
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Function FindFrame(ByVal frameObject As Object) As Object
        ''' <summary>Nothing when no element's bounds meet the envelope.</summary>
        Function LocateElementsByEnvelope(ByVal Envelope As IEnvelope) As IEnumElement
    End Interface

    Public Interface ILayer
        Property Name() As String
        ReadOnly Property Valid() As Boolean
        Property Visible() As Boolean
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface

    Public Interface IGroupLayer
        Inherits ILayer
        Sub Add(ByVal Layer As ILayer)
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression() As String
        ReadOnly Property DefinitionSelectionSet() As ISelectionSet
    End Interface

    Public Interface IDisplayTable
        ReadOnly Property DisplayTable() As ITable
    End Interface

    Public Interface IGraphicsLayer
        Inherits ILayer
    End Interface

    Public Interface ICompositeGraphicsLayer
        Function AddLayer(ByVal Name As String, ByVal ext As Object) As IGraphicsLayer
        Function FindLayer(ByVal Name As String) As IGraphicsLayer
    End Interface

    ''' <summary>A geodatabase annotation layer.</summary>
    Public Interface IFDOGraphicsLayer
        Inherits ILayer
    End Interface

    Public Interface ICoverageAnnotationLayer
        Inherits ILayer
    End Interface

    Public Interface ICoverageAnnotationLayer2
        Inherits ICoverageAnnotationLayer
        ''' <summary>Text elements of the annotation that falls in the extent.</summary>
        Function GenerateGraphics(ByVal extent As IEnvelope, ByVal Display As IDisplay, ByVal bDelete As Boolean) As IEnumElement
    End Interface

    Public Interface IMap
        Property Name() As String
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
        Sub AddLayer(ByVal Layer As ILayer)
        ReadOnly Property BasicGraphicsLayer() As IGraphicsLayer
        Property MapScale() As Double
        Property MapUnits() As esriUnits
        Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IMaps
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As IMap
        Sub Add(ByVal Map As IMap)
    End Interface

    Public Interface IMapGrid
        Property Name() As String
        Property Visible() As Boolean
    End Interface

    Public Interface IIndexGrid
        Inherits IMapGrid
        Property ColumnCount() As Integer
        Property RowCount() As Integer
        Property XLabel(ByVal Index As Integer) As String
        Property YLabel(ByVal Index As Integer) As String
        ''' <summary>The cell's box on the page (page units): the map frame's box cut into RowCount x
        ''' ColumnCount cells, rows counted from the top.</summary>
        Sub QueryCellExtent(ByVal Row As Integer, ByVal col As Integer, ByVal pMapFrame As IMapFrame, ByVal cellExtent As IEnvelope)
    End Interface

    Public Interface IMapGrids
        ReadOnly Property MapGridCount() As Integer
        ReadOnly Property MapGrid(ByVal Index As Integer) As IMapGrid
        Sub AddMapGrid(ByVal MapGrid As IMapGrid)
    End Interface

    Public Interface IMapFrame
        Inherits IFrameElement
        Property Map() As IMap
    End Interface

    Public Interface IPage
        Property Units() As esriUnits
        Sub QuerySize(ByRef Width As Double, ByRef Height As Double)
    End Interface

    Public Interface IPageLayout
        ReadOnly Property Page() As IPage
    End Interface

    ''' <summary>What the elements share: a name, custom properties, a geometry that Move, Scale and
    ''' Rotate turn, and bounds that are the geometry's envelope.</summary>
    Public MustInherit Class ElementBase
        Implements IElement, IElementProperties, ITransform2D

        Public Property Name() As String = "" Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty
        Public Overridable Property Geometry() As IGeometry Implements IElement.Geometry

        Public Overridable Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope) Implements IElement.QueryBounds
            Dim pEnv As IEnvelope = Geometry.Envelope
            Bounds.PutCoords(pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax)
        End Sub

        Protected Overridable Function Parts() As IEnumerable(Of ITransform2D)
            Return {CType(Geometry, ITransform2D)}
        End Function

        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            For Each pPart As ITransform2D In Parts()
                pPart.Move(dx, dy)
            Next
        End Sub

        Public Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double) Implements ITransform2D.Scale
            For Each pPart As ITransform2D In Parts()
                pPart.Scale(Origin, sx, sy)
            Next
        End Sub

        Public Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            For Each pPart As ITransform2D In Parts()
                pPart.Rotate(Origin, rotationAngle)
            Next
        End Sub
    End Class

    ''' <summary>Its geometry is the frame set on it (the index frame) or else the envelope of its
    ''' children; its bounds likewise. Moving, scaling or rotating it turns the frame and the children.</summary>
    Public Class GroupElement
        Inherits ElementBase
        Implements IGroupElement, IFrameElement, IBoundsProperties

        Friend ReadOnly m_pElements As New List(Of IElement)
        Private m_pFrame As IGeometry

        Public Property DraftMode() As Boolean Implements IFrameElement.DraftMode
        Public Property FixedAspectRatio() As Boolean Implements IBoundsProperties.FixedAspectRatio

        Public ReadOnly Property ElementCount() As Integer Implements IGroupElement.ElementCount
            Get
                Return m_pElements.Count
            End Get
        End Property

        Public ReadOnly Property Element(ByVal Index As Integer) As IElement Implements IGroupElement.Element
            Get
                Return m_pElements(Index)
            End Get
        End Property

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_pElements.Add(Element)
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGroupElement.DeleteElement
            m_pElements.Remove(Element)
        End Sub

        Public Overrides Property Geometry() As IGeometry
            Get
                If m_pFrame IsNot Nothing Then Return m_pFrame
                Dim pEnv As IEnvelope = New Envelope
                UnionOf(pEnv, Nothing)
                Return pEnv
            End Get
            Set(ByVal value As IGeometry)
                m_pFrame = value
            End Set
        End Property

        Public Overrides Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope)
            If m_pFrame IsNot Nothing Then MyBase.QueryBounds(Display, Bounds) Else UnionOf(Bounds, Display)
        End Sub

        ''' <summary>The children's bounds (their geometry envelopes when Display is Nothing) joined.</summary>
        Private Sub UnionOf(ByVal Bounds As IEnvelope, ByVal Display As IDisplay)
            Bounds.SetEmpty()
            For Each pElement As IElement In m_pElements
                Dim pEnv As IEnvelope = New Envelope
                If Display Is Nothing Then pEnv = pElement.Geometry.Envelope Else pElement.QueryBounds(Display, pEnv)
                If Bounds.IsEmpty Then Bounds.PutCoords(pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax) Else Bounds.Union(pEnv)
            Next
        End Sub

        Protected Overrides Function Parts() As IEnumerable(Of ITransform2D)
            Dim pParts As List(Of ITransform2D) = m_pElements.Cast(Of ITransform2D).ToList
            If m_pFrame IsNot Nothing Then pParts.Add(CType(m_pFrame, ITransform2D))
            Return pParts
        End Function
    End Class

    ''' <summary>Geometry is the anchor point of the text.</summary>
    Public Class TextElement
        Inherits ElementBase
        Implements ITextElement

        Public Property Text() As String = "" Implements ITextElement.Text
        Public Property Symbol() As ITextSymbol = New TextSymbol Implements ITextElement.Symbol
        Public Property ScaleText() As Boolean Implements ITextElement.ScaleText

        ''' <summary>The text measured in its symbol (points) in the display's units (points,
        ''' centimeters, else inches), placed about the anchor by the symbol's alignments.</summary>
        Public Overrides Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope)
            Dim dWidth As Double, dHeight As Double, dLeft As Double, dBottom As Double
            Symbol.GetTextSize(Display.hDC, Display.DisplayTransformation, Text, dWidth, dHeight)
            Select Case Display.DisplayTransformation.Units
                Case esriUnits.esriPoints
                Case esriUnits.esriCentimeters
                    dWidth = dWidth / 72 * 2.54 : dHeight = dHeight / 72 * 2.54
                Case Else
                    dWidth /= 72 : dHeight /= 72
            End Select
            Dim pAnchor As IPoint = CType(Geometry, IPoint)
            Select Case Symbol.HorizontalAlignment
                Case esriTextHorizontalAlignment.esriTHACenter : dLeft = pAnchor.X - dWidth / 2
                Case esriTextHorizontalAlignment.esriTHARight : dLeft = pAnchor.X - dWidth
                Case Else : dLeft = pAnchor.X
            End Select
            Select Case Symbol.VerticalAlignment
                Case esriTextVerticalAlignment.esriTVATop : dBottom = pAnchor.Y - dHeight
                Case esriTextVerticalAlignment.esriTVACenter : dBottom = pAnchor.Y - dHeight / 2
                Case Else : dBottom = pAnchor.Y
            End Select
            Bounds.PutCoords(dLeft, dBottom, dLeft + dWidth, dBottom + dHeight)
        End Sub
    End Class

    Public Class RectangleElement
        Inherits ElementBase
        Implements IFillShapeElement

        Public Property Symbol() As IFillSymbol = New SimpleFillSymbol Implements IFillShapeElement.Symbol
    End Class

    ''' <summary>Geometry is its box on the page. Giving it a map, and adding it to a page layout,
    ''' tells the map where on which page it is shown.</summary>
    Public Class MapFrame
        Inherits ElementBase
        Implements IMapFrame, IMapGrids

        Private m_pMap As IMap
        Private ReadOnly m_pGrids As New List(Of IMapGrid)
        Friend Layout As PageLayout

        Public Property DraftMode() As Boolean Implements IFrameElement.DraftMode

        Public Property Map() As IMap Implements IMapFrame.Map
            Get
                Return m_pMap
            End Get
            Set(ByVal value As IMap)
                m_pMap = value
                If TypeOf value Is Map Then CType(value, Map).Frame = Me
            End Set
        End Property

        Public ReadOnly Property MapGridCount() As Integer Implements IMapGrids.MapGridCount
            Get
                Return m_pGrids.Count
            End Get
        End Property

        Public ReadOnly Property MapGrid(ByVal Index As Integer) As IMapGrid Implements IMapGrids.MapGrid
            Get
                Return m_pGrids(Index)
            End Get
        End Property

        Public Sub AddMapGrid(ByVal MapGrid As IMapGrid) Implements IMapGrids.AddMapGrid
            m_pGrids.Add(MapGrid)
        End Sub
    End Class

    ''' <summary>Columns are labelled 1, 2, ... and rows A, B, ... unless labels are set.</summary>
    Public Class IndexGrid
        Implements IIndexGrid

        Private ReadOnly m_pXLabels As New Dictionary(Of Integer, String)
        Private ReadOnly m_pYLabels As New Dictionary(Of Integer, String)

        Public Property Name() As String = "" Implements IMapGrid.Name
        Public Property Visible() As Boolean = True Implements IMapGrid.Visible
        Public Property ColumnCount() As Integer = 1 Implements IIndexGrid.ColumnCount
        Public Property RowCount() As Integer = 1 Implements IIndexGrid.RowCount

        Public Property XLabel(ByVal Index As Integer) As String Implements IIndexGrid.XLabel
            Get
                Return If(m_pXLabels.ContainsKey(Index), m_pXLabels(Index), CStr(Index + 1))
            End Get
            Set(ByVal value As String)
                m_pXLabels(Index) = value
            End Set
        End Property

        Public Property YLabel(ByVal Index As Integer) As String Implements IIndexGrid.YLabel
            Get
                Return If(m_pYLabels.ContainsKey(Index), m_pYLabels(Index), StrDup(Index \ 26 + 1, ChrW(65 + Index Mod 26)))
            End Get
            Set(ByVal value As String)
                m_pYLabels(Index) = value
            End Set
        End Property

        Public Sub QueryCellExtent(ByVal Row As Integer, ByVal col As Integer, ByVal pMapFrame As IMapFrame, ByVal cellExtent As IEnvelope) Implements IIndexGrid.QueryCellExtent
            Dim pBox As IEnvelope = CType(pMapFrame, IElement).Geometry.Envelope
            Dim dWidth As Double = pBox.Width / ColumnCount, dHeight As Double = pBox.Height / RowCount
            cellExtent.PutCoords(pBox.XMin + col * dWidth, pBox.YMax - (Row + 1) * dHeight, pBox.XMin + (col + 1) * dWidth, pBox.YMax - Row * dHeight)
        End Sub
    End Class

    Public Class EnumElement
        Implements IEnumElement

        Private ReadOnly m_pElements As List(Of IElement)
        Private m_lNext As Integer

        Public Sub New(ByVal elements As IEnumerable(Of IElement))
            m_pElements = elements.ToList
        End Sub

        Public Function [Next]() As IElement Implements IEnumElement.Next
            If m_lNext >= m_pElements.Count Then Return Nothing
            m_lNext += 1
            Return m_pElements(m_lNext - 1)
        End Function

        Public Sub Reset() Implements IEnumElement.Reset
            m_lNext = 0
        End Sub
    End Class

    ''' <summary>Elements in drawing order (the last on top); Reset and Next walk them. Elements are
    ''' located by their geometry's envelope (the page layout uses their bounds).</summary>
    Public MustInherit Class ElementContainer
        Implements IGraphicsContainer

        Protected ReadOnly m_pElements As New List(Of IElement)
        Private m_lNext As Integer

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_lNext = 0
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_lNext >= m_pElements.Count Then Return Nothing
            m_lNext += 1
            Return m_pElements(m_lNext - 1)
        End Function

        ''' <summary>The element goes on top; zorder is not used.</summary>
        Public Overridable Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            m_pElements.Add(Element)
        End Sub

        Public Overridable Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            m_pElements.Remove(Element)
        End Sub

        ''' <summary>The map frame (here or in a group) that shows the map.</summary>
        Public Function FindFrame(ByVal frameObject As Object) As Object Implements IGraphicsContainer.FindFrame
            Return FindFrameIn(m_pElements, frameObject)
        End Function

        Private Shared Function FindFrameIn(ByVal pElements As List(Of IElement), ByVal pMap As Object) As IElement
            For Each pElement As IElement In pElements
                If TypeOf pElement Is IMapFrame AndAlso CType(pElement, IMapFrame).Map Is pMap Then Return pElement
                Dim pFound As IElement = If(TypeOf pElement Is GroupElement, FindFrameIn(CType(pElement, GroupElement).m_pElements, pMap), Nothing)
                If pFound IsNot Nothing Then Return pFound
            Next
            Return Nothing
        End Function

        Public Function LocateElementsByEnvelope(ByVal Envelope As IEnvelope) As IEnumElement Implements IGraphicsContainer.LocateElementsByEnvelope
            Dim pFound As List(Of IElement) = m_pElements.Where(Function(e) Meets(ElementBounds(e), Envelope)).ToList
            Return If(pFound.Count = 0, Nothing, New EnumElement(pFound))
        End Function

        Protected Overridable Function ElementBounds(ByVal pElement As IElement) As IEnvelope
            Return pElement.Geometry.Envelope
        End Function

        Private Shared Function Meets(ByVal a As IEnvelope, ByVal b As IEnvelope) As Boolean
            Return a.XMin <= b.XMax AndAlso a.XMax >= b.XMin AndAlso a.YMin <= b.YMax AndAlso a.YMax >= b.YMin
        End Function
    End Class

    ''' <summary>A graphics layer. Its elements are held here, so its source is never missing (Valid).</summary>
    Public MustInherit Class GraphicsLayerBase
        Inherits ElementContainer
        Implements ILayer

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property Visible() As Boolean = True Implements ILayer.Visible

        ''' <summary>
        ''' Every layer built on this base, the annotation layers included, reports True here even
        ''' when no FeatureClass is set; in ArcObjects, a layer whose data source cannot be found
        ''' reports False, and that includes annotation layers.
        ''' </summary>
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class GraphicsSubLayer
        Inherits GraphicsLayerBase
        Implements IGraphicsLayer

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

    ''' <summary>A map's basic graphics: its own elements are the default ("&lt;Default&gt;")
    ''' graphics; its layers are the named graphics sublayers.</summary>
    Public Class CompositeGraphicsLayer
        Inherits GraphicsLayerBase
        Implements ICompositeGraphicsLayer, IGraphicsLayer, ICompositeLayer

        Private ReadOnly m_pLayers As New List(Of IGraphicsLayer)

        Public Sub New()
            Name = "<Default>"
        End Sub

        Public Function AddLayer(ByVal Name As String, ByVal ext As Object) As IGraphicsLayer Implements ICompositeGraphicsLayer.AddLayer
            AddLayer = New GraphicsSubLayer(Name)
            m_pLayers.Add(AddLayer)
        End Function

        Public Function FindLayer(ByVal Name As String) As IGraphicsLayer Implements ICompositeGraphicsLayer.FindLayer
            Return m_pLayers.FirstOrDefault(Function(l) l.Name = Name)
        End Function

        Public ReadOnly Property Count() As Integer Implements ICompositeLayer.Count
            Get
                Return m_pLayers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_pLayers(Index)
            End Get
        End Property
    End Class

    ''' <summary>Geodatabase annotation: text elements in map units.</summary>
    Public Class FDOGraphicsLayer
        Inherits GraphicsLayerBase
        Implements IFDOGraphicsLayer, IFeatureLayer

        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
    End Class

    ''' <summary>Coverage annotation: text elements in map units.</summary>
    Public Class CoverageAnnotationLayer
        Inherits GraphicsLayerBase
        Implements ICoverageAnnotationLayer2, IFeatureLayer

        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass

        Public Function GenerateGraphics(ByVal extent As IEnvelope, ByVal Display As IDisplay, ByVal bDelete As Boolean) As IEnumElement Implements ICoverageAnnotationLayer2.GenerateGraphics
            Return If(LocateElementsByEnvelope(extent), New EnumElement(New List(Of IElement)))
        End Function
    End Class

    Public Class FeatureLayer
        Implements IFeatureLayer, IFeatureLayerDefinition, IDisplayTable

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property Visible() As Boolean = True Implements ILayer.Visible
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
        ''' <summary>The where clause that limits the features the layer shows.</summary>
        Public Property DefinitionExpression() As String = "" Implements IFeatureLayerDefinition.DefinitionExpression
        ''' <summary>The selection a layer made from a selection shows; Nothing for other layers.</summary>
        Public Property DefinitionSelectionSet() As ISelectionSet Implements IFeatureLayerDefinition.DefinitionSelectionSet

        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DisplayTable() As ITable Implements IDisplayTable.DisplayTable
            Get
                Return CType(FeatureClass, ITable)
            End Get
        End Property
    End Class

    Public Class GroupLayer
        Implements IGroupLayer, ICompositeLayer

        Private ReadOnly m_pLayers As New List(Of ILayer)

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property Visible() As Boolean = True Implements ILayer.Visible

        ''' <summary>Valid when every layer in it is.</summary>
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return m_pLayers.All(Function(l) l.Valid)
            End Get
        End Property

        Public Sub Add(ByVal Layer As ILayer) Implements IGroupLayer.Add
            m_pLayers.Add(Layer)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICompositeLayer.Count
            Get
                Return m_pLayers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_pLayers(Index)
            End Get
        End Property
    End Class

    ''' <summary>A data frame's map. Once its map frame is on a page layout, the visible extent is
    ''' the extent set, grown about its centre to the frame's shape; its display shows that extent in
    ''' the frame's pixels on the layout, and MapScale is map inches per page inch across.</summary>
    Public Class Map
        Implements IMap, IActiveView

        Private ReadOnly m_pLayers As New List(Of ILayer)
        Private ReadOnly m_pDisplay As IScreenDisplay = New ScreenDisplay
        Private m_pExtent As IEnvelope
        Friend Frame As MapFrame

        Public Property Name() As String = "" Implements IMap.Name
        Public Property MapUnits() As esriUnits = esriUnits.esriMeters Implements IMap.MapUnits
        Public Property SpatialReference() As ISpatialReference Implements IMap.SpatialReference
        Public ReadOnly Property BasicGraphicsLayer() As IGraphicsLayer = New CompositeGraphicsLayer Implements IMap.BasicGraphicsLayer

        Public Sub New()
            m_pDisplay.DisplayTransformation = New DisplayTransformation
        End Sub

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_pLayers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_pLayers(Index)
            End Get
        End Property

        ''' <summary>The layer goes on top (index 0).</summary>
        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            m_pLayers.Insert(0, Layer)
        End Sub

        ''' <summary>The frame's box on the page, Nothing while the frame is on no page layout.</summary>
        Private Function FrameBox() As IEnvelope
            If Frame Is Nothing OrElse Frame.Layout Is Nothing OrElse Frame.Map IsNot Me Then Return Nothing
            Return Frame.Geometry.Envelope
        End Function

        Public Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                If m_pExtent Is Nothing Then Return Nothing
                Dim pBox As IEnvelope = FrameBox()
                Dim dWidth As Double = m_pExtent.Width, dHeight As Double = m_pExtent.Height
                If pBox IsNot Nothing Then
                    If dWidth / dHeight > pBox.Width / pBox.Height Then dHeight = dWidth * pBox.Height / pBox.Width Else dWidth = dHeight * pBox.Width / pBox.Height
                End If
                Return CentredEnvelope(m_pExtent, dWidth, dHeight)
            End Get
            Set(ByVal value As IEnvelope)
                m_pExtent = CentredEnvelope(value, value.Width, value.Height)
            End Set
        End Property

        Private Shared Function CentredEnvelope(ByVal pAbout As IEnvelope, ByVal dWidth As Double, ByVal dHeight As Double) As IEnvelope
            Dim dX As Double = (pAbout.XMin + pAbout.XMax) / 2, dY As Double = (pAbout.YMin + pAbout.YMax) / 2
            CentredEnvelope = New Envelope
            CentredEnvelope.PutCoords(dX - dWidth / 2, dY - dHeight / 2, dX + dWidth / 2, dY + dHeight / 2)
        End Function

        ''' <summary>0 while the map is on no page; setting it then changes nothing.</summary>
        Public Property MapScale() As Double Implements IMap.MapScale
            Get
                Dim pBox As IEnvelope = FrameBox()
                If pBox Is Nothing OrElse m_pExtent Is Nothing Then Return 0
                Dim pConverter As IUnitConverter = New UnitConverter
                Return pConverter.ConvertUnits(Extent.Width, MapUnits, esriUnits.esriInches) / pConverter.ConvertUnits(pBox.Width, Frame.Layout.Page.Units, esriUnits.esriInches)
            End Get
            Set(ByVal value As Double)
                Dim dScale As Double = MapScale
                If dScale = 0 Then Exit Property
                Dim pEnv As IEnvelope = Extent
                m_pExtent = CentredEnvelope(pEnv, pEnv.Width * value / dScale, pEnv.Height * value / dScale)
            End Set
        End Property

        ''' <summary>Its transformation keeps the rotation set on it; the rest follows the map.</summary>
        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Dim pTrans As IDisplayTransformation = m_pDisplay.DisplayTransformation
                Dim pBox As IEnvelope = FrameBox()
                If pBox IsNot Nothing Then
                    Dim pLayoutTrans As IDisplayTransformation = Frame.Layout.ScreenDisplay.DisplayTransformation
                    Dim pRect As tagRECT
                    pLayoutTrans.TransformRect(pBox, pRect, esriDisplayTransformationEnum.esriTransformPosition Or esriDisplayTransformationEnum.esriTransformToDevice)
                    pTrans.DeviceFrame = pRect
                    pTrans.Resolution = pLayoutTrans.Resolution
                End If
                pTrans.Units = MapUnits
                pTrans.VisibleBounds = Extent
                pTrans.Bounds = Extent
                Return m_pDisplay
            End Get
        End Property
    End Class

    Public Class Maps
        Implements IMaps

        Private ReadOnly m_pMaps As New List(Of IMap)

        Public ReadOnly Property Count() As Integer Implements IMaps.Count
            Get
                Return m_pMaps.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As IMap Implements IMaps.Item
            Get
                Return m_pMaps(Index)
            End Get
        End Property

        Public Sub Add(ByVal Map As IMap) Implements IMaps.Add
            m_pMaps.Add(Map)
        End Sub
    End Class

    ''' <summary>Letter size (8.5 x 11 inches) until set; changing Units converts the size.</summary>
    Public Class Page
        Implements IPage

        Private m_eUnits As esriUnits = esriUnits.esriInches
        Private m_dWidth As Double = 8.5, m_dHeight As Double = 11

        Public Property Units() As esriUnits Implements IPage.Units
            Get
                Return m_eUnits
            End Get
            Set(ByVal value As esriUnits)
                Dim pConverter As IUnitConverter = New UnitConverter
                m_dWidth = pConverter.ConvertUnits(m_dWidth, m_eUnits, value)
                m_dHeight = pConverter.ConvertUnits(m_dHeight, m_eUnits, value)
                m_eUnits = value
            End Set
        End Property

        Public Sub QuerySize(ByRef Width As Double, ByRef Height As Double) Implements IPage.QuerySize
            Width = m_dWidth
            Height = m_dHeight
        End Sub
    End Class

    ''' <summary>The page and its elements. Its display shows Extent (the whole page unless set) at
    ''' the transformation's resolution (96 dpi), the top left corner at pixel 0,0.</summary>
    Public Class PageLayout
        Inherits ElementContainer
        Implements IPageLayout, IActiveView

        Private ReadOnly m_pDisplay As IScreenDisplay = New ScreenDisplay
        Private m_pExtent As IEnvelope

        Public ReadOnly Property Page() As IPage = New Page Implements IPageLayout.Page

        Public Sub New()
            m_pDisplay.DisplayTransformation = New DisplayTransformation
        End Sub

        Private Function PageBox() As IEnvelope
            Dim dWidth As Double, dHeight As Double, pBox As IEnvelope = New Envelope
            Page.QuerySize(dWidth, dHeight)
            pBox.PutCoords(0, 0, dWidth, dHeight)
            Return pBox
        End Function

        Public Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                If m_pExtent Is Nothing Then Return PageBox()
                Dim pEnv As IEnvelope = New Envelope
                pEnv.PutCoords(m_pExtent.XMin, m_pExtent.YMin, m_pExtent.XMax, m_pExtent.YMax)
                Return pEnv
            End Get
            Set(ByVal value As IEnvelope)
                m_pExtent = New Envelope
                m_pExtent.PutCoords(value.XMin, value.YMin, value.XMax, value.YMax)
            End Set
        End Property

        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Dim pTrans As IDisplayTransformation = m_pDisplay.DisplayTransformation
                Dim pExtent As IEnvelope = Extent
                Dim dPixels As Double = pTrans.Resolution * New UnitConverter().ConvertUnits(1, Page.Units, esriUnits.esriInches)
                Dim pRect As tagRECT
                pRect.right = CInt(pExtent.Width * dPixels)
                pRect.bottom = CInt(pExtent.Height * dPixels)
                pTrans.Units = Page.Units
                pTrans.Bounds = PageBox()
                pTrans.VisibleBounds = pExtent
                pTrans.DeviceFrame = pRect
                Return m_pDisplay
            End Get
        End Property

        Public Overrides Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
            MyBase.AddElement(Element, zorder)
            If TypeOf Element Is MapFrame Then CType(Element, MapFrame).Layout = Me
        End Sub

        Public Overrides Sub DeleteElement(ByVal Element As IElement)
            MyBase.DeleteElement(Element)
            If TypeOf Element Is MapFrame Then CType(Element, MapFrame).Layout = Nothing
        End Sub

        Protected Overrides Function ElementBounds(ByVal pElement As IElement) As IEnvelope
            ElementBounds = New Envelope
            pElement.QueryBounds(ScreenDisplay, ElementBounds)
        End Function
    End Class

End Namespace
