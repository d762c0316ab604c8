' Stand-in for the host's ArcObjects library ESRI.ArcGIS.Geometry (not to be had here): only the
' types and members that LorvoNia, its example and its tests call. Relations, centroids and
' midpoints are handed to NetTopologySuite.
Imports ESRI.ArcGIS.esriSystem
Imports NetTopologySuite.Geometries.Utilities
Imports NetTopologySuite.LinearReferencing
Imports NTS = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryDimension
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
    End Enum

    Public Enum esriGeometryType
        esriGeometryPoint = 1
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name() As String
    End Interface

    ''' <summary>A transformation between coordinate spaces (the display transformation is one).</summary>
    Public Interface ITransformation
    End Interface

    Public Interface IGeometry
        ReadOnly Property Dimension() As esriGeometryDimension
        ReadOnly Property Envelope() As IEnvelope
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property IsEmpty() As Boolean
        Property SpatialReference() As ISpatialReference
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
        Sub SetEmpty()
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin() As Double
        Property YMin() As Double
        Property XMax() As Double
        Property YMax() As Double
        Property Width() As Double
        Property Height() As Double
        Property LowerLeft() As IPoint
        Property LowerRight() As IPoint
        Property UpperLeft() As IPoint
        Property UpperRight() As IPoint
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
        Sub Offset(ByVal X As Double, ByVal Y As Double)
        Sub Union(ByVal inEnvelope As IEnvelope)
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
        Property FromPoint() As IPoint
        Property ToPoint() As IPoint
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal DistanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
        Sub Close()
    End Interface

    Public Interface IPointCollection
        ReadOnly Property Point(ByVal i As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface ISegmentCollection
        Sub SetRectangle(ByVal inEnvelope As IEnvelope)
    End Interface

    Public Interface IArea
        ReadOnly Property Area() As Double
        ReadOnly Property Centroid() As IPoint
    End Interface

    Public Interface IRelationalOperator
        Function Contains(ByVal other As IGeometry) As Boolean
        Function Crosses(ByVal other As IGeometry) As Boolean
        Function Overlaps(ByVal other As IGeometry) As Boolean
        Function Disjoint(ByVal other As IGeometry) As Boolean
    End Interface

    Public Interface ITransform2D
        Sub Move(ByVal dx As Double, ByVal dy As Double)
        Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double)
        Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
    End Interface

    Friend Module NtsGeometry
        Private ReadOnly Factory As New NTS.GeometryFactory()

        Friend Function NewPoint(ByVal X As Double, ByVal Y As Double) As Point
            Dim p As New Point
            p.PutCoords(X, Y)
            Return p
        End Function

        Friend Function FromNts(ByVal p As NTS.Point) As Point
            Return If(p.IsEmpty, New Point, NewPoint(p.X, p.Y))
        End Function

        ''' <summary>The NetTopologySuite geometry of one of these stand-ins (an unclosed ring is closed).</summary>
        Friend Function ToNts(ByVal g As IGeometry) As NTS.Geometry
            Dim c As List(Of NTS.Coordinate) = CType(g, GeometryBase).Coords()
            Select Case g.GeometryType
                Case esriGeometryType.esriGeometryPoint
                    Return If(c.Count = 0, Factory.CreatePoint(), Factory.CreatePoint(c(0)))
                Case esriGeometryType.esriGeometryEnvelope
                    Return If(c.Count = 0, Factory.CreatePolygon(), Factory.ToGeometry(New NTS.Envelope(c(0), c(2))))
                Case esriGeometryType.esriGeometryPolyline
                    Return If(c.Count < 2, Factory.CreateLineString(), Factory.CreateLineString(c.ToArray()))
            End Select
            If c.Count > 0 AndAlso Not c(0).Equals2D(c(c.Count - 1)) Then c.Add(c(0).Copy())
            Return If(c.Count < 4, Factory.CreatePolygon(), Factory.CreatePolygon(c.ToArray()))
        End Function
    End Module

    ''' <summary>What points, envelopes, polylines and polygons share: their coordinates drive the
    ''' bounding box, the affine moves and the relations (handed to NetTopologySuite).</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, IClone, ITransform2D, IRelationalOperator

        Public ReadOnly Property Dimension() As esriGeometryDimension Implements IGeometry.Dimension
        Public ReadOnly Property GeometryType() As esriGeometryType Implements IGeometry.GeometryType
        ''' <summary>Copies of the vertices (an envelope's four corners); empty for an empty geometry.</summary>
        Friend MustOverride Function Coords() As List(Of NTS.Coordinate)
        Friend MustOverride Sub SetCoords(ByVal c As List(Of NTS.Coordinate))

        Public Property SpatialReference() As ISpatialReference Implements IGeometry.SpatialReference

        Protected Sub New(ByVal dimension As esriGeometryDimension, ByVal type As esriGeometryType)
            Me.Dimension = dimension
            GeometryType = type
        End Sub

        ''' <summary>No projection engine here: only records the new spatial reference.</summary>
        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            ' Unlike ArcObjects, whose Project converts the coordinates into the new reference
            ' system, this stub only changes the reference; X and Y keep their old values.
            SpatialReference = newReferenceSystem
        End Sub

        Public ReadOnly Property IsEmpty() As Boolean Implements IGeometry.IsEmpty
            Get
                Return Coords().Count = 0
            End Get
        End Property

        Public Sub SetEmpty() Implements IGeometry.SetEmpty
            SetCoords(New List(Of NTS.Coordinate))
        End Sub

        ''' <summary>The bounding box as a new envelope.</summary>
        Public ReadOnly Property Envelope() As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope With {.SpatialReference = SpatialReference}
                e.SetCoords(Coords())
                Return e
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim g As GeometryBase = CType(MemberwiseClone(), GeometryBase)
            g.SetCoords(Coords())
            Return g
        End Function

        Private Sub Transform(ByVal t As AffineTransformation)
            Dim c As List(Of NTS.Coordinate) = Coords()
            c.ForEach(Sub(p) t.Transform(p, p))
            SetCoords(c)
        End Sub

        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            Transform(AffineTransformation.TranslationInstance(dx, dy))
        End Sub

        Public Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double) Implements ITransform2D.Scale
            Transform(AffineTransformation.ScaleInstance(sx, sy, Origin.X, Origin.Y))
        End Sub

        ''' <summary>Turns counter-clockwise by rotationAngle radians about Origin.</summary>
        Public Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            Transform(AffineTransformation.RotationInstance(rotationAngle, Origin.X, Origin.Y))
        End Sub

        Private Function Relate(ByVal other As IGeometry, ByVal op As Func(Of NTS.Geometry, NTS.Geometry, Boolean)) As Boolean
            If IsEmpty OrElse other.IsEmpty Then Return False
            Return op(ToNts(Me), ToNts(other))
        End Function

        Public Function Contains(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return Relate(other, Function(a, b) a.Contains(b))
        End Function

        Public Function Crosses(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Crosses
            Return Relate(other, Function(a, b) a.Crosses(b))
        End Function

        Public Function Overlaps(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Overlaps
            Return Relate(other, Function(a, b) a.Overlaps(b))
        End Function

        Public Function Disjoint(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return Relate(other, Function(a, b) a.Disjoint(b))
        End Function
    End Class

    ''' <summary>A point; a new point is empty (NaN coordinates) until its coordinates are set.</summary>
    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Public Sub New()
            MyBase.New(esriGeometryDimension.esriGeometry0Dimension, esriGeometryType.esriGeometryPoint)
        End Sub

        Public Property X() As Double = Double.NaN Implements IPoint.X
        Public Property Y() As Double = Double.NaN Implements IPoint.Y

        Public Sub PutCoords(ByVal X As Double, ByVal Y As Double) Implements IPoint.PutCoords
            Me.X = X
            Me.Y = Y
        End Sub

        Friend Overrides Function Coords() As List(Of NTS.Coordinate)
            If Double.IsNaN(X) OrElse Double.IsNaN(Y) Then Return New List(Of NTS.Coordinate)
            Return New List(Of NTS.Coordinate) From {New NTS.Coordinate(X, Y)}
        End Function

        Friend Overrides Sub SetCoords(ByVal c As List(Of NTS.Coordinate))
            If c.Count = 0 Then PutCoords(Double.NaN, Double.NaN) Else PutCoords(c(0).X, c(0).Y)
        End Sub
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    ''' <summary>An axis-aligned rectangle; a new envelope is empty until its coordinates are set.</summary>
    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope, IArea

        Public Sub New()
            MyBase.New(esriGeometryDimension.esriGeometry2Dimension, esriGeometryType.esriGeometryEnvelope)
        End Sub

        Public Property XMin() As Double = Double.NaN Implements IEnvelope.XMin
        Public Property YMin() As Double = Double.NaN Implements IEnvelope.YMin
        Public Property XMax() As Double = Double.NaN Implements IEnvelope.XMax
        Public Property YMax() As Double = Double.NaN Implements IEnvelope.YMax

        ''' <summary>Setting keeps XMin and moves XMax.</summary>
        Public Property Width() As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
            Set(ByVal value As Double)
                XMax = XMin + value
            End Set
        End Property

        ''' <summary>Setting keeps YMin and moves YMax.</summary>
        Public Property Height() As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
            Set(ByVal value As Double)
                YMax = YMin + value
            End Set
        End Property

        Public Property LowerLeft() As IPoint Implements IEnvelope.LowerLeft
            Get
                Return NewPoint(XMin, YMin)
            End Get
            Set(ByVal value As IPoint)
                XMin = value.X
                YMin = value.Y
            End Set
        End Property

        Public Property LowerRight() As IPoint Implements IEnvelope.LowerRight
            Get
                Return NewPoint(XMax, YMin)
            End Get
            Set(ByVal value As IPoint)
                XMax = value.X
                YMin = value.Y
            End Set
        End Property

        Public Property UpperLeft() As IPoint Implements IEnvelope.UpperLeft
            Get
                Return NewPoint(XMin, YMax)
            End Get
            Set(ByVal value As IPoint)
                XMin = value.X
                YMax = value.Y
            End Set
        End Property

        Public Property UpperRight() As IPoint Implements IEnvelope.UpperRight
            Get
                Return NewPoint(XMax, YMax)
            End Get
            Set(ByVal value As IPoint)
                XMax = value.X
                YMax = value.Y
            End Set
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = Math.Min(XMin, XMax)
            Me.XMax = Math.Max(XMin, XMax)
            Me.YMin = Math.Min(YMin, YMax)
            Me.YMax = Math.Max(YMin, YMax)
        End Sub

        ''' <summary>As a ratio: scales about the centre; otherwise grows each side by dx and dy.</summary>
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then Scale(Centroid, dx, dy) Else PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
        End Sub

        Public Sub Offset(ByVal X As Double, ByVal Y As Double) Implements IEnvelope.Offset
            Move(X, Y)
        End Sub

        Public Sub Union(ByVal inEnvelope As IEnvelope) Implements IEnvelope.Union
            SetCoords(Coords().Concat(CType(inEnvelope, GeometryBase).Coords()).ToList())
        End Sub

        Public ReadOnly Property Area() As Double Implements IArea.Area
            Get
                Return Width * Height
            End Get
        End Property

        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                Return NewPoint((XMin + XMax) / 2, (YMin + YMax) / 2)
            End Get
        End Property

        ''' <summary>The corners clockwise from the lower left.</summary>
        Friend Overrides Function Coords() As List(Of NTS.Coordinate)
            If {XMin, YMin, XMax, YMax}.Any(AddressOf Double.IsNaN) Then Return New List(Of NTS.Coordinate)
            Return New List(Of NTS.Coordinate) From {New NTS.Coordinate(XMin, YMin), New NTS.Coordinate(XMin, YMax),
                New NTS.Coordinate(XMax, YMax), New NTS.Coordinate(XMax, YMin)}
        End Function

        ''' <summary>Becomes the bounding box of the coordinates.</summary>
        Friend Overrides Sub SetCoords(ByVal c As List(Of NTS.Coordinate))
            If c.Count = 0 Then
                XMin = Double.NaN : YMin = Double.NaN : XMax = Double.NaN : YMax = Double.NaN
            Else
                PutCoords(c.Min(Function(p) p.X), c.Min(Function(p) p.Y), c.Max(Function(p) p.X), c.Max(Function(p) p.Y))
            End If
        End Sub
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    ''' <summary>A path of vertices (a polyline, or a polygon's single ring).</summary>
    Public MustInherit Class Polycurve
        Inherits GeometryBase
        Implements IPointCollection

        Friend Pts As New List(Of NTS.Coordinate)

        Protected Sub New(ByVal dimension As esriGeometryDimension, ByVal type As esriGeometryType)
            MyBase.New(dimension, type)
        End Sub

        ''' <summary>A copy of vertex i.</summary>
        Public ReadOnly Property Point(ByVal i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return NewPoint(Pts(i).X, Pts(i).Y)
            End Get
        End Property

        ''' <summary>Adds a copy of the point before vertex index before, after vertex index after, or at the end.</summary>
        Public Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            Dim i As Integer = If(before IsNot Nothing, CInt(before), If(after IsNot Nothing, CInt(after) + 1, Pts.Count))
            Pts.Insert(i, New NTS.Coordinate(inPoint.X, inPoint.Y))
        End Sub

        Friend Overrides Function Coords() As List(Of NTS.Coordinate)
            Return Pts.Select(Function(p) p.Copy()).ToList()
        End Function

        Friend Overrides Sub SetCoords(ByVal c As List(Of NTS.Coordinate))
            Pts = c
        End Sub
    End Class

    Public Class Polyline
        Inherits Polycurve
        Implements IPolyline

        ''' <summary>
        ''' This stub holds a single path in Pts. An ArcObjects polyline can hold several parts.
        ''' </summary>
        Public Sub New()
            MyBase.New(esriGeometryDimension.esriGeometry1Dimension, esriGeometryType.esriGeometryPolyline)
        End Sub

        Public Property FromPoint() As IPoint Implements IPolyline.FromPoint
            Get
                Return If(Pts.Count = 0, New Point, Point(0))
            End Get
            Set(ByVal value As IPoint)
                If Pts.Count = 0 Then AddPoint(value) Else Pts(0) = New NTS.Coordinate(value.X, value.Y)
            End Set
        End Property

        Public Property ToPoint() As IPoint Implements IPolyline.ToPoint
            Get
                Return If(Pts.Count = 0, New Point, Point(Pts.Count - 1))
            End Get
            Set(ByVal value As IPoint)
                If Pts.Count < 2 Then AddPoint(value) Else Pts(Pts.Count - 1) = New NTS.Coordinate(value.X, value.Y)
            End Set
        End Property

        ''' <summary>Puts in outPoint the point at that distance (or ratio of the length) along the line;
        ''' beyond an end it stops at the end.</summary>
        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal DistanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements IPolyline.QueryPoint
            Dim line As NTS.Geometry = ToNts(Me)
            If line.IsEmpty Then outPoint.SetEmpty() : Return
            Dim d As Double = If(asRatio, DistanceAlongCurve * line.Length, DistanceAlongCurve)
            Dim c As NTS.Coordinate = New LengthIndexedLine(line).ExtractPoint(Math.Max(0, Math.Min(d, line.Length)))
            outPoint.PutCoords(c.X, c.Y)
        End Sub
    End Class

    ''' <summary>A polygon of one ring.</summary>
    Public Class Polygon
        Inherits Polycurve
        Implements IPolygon, ISegmentCollection, IArea

        ''' <summary>
        ''' This stub holds a single ring in Pts. An ArcObjects polygon can hold several rings,
        ''' including holes.
        ''' </summary>
        Public Sub New()
            MyBase.New(esriGeometryDimension.esriGeometry2Dimension, esriGeometryType.esriGeometryPolygon)
        End Sub

        ''' <summary>Closes the ring by repeating its first vertex at the end.</summary>
        Public Sub Close() Implements IPolygon.Close
            If Pts.Count > 0 AndAlso Not Pts(0).Equals2D(Pts(Pts.Count - 1)) Then Pts.Add(Pts(0).Copy())
        End Sub

        ''' <summary>Becomes the envelope's rectangle, clockwise from the lower left and closed.</summary>
        Public Sub SetRectangle(ByVal inEnvelope As IEnvelope) Implements ISegmentCollection.SetRectangle
            Pts = CType(inEnvelope, GeometryBase).Coords()
            Close()
        End Sub

        Public ReadOnly Property Area() As Double Implements IArea.Area
            Get
                ' NetTopologySuite's Area is never negative. ArcObjects gives a negative area when
                ' the exterior ring runs counter-clockwise.
                Return ToNts(Me).Area
            End Get
        End Property

        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                Return FromNts(ToNts(Me).Centroid)
            End Get
        End Property
    End Class

    Public Class PolygonClass
        Inherits Polygon
    End Class

End Namespace
