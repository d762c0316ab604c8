' Shared helpers for an ArcMap extension: they update the status bar, render a symbol into a
' bitmap, look up maps, data frames and feature layers by name, and keep a page index property set
' on a group element. ImageFromSymbol picks an envelope for the symbol kind, gets a pixel-for-unit
' transformation from CreateTransFromDC and a preview shape from CreateSymShape, then draws into
' the bitmap's device context. The page index helpers all work on the nested path CustomProperty,
' then "SelriNexProperties", then "PageIndexProperties". HasSelriNexProperties and
' HasPageIndexProperties guard the readers and the delete. SetPageIndexProperties builds any
' missing level, and NewPageIndexProperties supplies a default set to store there.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Microsoft.Win32
Imports ESRI.ArcGIS.ArcMapUI
Imports FENDEVEXExceptionHandler
Imports FENDEVEXExpressions



Module General_Functions

    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' ClearStatusBar wins over AnimationOnly, and both ignore sMessage; sMessage is only shown
    ''' when neither flag is set. HourGlass is applied after any of the three branches.
    ''' </summary>
    Public Sub UpdateStatusBar(ByVal sMessage As String, Optional ByVal AnimationOnly As Boolean = False, Optional ByVal ClearStatusBar As Boolean = False, Optional ByVal HourGlass As Boolean = False)


        ' Every failing call, for example when no application reference can be obtained, is
        ' skipped silently, so this sub never raises to its caller.
        On Error Resume Next
        Dim pArcApplication As IApplication


        'Access current instance of ArcMap application
        pArcApplication = CreateObject("esriFramework.AppRef")

        'Show message and activate status bar
        If ClearStatusBar = True Then
            pArcApplication.StatusBar.Message(0) = ""
            pArcApplication.StatusBar.ProgressAnimation.Stop()
            pArcApplication.StatusBar.ProgressAnimation.Hide()
        ElseIf AnimationOnly = True Then
            pArcApplication.StatusBar.ProgressAnimation.Show()
            pArcApplication.StatusBar.ProgressAnimation.Play()
        Else
            pArcApplication.StatusBar.Message(0) = sMessage
        End If

        ' Pumps pending window messages so the status bar repaints before the caller carries on
        ' with long work on the same thread.
        System.Windows.Forms.Application.DoEvents()

        If HourGlass Then
            Dim pMouseCursor As ESRI.ArcGIS.Framework.IMouseCursor
            pMouseCursor = New ESRI.ArcGIS.Framework.MouseCursor
            pMouseCursor.SetCursor(2)
        End If

    End Sub


    ''' <summary>
    ''' The bitmap is created here but not disposed; it is handed back to the caller. If the device
    ''' context cannot be obtained, the bitmap comes back blank. If the transformation or shape
    ''' cannot be built, the error raised below propagates after the Finally block.
    ''' </summary>
    Public Function ImageFromSymbol(ByVal symbol As ESRI.ArcGIS.Display.ISymbol, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Image

        Dim bitmap As System.Drawing.Bitmap
        Dim graphics As System.Drawing.Graphics

        bitmap = New System.Drawing.Bitmap(width, height)

        graphics = System.Drawing.Graphics.FromImage(bitmap)

        'Get the hDC and create a new Transformation and Symbol Geometry
        Dim hDC As IntPtr = graphics.GetHdc()
        Try
            Dim symbolGeometry As ESRI.ArcGIS.Geometry.IGeometry = Nothing
            ' A zero margin makes every envelope below reach the bitmap edges.
            Dim leftMargin As Integer = 0

            If Not (hDC = IntPtr.Zero) Then
                Dim env As ESRI.ArcGIS.Geometry.IEnvelope = New ESRI.ArcGIS.Geometry.Envelope

                ' For a 32 by 16 bitmap this gives the envelope (0,8)-(32,16), so CreateSymShape
                ' places the marker at its centroid (16,12).
                If TypeOf symbol Is ESRI.ArcGIS.Display.IMarkerSymbol Then
                    env.PutCoords(leftMargin, (height - leftMargin) / 2.0, (width - leftMargin), (height - leftMargin))
                ElseIf TypeOf symbol Is ESRI.ArcGIS.Display.ITextSymbol Then
                    env.PutCoords(leftMargin, (height - leftMargin) / 2.0, width - leftMargin, (height - leftMargin))
                ElseIf TypeOf symbol Is ESRI.ArcGIS.Display.ILineSymbol Or TypeOf symbol Is ESRI.ArcGIS.Display.ITextSymbol Then
                    env.PutCoords(leftMargin, (height - leftMargin) / 2.0, (width - leftMargin), (height - leftMargin))
                Else
                    ' Any other symbol kind, such as a fill, uses the whole bitmap,
                    ' (0,0)-(width,height), and CreateSymShape returns that envelope itself as the
                    ' shape.
                    env.PutCoords(leftMargin, leftMargin, width - leftMargin, height - leftMargin)
                End If
                Dim trans As ESRI.ArcGIS.Geometry.ITransformation = CreateTransFromDC(CInt(hDC), width, height)
                symbolGeometry = CreateSymShape(symbol, env)

                'Set up the symbol, draw and then reset the DC
                If Not (trans Is Nothing) And Not (symbolGeometry Is Nothing) Then
                    ' SetupDC must come before Draw, and ResetDC restores the context before the
                    ' Finally block hands it back to the Graphics object.
                    symbol.SetupDC(CInt(hDC), trans)
                    symbol.Draw(symbolGeometry)
                    symbol.ResetDC()
                Else
                    Err.Raise(-2147214496, "basDrawSymbol.DrawToDC", "Could not create required Transformation or Geometry for this draw operation.")
                End If
            End If
        Finally
            ' Runs even when the error above is raised, so the HDC is always released and the
            ' Graphics disposed before the bitmap is returned or the error leaves.
            graphics.ReleaseHdc(hDC)
            graphics.Dispose()
        End Try

        Return bitmap

    End Function


    ''' <summary>
    ''' Chooses the geometry a symbol is previewed on. Markers get the envelope's centroid as a
    ''' point. Line and text symbols get a two-point polyline along the lower edge. Any other symbol
    ''' is drawn on the envelope itself.
    ''' </summary>
    Public Function CreateSymShape(ByVal pSymbol As ISymbol, ByVal pEnvelope As IEnvelope) As IGeometry

        'Form the Symbol Preview Geometry
        Dim pSymGeom As IGeometry = Nothing
        If TypeOf pSymbol Is IMarkerSymbol Then
            Dim pArea As IArea = pEnvelope
            pSymGeom = pArea.Centroid
        ElseIf TypeOf pSymbol Is ILineSymbol Or TypeOf pSymbol Is ITextSymbol Then
            Dim pPolyline As IPolyline = New Polyline
            pPolyline.FromPoint = pEnvelope.LowerLeft
            pPolyline.ToPoint = pEnvelope.LowerRight
            pSymGeom = pPolyline
        Else
            pSymGeom = pEnvelope
        End If

        'Return the Geometry
        Return pSymGeom

    End Function

    ''' <summary>
    ''' A display transformation whose bounds and device frame both span the bitmap, so one unit is
    ''' one pixel.
    ''' </summary>
    Public Function CreateTransFromDC(ByVal hDC As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As ESRI.ArcGIS.Geometry.ITransformation
        Dim pEnv As IEnvelope = New Envelope
        pEnv.PutCoords(0, 0, lWidth, lHeight)
        ' Left and top stay at their default of zero, so the device frame is
        ' (0,0)-(lWidth,lHeight) and matches the envelope set as both bounds.
        Dim deviceRect As tagRECT
        deviceRect.right = lWidth
        deviceRect.bottom = lHeight
        Dim pDisplayTrans As IDisplayTransformation = New DisplayTransformation
        pDisplayTrans.VisibleBounds = pEnv
        pDisplayTrans.Bounds = pEnv
        pDisplayTrans.DeviceFrame = deviceRect
        Return pDisplayTrans
    End Function


    ''' <summary>
    ''' The nested path is CustomProperty -&gt; "SelriNexProperties" -&gt; "PageIndexProperties".
    ''' Raises -2147220991 when it is absent, so call HasPageIndexProperties first to avoid the
    ''' error.
    ''' </summary>
    Public Function GetPageIndexProperties(ByRef GroupElement As IGroupElement) As IPropertySet
        'Get the Page Index properties from the group element properties

        If HasPageIndexProperties(GroupElement) Then
            Dim sSelriNexProperties As String
            Dim sPageIndexProperties As String
            Dim pElement As IElement
            Dim pElementProperties As IElementProperties
            Dim pPropertySet As IPropertySet

            ' With Option Strict Off these assignments move the same object between its
            ' interfaces; the group element must also implement IElement and IElementProperties.
            pElement = GroupElement
            pElementProperties = pElement
            pPropertySet = pElementProperties.CustomProperty
            sSelriNexProperties = "SelriNexProperties"
            Dim pPropertySet2 As IPropertySet
            pPropertySet2 = pPropertySet.GetProperty(sSelriNexProperties)
            sPageIndexProperties = "PageIndexProperties"
            ' HasPageIndexProperties has already confirmed this value is an IPropertySet, so the
            ' return is never another type.
            GetPageIndexProperties = pPropertySet2.GetProperty(sPageIndexProperties)
        Else
            Err.Raise(-2147220991, "PageIndexProperties.GetPageIndexProperties", "Group Element has no Page Index properties.")
        End If

    End Function


    ''' <summary>
    ''' True only when the element carries a SelriNex set and that set's "PageIndexProperties" entry
    ''' is itself an IPropertySet. Any other value, or no entry, gives False.
    ''' </summary>
    Public Function HasPageIndexProperties(ByRef GroupElement As IGroupElement) As Boolean
        Dim bHasPIP As Boolean
        'Does the GroupElement have Page Index Properties?
        'Updated to use Propertyset structure.
        Dim pElement As IElement
        Dim sSelriNexProperties As String
        Dim pPropertySet As IPropertySet

        bHasPIP = False
        ' A group element is treated as an IElement here so it can be passed to
        ' HasSelriNexProperties.
        pElement = GroupElement

        If HasSelriNexProperties(pElement) Then
            Dim pElementProperties As IElementProperties

            pElementProperties = pElement
            pPropertySet = pElementProperties.CustomProperty
            sSelriNexProperties = "SelriNexProperties"
            Dim pPropertySet2 As IPropertySet
            pPropertySet2 = pPropertySet.GetProperty(sSelriNexProperties)

            ' From here on, a failing GetProperty skips its assignment, so test stays Nothing and
            ' the result stays False.
            On Error Resume Next
            Dim test As Object
            test = pPropertySet2.GetProperty("PageIndexProperties")
            ' TypeName returns "Nothing" for an unset object, so this separates a missing entry
            ' from a present one.
            If Not (TypeName(test) = "Nothing") Then
                If TypeOf pPropertySet2.GetProperty("PageIndexProperties") Is IPropertySet Then
                    bHasPIP = True
                End If
            End If
        End If

        HasPageIndexProperties = bHasPIP

    End Function


    ''' <summary>
    ''' False when CustomProperty is Nothing or is not a property set, or when its
    ''' "SelriNexProperties" entry is missing or is not a property set.
    ''' </summary>
    Private Function HasSelriNexProperties(ByRef pElement As IElement) As Boolean
        'Updated to use Propertyset structure.
        Dim bHasMLP As Boolean
        ' The default result of False is returned on every path that does not pass both checks
        ' below.
        bHasMLP = False

        Dim pElementProperties As IElementProperties
        pElementProperties = pElement
        'No psCustomProperty, then no SelriNex Properties
        If IsNothing(pElementProperties.CustomProperty) Then
            Return bHasMLP
        Else
            If TypeOf pElementProperties.CustomProperty Is IPropertySet Then
                Dim pPropertySet As IPropertySet
                pPropertySet = pElementProperties.CustomProperty
                ' Handles a failing lookup the same way as in HasPageIndexProperties: test stays
                ' Nothing and the function returns False.
                On Error Resume Next

                Dim test As Object
                test = pPropertySet.GetProperty("SelriNexProperties")
                If Not (TypeName(test) = "Nothing") Then
                    If TypeOf pPropertySet.GetProperty("SelriNexProperties") Is IPropertySet Then
                        bHasMLP = True
                    End If
                End If
            End If
        End If

        HasSelriNexProperties = bHasMLP

    End Function


    ''' <summary>
    ''' Resolves the name to a map with FindMap, then asks the page layout's graphics container for
    ''' the frame element that holds that map. Returns Nothing when no frame holds it.
    ''' </summary>
    Public Function FindDataFrame(ByRef pMXDoc As IMxDocument, ByRef sDataFrameName As String) As IMapFrame
        'This subroutine returns the data frame reference for the data frame selected on
        'the preferences page

        Dim pMap As IMap
        Dim pGrapCont As IGraphicsContainer
        Dim pFrameElement As IFrameElement
        Dim pMapFrame As IMapFrame
        pGrapCont = pMXDoc.PageLayout
        pMap = FindMap(pMXDoc, sDataFrameName)
        pFrameElement = pGrapCont.FindFrame(pMap)
        If pFrameElement Is Nothing Then
            FindDataFrame = Nothing
            Exit Function
        End If
        pMapFrame = pFrameElement
        FindDataFrame = pMapFrame
    End Function

    ''' <summary>
    ''' Returns the first map, in collection order, whose Name equals sFrameName. When none matches,
    ''' the function's return value is never assigned.
    ''' </summary>
    Public Function FindMap(ByRef pDoc As IMxDocument, ByRef sFrameName As String) As IMap
        'Finds a map in the map collection

        Dim pMap As IMap
        Dim lPos As Integer
        For lPos = 0 To pDoc.Maps.Count - 1
            If pDoc.Maps.Item(lPos).Name = sFrameName Then
                pMap = pDoc.Maps.Item(lPos)
                Exit For
            End If
        Next lPos
        If Not pMap Is Nothing Then
            FindMap = pMap
        End If
    End Function

    ''' <summary>
    ''' Scans top-level layers in order, comparing names case-insensitively through UCase. A
    ''' composite layer is searched depth-first as soon as it is reached, so a nested match in an
    ''' earlier group layer wins over a top-level layer later in the list.
    ''' </summary>
    Public Function FindFeatureLayer(ByRef sLayerName As String, ByRef pMap As IMap) As IFeatureLayer

        Dim pBaseLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pCompLayer As ICompositeLayer
        Dim lPos As Short

        ' lPos is a Short, so the loop index cannot go past 32767.
        For lPos = 0 To pMap.LayerCount - 1

            pBaseLayer = pMap.Layer(lPos)
            If TypeOf pBaseLayer Is IFeatureLayer Then
                pFeatureLayer = pMap.Layer(lPos)

                'Is this the named layer?
                If UCase(pFeatureLayer.Name) = UCase(sLayerName) Then
                    FindFeatureLayer = pFeatureLayer
                    Exit Function
                End If
            ElseIf TypeOf pBaseLayer Is ICompositeLayer Then

                'Look to see if the composite layer contains our layer
                pCompLayer = pMap.Layer(lPos)
                pFeatureLayer = FindFeatureLayerInComposite(pCompLayer, sLayerName)
                If Not pFeatureLayer Is Nothing Then
                    FindFeatureLayer = pFeatureLayer
                    Exit Function
                End If
            End If

        Next lPos
        FindFeatureLayer = Nothing

    End Function

    ''' <summary>
    ''' Searches a composite layer recursively with the same case-insensitive rule as
    ''' FindFeatureLayer. Returns Nothing when no child or grandchild matches.
    ''' </summary>
    Private Function FindFeatureLayerInComposite(ByRef pCompLayer As ICompositeLayer, ByRef sLayerName As String) As IFeatureLayer

        Dim pFeatureLayer As IFeatureLayer
        Dim pLayer As ICompositeLayer
        Dim lPos As Integer

        For lPos = 0 To pCompLayer.Count - 1
            If TypeOf pCompLayer.Layer(lPos) Is IFeatureLayer Then
                pFeatureLayer = pCompLayer.Layer(lPos)
                'Is this the named layer?
                If UCase(pFeatureLayer.Name) = UCase(sLayerName) Then
                    FindFeatureLayerInComposite = pFeatureLayer
                    Exit Function
                End If
            ElseIf TypeOf pCompLayer.Layer(lPos) Is ICompositeLayer Then
                'Look to see if the composite layer contains our layer
                pLayer = pCompLayer.Layer(lPos)
                pFeatureLayer = FindFeatureLayerInComposite(pLayer, sLayerName)
                If Not pFeatureLayer Is Nothing Then
                    FindFeatureLayerInComposite = pFeatureLayer
                    Exit Function
                End If
            End If
        Next lPos

    End Function


    ''' <summary>
    ''' Builds a fresh default page index set, ready to pass to SetPageIndexProperties.
    ''' "&lt;None&gt;" is stored as the frame and layer name, and the four column settings start as
    ''' new empty property sets.
    ''' </summary>
    Public Function NewPageIndexProperties() As IPropertySet

        Dim Props As IPropertySet
        Dim ColumnNames As IPropertySet
        Dim ColumnsProperties As IPropertySet
        Dim ColumnDisplayOrder As IPropertySet
        Dim ColumnSortOrder As IPropertySet
        Dim sLayerName As String
        Dim sDataFrameName As String
        Dim sCombineDelimeter As String
        Dim lListingSource As Integer
        Dim lSelectionOption As Integer
        Dim bDisplayLeftToRight As Boolean
        Dim bSortColumns As Boolean
        Dim bSortAscending As Boolean
        Dim bRepeatColumns As Boolean
        Dim dRepeatSpacing As Double
        Dim bCombineListings As Boolean
        Dim bCombineWithNewLine As Boolean
        Dim bCombineFirstAndLast As Boolean
        Dim bClearRepeatingText As Boolean
        Dim bAddStartingBreak As Boolean
        Dim bWrapText As Boolean
        Dim bIndexCenterOnly As Boolean
        Dim bAllowFrameExpansion As Boolean
        Dim bCanDrawIndex As Boolean

        ' Every call creates new nested property sets, so two elements given separate default sets
        ' never share the same column objects.
        Props = New PropertySet
        sDataFrameName = "<None>"
        sLayerName = "<None>"
        lListingSource = 0
        lSelectionOption = 0
        ColumnNames = New PropertySet
        ColumnsProperties = New PropertySet
        ColumnDisplayOrder = New PropertySet
        bDisplayLeftToRight = True
        bSortColumns = True
        ColumnSortOrder = New PropertySet
        bSortAscending = True
        bRepeatColumns = True
        ' RepeatSpacing is the only non-integer, non-Boolean setting; it is stored as the Double
        ' 0.1.
        dRepeatSpacing = 0.1
        bCombineListings = True
        bCombineWithNewLine = True
        sCombineDelimeter = ", "
        bCombineFirstAndLast = False
        bClearRepeatingText = False
        bAddStartingBreak = False
        bWrapText = False
        bIndexCenterOnly = False
        bCanDrawIndex = False
        bAllowFrameExpansion = False

        Props.SetProperty("DataFrameName", sDataFrameName)
        Props.SetProperty("LayerName", sLayerName)
        Props.SetProperty("ListingSource", lListingSource)
        Props.SetProperty("SelectionOption", lSelectionOption)
        Props.SetProperty("ColumnNames", ColumnNames)
        Props.SetProperty("ColumnsProperties", ColumnsProperties)
        Props.SetProperty("DisplayLeftToRight", bDisplayLeftToRight)
        Props.SetProperty("ColumnDisplayOrder", ColumnDisplayOrder)
        Props.SetProperty("SortColumns", bSortColumns)
        Props.SetProperty("ColumnSortOrder", ColumnSortOrder)
        Props.SetProperty("SortAscending", bSortAscending)
        Props.SetProperty("RepeatColumns", bRepeatColumns)
        Props.SetProperty("RepeatSpacing", dRepeatSpacing)
        Props.SetProperty("CombineListings", bCombineListings)
        Props.SetProperty("CombineWithNewLine", bCombineWithNewLine)
        Props.SetProperty("CombineDelimeter", sCombineDelimeter)
        Props.SetProperty("CombineFirstAndLast", bCombineFirstAndLast)
        Props.SetProperty("ClearRepeatingText", bClearRepeatingText)
        Props.SetProperty("AddStartingBreak", bAddStartingBreak)
        Props.SetProperty("WrapText", bWrapText)
        Props.SetProperty("IndexCenterOnly", bIndexCenterOnly)
        Props.SetProperty("AllowFrameExpansion", bAllowFrameExpansion)
        Props.SetProperty("CanDrawIndex", bCanDrawIndex)
        ' A "Version" entry of 2 is written alongside the settings, so readers of a stored set can
        ' tell which layout it uses.
        Props.SetProperty("Version", 2)

        NewPageIndexProperties = Props

    End Function


    ''' <summary>
    ''' Ensures the CustomProperty -&gt; "SelriNexProperties" -&gt; "PageIndexProperties" chain
    ''' exists, then stores pProperties, replacing any earlier page index set. Every path that
    ''' completes returns True; failures surface as exceptions, not as False.
    ''' </summary>
    Public Function SetPageIndexProperties(ByRef pGroupElement As IGroupElement, ByRef pProperties As IPropertySet) As Boolean

        ' Each level of the nested path is created only when it is missing, and CustomProperty is
        ' replaced only when it is Nothing or not a property set.
        Dim psFENDEVEXProps As IPropertySet
        Dim psSelriNexProps As IPropertySet
        Dim pElement As IElement
        Dim pElementProps As IElementProperties
        Dim bSuccess As Boolean
        bSuccess = False
        pElement = pGroupElement
        pElementProps = pElement
        'Make sure there is a SelriNex Properties set
        If Not HasSelriNexProperties(pElement) Then
            If IsNothing(pElementProps.CustomProperty) Then
                psFENDEVEXProps = New PropertySet
                pElementProps.CustomProperty = psFENDEVEXProps
            ElseIf Not TypeOf pElementProps.CustomProperty Is IPropertySet Then
                psFENDEVEXProps = New PropertySet
                pElementProps.CustomProperty = psFENDEVEXProps
            Else
                psFENDEVEXProps = pElementProps.CustomProperty
            End If
            ' A new, empty SelriNex set is attached only on this path, so existing SelriNex
            ' entries other than the page index set are kept.
            psSelriNexProps = New PropertySet
            psFENDEVEXProps.SetProperty("SelriNexProperties", psSelriNexProps)
        Else
            psFENDEVEXProps = pElementProps.CustomProperty
            psSelriNexProps = psFENDEVEXProps.GetProperty("SelriNexProperties")
        End If
        'Set the Page Index Properties
        psSelriNexProps.SetProperty("PageIndexProperties", pProperties)
        bSuccess = True
        SetPageIndexProperties = bSuccess

    End Function

    ''' <summary>
    ''' Does nothing when no page index set is present. Only the "PageIndexProperties" key is
    ''' removed, so the "SelriNexProperties" container stays on the element.
    ''' </summary>
    Public Sub DeletePageIndexProperties(ByRef pGroupElement As IGroupElement)
        Dim psFENDEVEXProps As IPropertySet
        'Element properties for SelriNex Properties
        Dim pElement As IElement
        Dim pElementProps As IElementProperties

        pElement = pGroupElement
        pElementProps = pElement
        ' The same check the readers use guarantees both nested levels exist before the casts and
        ' the removal below.
        If HasPageIndexProperties(pGroupElement) Then
            psFENDEVEXProps = pElementProps.CustomProperty
            Dim psSelriNexProps As IPropertySet = psFENDEVEXProps.GetProperty("SelriNexProperties")
            psSelriNexProps.RemoveProperty("PageIndexProperties")
        End If

    End Sub


End Module
