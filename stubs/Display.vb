' Stand-in for the host's ArcObjects libraries ESRI.ArcGIS.Display and ESRI.ArcGIS.DisplayUI (not to
' be had here): only the types and members that LorvoNia, its example and its tests call. Text is
' measured with System.Drawing; drawing a symbol to a device is the host's renderer and draws nothing.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.Display

    Public Structure tagRECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
        esriTHAFull = 3
    End Enum

    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABaseline = 2
    End Enum

    Public Enum esriScreenCache
        esriNoScreenCache = -1
    End Enum

    Public Enum esriDisplayTransformationEnum
        esriTransformPosition = 1
        esriTransformToMap = 4
        esriTransformToDevice = 8
    End Enum

    Public Interface IColor
        Property RGB() As Integer
        Property NullColor() As Boolean
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
    End Interface

    Public Interface ISymbol
        Sub SetupDC(ByVal hDC As Integer, ByVal Transformation As ITransformation)
        Sub Draw(ByVal Geometry As IGeometry)
        Sub ResetDC()
    End Interface

    Public Interface ITextSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Font() As stdole.IFontDisp
        Property Size() As Double
        Property Text() As String
        Property HorizontalAlignment() As esriTextHorizontalAlignment
        Property VerticalAlignment() As esriTextVerticalAlignment
        ''' <summary>Width and height of Text in this symbol, in points.</summary>
        Sub GetTextSize(ByVal hDC As Integer, ByVal Transformation As ITransformation, ByVal Text As String, ByRef xSize As Double, ByRef ySize As Double)
    End Interface

    Public Interface ISimpleTextSymbol
        Inherits ITextSymbol
    End Interface

    ''' <summary>Splits formatted text (tags such as &lt;BOL&gt;...&lt;/BOL&gt;) into the text drawn and
    ''' the positions in the formatted text of each drawn character.</summary>
    Public Interface ITextDrawSupport
        Sub GetDrawText(ByVal Text As String, ByRef drawText As String, ByRef positions As Object)
    End Interface

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Width() As Double
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Outline() As ILineSymbol
    End Interface

    Public Interface IMarkerSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Size() As Double
    End Interface

    Public Interface IDisplayTransformation
        Inherits ITransformation
        ''' <summary>The full extent in map (or page) units.</summary>
        Property Bounds() As IEnvelope
        ''' <summary>The extent in map (or page) units that the device frame shows.</summary>
        Property VisibleBounds() As IEnvelope
        ''' <summary>The pixel box that shows VisibleBounds.</summary>
        Property DeviceFrame() As tagRECT
        Property Rotation() As Double
        Property Units() As esriUnits
        Property Resolution() As Double
        ''' <summary>esriTransformToDevice: mapRect to deviceRect; esriTransformToMap: deviceRect to mapRect.</summary>
        Sub TransformRect(ByVal mapRect As IEnvelope, ByRef deviceRect As tagRECT, ByVal options As Integer)
    End Interface

    Public Interface IDisplay
        ReadOnly Property hDC() As Integer
        Property DisplayTransformation() As IDisplayTransformation
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface

    Public Class RgbColor
        Implements IRgbColor, IClone

        ''' <summary>Red + Green * 256 + Blue * 65536. Setting it leaves NullColor as it is.</summary>
        Public Property RGB() As Integer Implements IColor.RGB
        Public Property NullColor() As Boolean Implements IColor.NullColor

        Public Property Red() As Integer Implements IRgbColor.Red
            Get
                Return RGB And &HFF
            End Get
            Set(ByVal value As Integer)
                RGB = (RGB And &HFFFF00) Or (value And &HFF)
            End Set
        End Property

        Public Property Green() As Integer Implements IRgbColor.Green
            Get
                Return (RGB >> 8) And &HFF
            End Get
            Set(ByVal value As Integer)
                RGB = (RGB And &HFF00FF) Or ((value And &HFF) << 8)
            End Set
        End Property

        Public Property Blue() As Integer Implements IRgbColor.Blue
            Get
                Return (RGB >> 16) And &HFF
            End Get
            Set(ByVal value As Integer)
                RGB = (RGB And &HFFFF) Or ((value And &HFF) << 16)
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public MustInherit Class SymbolBase
        Implements ISymbol

        ' Drawing a symbol to a device is the host's renderer: here it draws nothing.
        Public Sub SetupDC(ByVal hDC As Integer, ByVal Transformation As ITransformation) Implements ISymbol.SetupDC
        End Sub

        Public Sub Draw(ByVal Geometry As IGeometry) Implements ISymbol.Draw
        End Sub

        Public Sub ResetDC() Implements ISymbol.ResetDC
        End Sub
    End Class

    Public Class TextSymbol
        Inherits SymbolBase
        Implements ISimpleTextSymbol, ITextDrawSupport, IClone

        Private Shared ReadOnly s_Tag As New System.Text.RegularExpressions.Regex("\G</?(BOL|ITA|UND|FNT|CLR|CHR|ACP|SCP|SUP|SUB|WRD|LIN)\b[^>]*>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Private Shared ReadOnly s_Format As New StringFormat(StringFormat.GenericTypographic) With {.FormatFlags = StringFormat.GenericTypographic.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces}
        Private Shared ReadOnly s_Graphics As Graphics = MakeGraphics()
        Private m_pFont As stdole.IFontDisp = New stdole.StdFont

        Public Property Color() As IColor = New RgbColor Implements ITextSymbol.Color
        Public Property Text() As String = "" Implements ITextSymbol.Text
        Public Property HorizontalAlignment() As esriTextHorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter Implements ITextSymbol.HorizontalAlignment
        Public Property VerticalAlignment() As esriTextVerticalAlignment = esriTextVerticalAlignment.esriTVABaseline Implements ITextSymbol.VerticalAlignment

        ''' <summary>Setting keeps a copy of the font; Size is this font's size.</summary>
        Public Property Font() As stdole.IFontDisp Implements ITextSymbol.Font
            Get
                Return m_pFont
            End Get
            Set(ByVal value As stdole.IFontDisp)
                m_pFont = CopyFont(value)
            End Set
        End Property

        Public Property Size() As Double Implements ITextSymbol.Size
            Get
                Return m_pFont.Size
            End Get
            Set(ByVal value As Double)
                m_pFont.Size = CDec(value)
            End Set
        End Property

        ''' <summary>The drawn text (tags stripped) measured in points: the widest line, and the
        ''' line height times the number of lines.</summary>
        Public Sub GetTextSize(ByVal hDC As Integer, ByVal Transformation As ITransformation, ByVal Text As String, ByRef xSize As Double, ByRef ySize As Double) Implements ITextSymbol.GetTextSize
            ' The hDC and Transformation arguments are not read in this stub, which measures on
            ' its own shared 1x1 bitmap through System.Drawing, whereas ArcObjects measures the
            ' text against the device and transformation it is given; sizes from here therefore
            ' need not match what the host would report.
            Dim sDrawText As String = Nothing
            GetDrawText(Text, sDrawText, Nothing)
            Dim sLines() As String = sDrawText.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Using pFont As System.Drawing.Font = ToFont(m_pFont)
                ' Measured in pixels and converted: libgdiplus ignores PageUnit = Point when measuring.
                xSize = sLines.Max(Function(s) s_Graphics.MeasureString(s, pFont, PointF.Empty, s_Format).Width * 72.0 / s_Graphics.DpiX)
                ySize = sLines.Length * pFont.GetHeight(72)
            End Using
        End Sub

        Public Sub GetDrawText(ByVal Text As String, ByRef drawText As String, ByRef positions As Object) Implements ITextDrawSupport.GetDrawText
            Dim sDrawn As New System.Text.StringBuilder, lPositions As New List(Of Integer)
            Dim i As Integer = 0
            Text = If(Text, "")
            Do While i < Text.Length
                Dim pMatch = s_Tag.Match(Text, i)
                If pMatch.Success Then
                    i += pMatch.Length
                Else
                    sDrawn.Append(Text(i))
                    lPositions.Add(i)
                    i += 1
                End If
            Loop
            drawText = sDrawn.ToString
            positions = lPositions.ToArray
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim pClone As TextSymbol = CType(MemberwiseClone(), TextSymbol)
            pClone.m_pFont = CopyFont(m_pFont)
            pClone.Color = CopyValue(Color)
            Return pClone
        End Function

        Private Shared Function CopyFont(ByVal pFont As stdole.IFontDisp) As stdole.IFontDisp
            Return New stdole.StdFont With {.Name = pFont.Name, .Size = pFont.Size, .Bold = pFont.Bold, .Italic = pFont.Italic, .Underline = pFont.Underline}
        End Function

        Friend Shared Function ToFont(ByVal pFont As stdole.IFontDisp) As System.Drawing.Font
            Dim lStyle As FontStyle = If(pFont.Bold, FontStyle.Bold, 0) Or If(pFont.Italic, FontStyle.Italic, 0) Or If(pFont.Underline, FontStyle.Underline, 0)
            Return New System.Drawing.Font(pFont.Name, CSng(pFont.Size), lStyle, GraphicsUnit.Point)
        End Function

        Private Shared Function MakeGraphics() As Graphics
            MakeGraphics = Graphics.FromImage(New Bitmap(1, 1))
            MakeGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        End Function
    End Class

    Public Class SimpleLineSymbol
        Inherits SymbolBase
        Implements ILineSymbol, IClone

        Public Property Color() As IColor = New RgbColor Implements ILineSymbol.Color
        Public Property Width() As Double = 1 Implements ILineSymbol.Width

        Public Function Clone() As IClone Implements IClone.Clone
            Dim pClone As SimpleLineSymbol = CType(MemberwiseClone(), SimpleLineSymbol)
            pClone.Color = CopyValue(Color)
            Return pClone
        End Function
    End Class

    Public Class SimpleFillSymbol
        Inherits SymbolBase
        Implements IFillSymbol, IClone

        Public Property Color() As IColor = New RgbColor Implements IFillSymbol.Color
        Public Property Outline() As ILineSymbol = New SimpleLineSymbol Implements IFillSymbol.Outline

        Public Function Clone() As IClone Implements IClone.Clone
            Dim pClone As SimpleFillSymbol = CType(MemberwiseClone(), SimpleFillSymbol)
            pClone.Color = CopyValue(Color)
            pClone.Outline = CopyValue(Outline)
            Return pClone
        End Function
    End Class

    ''' <summary>Maps VisibleBounds onto DeviceFrame (pixels, y down). A map point turns by Rotation
    ''' degrees (counterclockwise) about the centre of VisibleBounds on its way to the device.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Private m_pBounds As IEnvelope
        Private m_pVisibleBounds As IEnvelope

        Public Property DeviceFrame() As tagRECT Implements IDisplayTransformation.DeviceFrame
        Public Property Rotation() As Double Implements IDisplayTransformation.Rotation
        Public Property Units() As esriUnits Implements IDisplayTransformation.Units
        Public Property Resolution() As Double = 96 Implements IDisplayTransformation.Resolution

        Public Property Bounds() As IEnvelope Implements IDisplayTransformation.Bounds
            Get
                Return m_pBounds
            End Get
            Set(ByVal value As IEnvelope)
                m_pBounds = CopyEnvelope(value)
            End Set
        End Property

        Public Property VisibleBounds() As IEnvelope Implements IDisplayTransformation.VisibleBounds
            Get
                Return m_pVisibleBounds
            End Get
            Set(ByVal value As IEnvelope)
                m_pVisibleBounds = CopyEnvelope(value)
            End Set
        End Property

        ''' <summary>Each way gives the bounding box of the four transformed corners.</summary>
        Public Sub TransformRect(ByVal mapRect As IEnvelope, ByRef deviceRect As tagRECT, ByVal options As Integer) Implements IDisplayTransformation.TransformRect
            Dim bToMap As Boolean = (options And esriDisplayTransformationEnum.esriTransformToMap) <> 0
            Dim dX(3) As Double, dY(3) As Double
            For i As Integer = 0 To 3
                If bToMap Then
                    DeviceToMap(If(i Mod 2 = 0, deviceRect.left, deviceRect.right), If(i < 2, deviceRect.top, deviceRect.bottom), dX(i), dY(i))
                Else
                    MapToDevice(If(i Mod 2 = 0, mapRect.XMin, mapRect.XMax), If(i < 2, mapRect.YMin, mapRect.YMax), dX(i), dY(i))
                End If
            Next
            If bToMap Then
                mapRect.PutCoords(dX.Min, dY.Min, dX.Max, dY.Max)
            Else
                deviceRect.left = CInt(dX.Min)
                deviceRect.top = CInt(dY.Min)
                deviceRect.right = CInt(dX.Max)
                deviceRect.bottom = CInt(dY.Max)
            End If
        End Sub

        Private Sub MapToDevice(ByVal X As Double, ByVal Y As Double, ByRef dX As Double, ByRef dY As Double)
            Turn(X, Y, Rotation)
            dX = DeviceFrame.left + (X - m_pVisibleBounds.XMin) * (DeviceFrame.right - DeviceFrame.left) / m_pVisibleBounds.Width
            dY = DeviceFrame.top + (m_pVisibleBounds.YMax - Y) * (DeviceFrame.bottom - DeviceFrame.top) / m_pVisibleBounds.Height
        End Sub

        Private Sub DeviceToMap(ByVal X As Double, ByVal Y As Double, ByRef dX As Double, ByRef dY As Double)
            dX = m_pVisibleBounds.XMin + (X - DeviceFrame.left) * m_pVisibleBounds.Width / (DeviceFrame.right - DeviceFrame.left)
            dY = m_pVisibleBounds.YMax - (Y - DeviceFrame.top) * m_pVisibleBounds.Height / (DeviceFrame.bottom - DeviceFrame.top)
            Turn(dX, dY, -Rotation)
        End Sub

        Private Sub Turn(ByRef X As Double, ByRef Y As Double, ByVal dDegrees As Double)
            Dim dAngle As Double = dDegrees * Math.PI / 180
            Dim dCX As Double = (m_pVisibleBounds.XMin + m_pVisibleBounds.XMax) / 2
            Dim dCY As Double = (m_pVisibleBounds.YMin + m_pVisibleBounds.YMax) / 2
            Dim dDX As Double = X - dCX, dDY As Double = Y - dCY
            X = dCX + dDX * Math.Cos(dAngle) - dDY * Math.Sin(dAngle)
            Y = dCY + dDX * Math.Sin(dAngle) + dDY * Math.Cos(dAngle)
        End Sub

        Private Shared Function CopyEnvelope(ByVal pEnvelope As IEnvelope) As IEnvelope
            If pEnvelope Is Nothing Then Return Nothing
            CopyEnvelope = New Envelope
            CopyEnvelope.PutCoords(pEnvelope.XMin, pEnvelope.YMin, pEnvelope.XMax, pEnvelope.YMax)
        End Function
    End Class

    Public Class ScreenDisplay
        Implements IScreenDisplay

        Public Property DisplayTransformation() As IDisplayTransformation = New DisplayTransformation Implements IDisplay.DisplayTransformation
        ''' <summary>A number standing for the device; text measuring does not read it.</summary>
        Public Property hDC() As Integer Implements IDisplay.hDC

        ''' <summary>
        ''' In this stub StartDrawing only stores hDC for the hDC property to return, and cacheID is
        ''' ignored; in ArcObjects it prepares the display to draw to that device and chosen cache.
        ''' </summary>
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IDisplay.StartDrawing
            Me.hDC = hDC
        End Sub

        ''' <summary>
        ''' An empty body in this stub, while in ArcObjects it ends the drawing session that
        ''' StartDrawing began.
        ''' </summary>
        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.DisplayUI

    Public Interface ISymbolSelector
        Function AddSymbol(ByVal sym As ESRI.ArcGIS.Display.ISymbol) As Boolean
        Function SelectSymbol(ByVal hWnd As Integer) As Boolean
        Function GetSymbolAt(ByVal index As Integer) As ESRI.ArcGIS.Display.ISymbol
    End Interface

    Public Class SymbolSelector
        Implements ISymbolSelector

        Private ReadOnly m_pSymbols As New List(Of ISymbol)

        Public Function AddSymbol(ByVal sym As ISymbol) As Boolean Implements ISymbolSelector.AddSymbol
            m_pSymbols.Add(CType(CType(sym, IClone).Clone, ISymbol))
            Return True
        End Function

        ''' <summary>Edits the first symbol: a font dialog for a text symbol (font and colour), a
        ''' colour dialog for any other. False when cancelled.</summary>
        Public Function SelectSymbol(ByVal hWnd As Integer) As Boolean Implements ISymbolSelector.SelectSymbol
            Dim pSymbol As Object = m_pSymbols(0)
            If TypeOf pSymbol Is ITextSymbol Then
                Dim pStartFont As System.Drawing.Font = TextSymbol.ToFont(pSymbol.Font)
                Using pDialog As New FontDialog With {.ShowColor = True, .Font = pStartFont, .Color = ColorTranslator.FromWin32(pSymbol.Color.RGB)}
                    If pDialog.ShowDialog() <> DialogResult.OK Then Return False
                    Dim pFont As System.Drawing.Font = pDialog.Font
                    ' A missing family is shown as its substitute (Arial as DejaVu Sans): unchanged, it keeps its name.
                    pSymbol.Font = New stdole.StdFont With {.Name = If(pFont.Name = pStartFont.Name, pSymbol.Font.Name, pFont.Name), .Size = CDec(pFont.SizeInPoints), .Bold = pFont.Bold, .Italic = pFont.Italic, .Underline = pFont.Underline}
                    pSymbol.Color = New RgbColor With {.RGB = ColorTranslator.ToWin32(pDialog.Color)}
                End Using
            Else
                Using pDialog As New ColorDialog With {.Color = ColorTranslator.FromWin32(pSymbol.Color.RGB)}
                    If pDialog.ShowDialog() <> DialogResult.OK Then Return False
                    pSymbol.Color = New RgbColor With {.RGB = ColorTranslator.ToWin32(pDialog.Color)}
                End Using
            End If
            Return True
        End Function

        Public Function GetSymbolAt(ByVal index As Integer) As ISymbol Implements ISymbolSelector.GetSymbolAt
            Return m_pSymbols(index)
        End Function
    End Class

End Namespace
