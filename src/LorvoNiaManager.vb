' Builds a page index: a table of text listings drawn inside a group element on the ArcMap page
' layout. The listings come from features of a feature layer, from annotation, or from text in a
' graphics layer of one data frame. SetIndexElement copies the settings stored in the element's
' custom properties into member fields, validates them through CheckElementProperties and gathers
' the bounds of other page elements for text wrapping; RefreshIndex then calls DrawPage. DrawPage
' fills a scratch table through IndexShape, once for the frame or once per index grid cell, reads
' it sorted or unsorted, folds it into per-column property sets with
' PopulateRowsValuesPropertySet, and lays out title, break and row groups column by column inside
' the frame. The private builders read shared member state rather than parameters, so
' SetIndexElement must succeed before RefreshIndex, and m_pTempSavedListings must be filled before
' MakeRowGroup, MakeBreakGroup, RowNeedsBreak or ClearRepeatingText run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports FENDEVEXExceptionHandler.HandledExceptionManager
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports FENDEVEXExpressions
Imports FENDEVEXMapSeries
Imports ESRI.ArcGIS.Framework

''' <summary>
''' Registers the class for COM under the three identifiers declared below and the ProgId, which is
''' how callers outside .NET create it by name and reach its public members.
''' </summary>
<ComClass(LorvoNiaManager.ClassId, LorvoNiaManager.InterfaceId, LorvoNiaManager.EventsId), _
 ProgId("LorvoNia.LorvoNiaManager")> _
Public Class LorvoNiaManager

#Region "Component Category Registration"
    ''' <summary>
    ''' COM calls these hooks with the type when the assembly is registered or unregistered; both
    ''' bodies are empty, so no component categories are added or removed and only the ComClass
    ''' attributes take effect.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)

    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)

    End Sub
#End Region

    ''' <summary>
    ''' Fixed COM identities for the class, its interface and its event interface, passed to the
    ''' ComClass attribute above; changing one makes existing registrations and callers point at a
    ''' different component.
    ''' </summary>
    Public Const ClassId As String = "1426FC91-5E98-4976-AC38-E85C9C7730D6"
    Public Const InterfaceId As String = "43B5CF81-97C0-4953-8C74-080DDC39C8BA"
    Public Const EventsId As String = "05096FA2-BD49-4B2C-9796-C2147CA31DE7"

#Region "Private Module Variables"
    ''' <summary>
    ''' True once SetIndexElement has loaded the stored settings, even when the validity check after
    ''' loading fails; RefreshIndex and DraftMode refuse to run while it is False, and Reset clears
    ''' it.
    ''' </summary>
    Private m_bIndexElementSet As Boolean

    ''' <summary>
    ''' The group element that receives the generated listings. DrawPage and DraftMode delete its
    ''' children named ROWGROUP, TITLEGROUP and BREAKGROUP, and DrawPage adds new ones; any other
    ''' children stay where they are.
    ''' </summary>
    Private m_pIndexElement As IGroupElement

    ''' <summary>
    ''' The property set stored under "PageIndexProperties" inside the "SelriNexProperties" entry of
    ''' the element's custom property; SetIndexElement reads every setting from it by key name.
    ''' </summary>
    Private PageIndexProperties As IPropertySet

    Private m_pMapSeriesManager As FENDEVEXMapSeriesManager

    ''' <summary>
    ''' Created once in New and reused: CheckColumnExpressions asks it to verify each column
    ''' expression against the layer table, and IndexShape asks it to build each cell's text from a
    ''' row plus the extra named fields.
    ''' </summary>
    Private m_pExpressionEvaluator As FENDEVEXExpressionEvaluator

    Private m_pMapSeriesFrame As IMapFrame

    Private m_pIndexLayerTable As ITable

    Private m_pMapSeriesFrames As Collection
    'Collection of IMapFrame

    Private m_pDataFrames As Collection
    'Collection of IMapFrame

    Private m_pIndexLayers As Collection
    'Collection of ILayer

    Private m_pAnnotationLayers As Collection
    'Collection of ILayer

    Private m_pDataFrame As IMapFrame

    ''' <summary>
    ''' Feature layer searched when the listing source is 0. CheckElementProperties sets it when
    ''' persisting results, and IndexShape returns without adding listings when it is Nothing.
    ''' </summary>
    Private m_pIndexLayer As ILayer

    ''' <summary>
    ''' Annotation layer searched when the listing source is 1. CheckElementProperties accepts
    ''' either a coverage annotation layer or an FDO graphics layer here, and IndexShape picks its
    ''' search method from that type.
    ''' </summary>
    Private m_pAnnotationLayer As ILayer

    ''' <summary>
    ''' The first visible index grid found on the data frame, kept only when one exists; DrawPage
    ''' reads it for per-cell indexing when both m_bExpressionHasGrid and m_bDataFrameHasGrid are
    ''' True.
    ''' </summary>
    Private m_pIndexGrid As IIndexGrid

    Private m_sDataFrameName As String

    ''' <summary>
    ''' Name of the listing layer. For the graphics source the value "&lt;Default&gt;" means the
    ''' data frame's basic graphics layer itself; any other value is looked up as a sub-layer of it.
    ''' </summary>
    Private m_sLayerName As String

    ''' <summary>
    ''' Picks the branch IndexShape uses to collect listings. A value outside 0 to 2 matches no
    ''' branch, so the temporary table stays empty and nothing is listed.
    ''' </summary>
    Private m_lListingSource As Integer

    ''' <summary>
    ''' Drives both the search area and the spatial test. Values above 1, together with a valid map
    ''' series frame, make DrawPage index only the current series page shape; otherwise the whole
    ''' data frame is used. In IndexShape, 0 and 2 accept features the index shape contains, crosses
    ''' or overlaps, while 1 and 3 require containment.
    ''' </summary>
    Private m_lSelectionOption As Integer

    ''' <summary>
    ''' Keys are the column names. MakeIndexTempTable creates one text field per key, and IndexShape
    ''' evaluates one expression per key into that field. CheckColumnExpressions replaces this set
    ''' when it persists its results.
    ''' </summary>
    Private m_pColumnNames As IPropertySet
    'Column Headings

    Private m_pColumnsProperties As IPropertySet
    'Contains Property Sets describing each column

    Private m_bSortColumns As Boolean

    ''' <summary>
    ''' Keys give the left-to-right order in which columns are read and drawn. The first key's
    ''' listings decide which rows are drawn, and every key must name a temporary table field
    ''' because PopulateRowsValuesPropertySet finds each field by that name.
    ''' </summary>
    Private m_pColumnDisplayOrder As IPropertySet

    ''' <summary>
    ''' When False, each row, title and break group mirrors its cells, DrawPage then mirrors every
    ''' group inside the frame so columns run right to left, and wrap offsets are switched off.
    ''' </summary>
    Private m_bDisplayLeftToRight As Boolean

    Private m_pColumnSortOrder As IPropertySet
    'Sort Order for Columns

    Private m_bSortAscending As Boolean
    'Reverse sorting order if False.

    Private m_bRepeatColumns As Boolean

    ''' <summary>
    ''' Horizontal gap in page units added between one column group and the next when listings
    ''' overflow the frame height and columns repeat.
    ''' </summary>
    Private m_dRepeatSpacing As Double

    ''' <summary>
    ''' With more than one display column, PopulateRowsValuesPropertySet folds each row whose
    ''' leading columns match the last kept row into that row's last-column cell and removes the
    ''' folded row.
    ''' </summary>
    Private m_bCombineListings As Boolean
    'Choice to remove repeating data from listings.

    Private m_bCombineWithNewLine As Boolean

    ''' <summary>
    ''' Text placed between folded values when they are not put on separate lines; for example
    ''' values 12 and 13 with ", " become "12, 13".
    ''' </summary>
    Private m_sCombineDelimeter As String

    ''' <summary>
    ''' When folding, keeps only the first and the latest value, holding the first in front of a
    ''' "$$LASTCOMBINE" marker while more rows may follow. The marker is removed when a non-matching
    ''' row arrives, or otherwise by MakeRowElement just before drawing.
    ''' </summary>
    Private m_bCombineFirstAndLast As Boolean

    ''' <summary>
    ''' When True, each placed row after the first has its leading columns blanked where they repeat
    ''' the previous row, through ClearRepeatingText.
    ''' </summary>
    Private m_bClearRepeatingText As Boolean

    ''' <summary>
    ''' When False, NeedsTopMostBreak returns False at once, so no break row is drawn above the
    ''' first listing.
    ''' </summary>
    Private m_bAddStartingBreak As Boolean
    'Column Breaks

    Private m_bWrapText As Boolean
    'Wrap Question

    Private m_bIndexCenterOnly As Boolean
    'True = Listing only if the feature center is contained in the index shape.

    Private m_bAllowFrameExpansion As Boolean
    'Expand Series Index Frame.

#Region "Temporary Variables"
    Private m_sLastColumnName As String

    Private m_pTmpColumnFontSymbol As ISimpleTextSymbol

    Private m_pTmpBackgroundSymbol As ISymbol

    Private m_pTmpAlternateBackgroundSymbol As ISymbol

    Private m_pTmpBreakFontSymbol As ISimpleTextSymbol

    Private m_pTmpTitleFontSymbol As ISimpleTextSymbol
    'Title font symbol

    Private m_pTmpTitleBackgroundSymbol As ISymbol
    'Background Symbol (rectangle) behind Titles.

#End Region
    'Temporary variable when the user is choosing a font or backgound for a column.

    Private m_bCanDrawPageIndex As Boolean
    'Holds the status of whether the properties are set.

    Private m_bValidDataFrame As Boolean
    'Flag to say that data frame has been linked to Page Index

    Private m_bValidLayer As Boolean
    'Flag to determine if common named datasets are searchable on index layer specified

    Private m_bValidColumnDefinitions As Boolean
    'Flag to determine that identical field expressions exist

    Private m_bValidSizing As Boolean
    'Flag to determine that listing widths adding up to smaller or larger than frame width.

    Private m_bValidMapSeriesFrame As Boolean

    ''' <summary>
    ''' Expression strings keyed by column name, built by CheckColumnExpressions; IndexShape fetches
    ''' each column's expression from it using the column name as key.
    ''' </summary>
    Private m_pColumnExpressions As Collection
    'Collection of Expression Strings

    '=======================
    'Internal Variables
    '=======================
    Private m_pWrapGeometries As Collection
    'Collection of IGeometry

    Private m_pPageIndexShape As IGeometry

    ''' <summary>
    ''' Listings after sorting and folding. Keyed by column name, each entry is a property set keyed
    ''' by the row OID as text and holding that cell's string. Every column carries the same OID
    ''' keys, which lets the row, break and repeat-text builders read one row across all columns.
    ''' </summary>
    Private m_pTempSavedListings As IPropertySet
    'Tempory storage location for listings.

    Private m_pNullBackgroundSymbol As ISymbol
    'Background symbol for columns that do not use background colors.

    '=======================
    'Column Group Sizing
    '=======================
    Private m_dFrameWidth As Double
    'Held to make a double check of sizing.

    Private m_dFrameHeight As Double
    'Held to make a double check of sizing.

    Private m_dColumnGroupWidth As Double
    'Check to determine sizing that will require more than one page.

    '=====================
    'Final Sizing
    '=====================
    Private m_lColumnGroupNumber As Integer

    Private m_lPageCount As Integer

    ''' <summary>
    ''' Grid indexing in DrawPage runs only when this and m_bDataFrameHasGrid are both True;
    ''' otherwise the frame or page shape is indexed in one IndexShape call.
    ''' </summary>
    Private m_bExpressionHasGrid As Boolean
    'Determines if listings are to be performed using $$COLUMN$$ or $$ROW$$

    Private m_bDataFrameHasGrid As Boolean
    'Used to determine if rotation should take place of the box or the individual cell.

    Private m_pPageUnits As esriUnits

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Creates the shared expression evaluator and builds m_pNullBackgroundSymbol, a fill whose
    ''' fill and outline colors are both marked NullColor. MakeRowElement uses it for columns
    ''' without a background color, so those cells still get a rectangle that gives the row its
    ''' height and takes part in MakeBackgroundsSameHeight, while painting nothing.
    ''' </summary>
    Sub New()
        m_bIndexElementSet = False
        m_pExpressionEvaluator = New FENDEVEXExpressionEvaluator
        m_pMapSeriesManager = New FENDEVEXMapSeriesManager

        Dim pFillColor As IColor

        pFillColor = New RgbColor
        pFillColor.RGB = Convert.ToUInt32(VB.RGB(0, 0, 0))
        pFillColor.NullColor = True

        'keep background symbols if they are de-selected as opposed to reverting to the default symbol
        Dim pFill As IFillSymbol
        pFill = New SimpleFillSymbol
        pFill.Color = pFillColor
        Dim pLineSymbol As ILineSymbol
        pLineSymbol = New SimpleLineSymbol
        Dim pLineColor As IColor
        pLineColor = New RgbColor
        pLineColor.NullColor = True
        pLineColor.RGB = Convert.ToUInt32(VB.RGB(0, 0, 0))
        pLineSymbol.Color = pLineColor
        pFill.Outline = pLineSymbol
        m_pNullBackgroundSymbol = pFill
    End Sub

    ''' <summary>
    ''' Drops references to the data frames, layers, listings and column property sets and marks the
    ''' element unset. Other settings keep their values, and SetIndexElement must run again before
    ''' RefreshIndex or DraftMode will proceed.
    ''' </summary>
    Public Sub Reset()
        'with a persisting object would rather have it reset itself

        m_bIndexElementSet = False

        m_pDataFrames = Nothing

        m_pDataFrame = Nothing

        m_pIndexLayer = Nothing

        m_pIndexLayerTable = Nothing

        m_pTempSavedListings = Nothing

        'Reset MapSeries variables.
        m_pMapSeriesFrames = Nothing

        'Reset Series Index page variables
        m_pColumnsProperties = Nothing

        m_pColumnDisplayOrder = Nothing

        m_pColumnSortOrder = Nothing

    End Sub

    ''' <summary>
    ''' Loads every setting from the element, validates it with persistence on, and prepares wrap
    ''' obstacles. Errors raised inside, including the missing-properties error, are caught and
    ''' shown in a dialog, so the caller gets no exception and has to rely on the stored flags, for
    ''' example through CanDrawIndex.
    ''' </summary>
    Public Sub SetIndexElement(ByRef IndexElement As IGroupElement)

        Try
            Dim oApp As IApplication
            Dim pPropertySet As IPropertySet

            ' AppRef returns the running ArcMap application, so this works only inside that
            ' process. The document supplies the page layout, its page units and the screen
            ' display used for element bounds.
            oApp = CreateObject("esriFramework.AppRef")

            Dim pMxDoc As IMxDocument
            Dim pPageLayout As IPageLayout
            Dim pPage As IPage

            pMxDoc = oApp.Document
            pPageLayout = pMxDoc.PageLayout
            pPage = pMxDoc.PageLayout.Page
            ' GetTextSize converts every measured text size into these units, so they have to be
            ' read before any listing text is measured.
            m_pPageUnits = pPage.Units

            Dim pDisplay As IDisplay

            pDisplay = pMxDoc.ActiveView.ScreenDisplay

            ' Err.Raise inside the Try becomes an exception caught below, which shows the message
            ' and ends the call before m_pIndexElement or any setting is replaced.
            If General_Functions.HasPageIndexProperties(IndexElement) = False Then
                Err.Raise(vbObjectError + 513, "LorvoNiaManager.SetIndexElement", _
                "Index element no longer has series properties.")
            End If

            m_pIndexElement = IndexElement

            Dim pElement As IElement = CType(IndexElement, IElement)
            Dim pElementProperties As IElementProperties = CType(pElement, IElementProperties)
            pPropertySet = pElementProperties.CustomProperty
            Dim pSelriNexProperties As IPropertySet = pPropertySet.GetProperty("SelriNexProperties")

            PageIndexProperties = pSelriNexProperties.GetProperty("PageIndexProperties")

            m_sDataFrameName = PageIndexProperties.GetProperty("DataFrameName")

            m_sLayerName = PageIndexProperties.GetProperty("LayerName")

            m_lListingSource = PageIndexProperties.GetProperty("ListingSource")

            m_lSelectionOption = PageIndexProperties.GetProperty("SelectionOption")

            m_pColumnNames = PageIndexProperties.GetProperty("ColumnNames")

            Dim pColumnsProperties As IPropertySet
            ' Only ColumnsProperties passes through ObjectCopy, so the member field holds a
            ' separate copy of the per-column settings rather than the set stored on the element.
            pColumnsProperties = CType(PageIndexProperties.GetProperty("ColumnsProperties"), IPropertySet)
            Dim pCopy As IObjectCopy = New ObjectCopy
            m_pColumnsProperties = CType(pCopy.Copy(pColumnsProperties), IPropertySet)

            m_bDisplayLeftToRight = PageIndexProperties.GetProperty("DisplayLeftToRight")

            m_pColumnDisplayOrder = PageIndexProperties.GetProperty("ColumnDisplayOrder")

            m_bSortColumns = PageIndexProperties.GetProperty("SortColumns")

            m_pColumnSortOrder = PageIndexProperties.GetProperty("ColumnSortOrder")

            m_bSortAscending = PageIndexProperties.GetProperty("SortAscending")

            m_bRepeatColumns = PageIndexProperties.GetProperty("RepeatColumns")

            m_dRepeatSpacing = PageIndexProperties.GetProperty("RepeatSpacing")

            m_bCombineListings = PageIndexProperties.GetProperty("CombineListings")

            m_bCombineWithNewLine = PageIndexProperties.GetProperty("CombineWithNewLine")

            m_sCombineDelimeter = PageIndexProperties.GetProperty("CombineDelimeter")

            m_bCombineFirstAndLast = PageIndexProperties.GetProperty("CombineFirstAndLast")

            m_bClearRepeatingText = PageIndexProperties.GetProperty("ClearRepeatingText")

            m_bAddStartingBreak = PageIndexProperties.GetProperty("AddStartingBreak")

            m_bWrapText = PageIndexProperties.GetProperty("WrapText")

            m_bIndexCenterOnly = PageIndexProperties.GetProperty("IndexCenterOnly")

            '=========================
            ' Determine Version to adjust for any updates to the Page Index Version
            '=========================
            Dim iVersion As Integer

            ' The stored version decides which keys exist: version 1 has no AllowFrameExpansion
            ' key, so expansion is off, and from version 2 the key is read. Any other value, such
            ' as 0, leaves the field at its previous value, which is False on a new instance.
            iVersion = PageIndexProperties.GetProperty("Version")

            If iVersion = 1 Then
                m_bAllowFrameExpansion = False
            ElseIf iVersion >= 2 Then
                m_bAllowFrameExpansion = PageIndexProperties.GetProperty("AllowFrameExpansion")
            End If


            ' These flags are reset here and then recomputed by CheckElementProperties with
            ' persistence on.
            m_bValidDataFrame = False
            'Flag to say that data frame has been linked to Page Index
            m_bValidLayer = False
            'Flag to determine if common named datasets are searchable on index layer specified
            m_bValidColumnDefinitions = False
            'Flag to determine that identical field expressions exist
            m_bValidSizing = False
            'Flag to determine that listing widths adding up to smaller or larger than frame width.

            m_pDataFrames = New Collection

            m_pIndexLayers = New Collection

            m_pAnnotationLayers = New Collection

            ' Filled below only when wrapping applies. WrapOffset walks this collection, and when
            ' it is empty no row is ever shifted.
            m_pWrapGeometries = New Collection

            ' Set before the check so that, if the check fails, RefreshIndex reports that
            ' properties are not set rather than that no element was set.
            m_bIndexElementSet = True
            m_bCanDrawPageIndex = CheckElementProperties(IndexElement, True)

            ' Obstacles are gathered only when the index can be drawn and wrapping is on;
            ' otherwise the collection stays empty.
            If m_bCanDrawPageIndex = True And m_bWrapText = True Then
                '=============================================================
                ' Set a collection of all elements except for the Page Index
                ' to be used in Wrap Tests when moving each Group element.
                '=============================================================
                Dim pElement2 As IElement

                pElement2 = CType(IndexElement, IElement)

                Dim pGraphicsContainer As IGraphicsContainer
                pGraphicsContainer = CType(pPageLayout, IGraphicsContainer)
                ' Walks only the top-level elements of the page layout; elements inside a group
                ' are represented by their group's bounds.
                pGraphicsContainer.Reset()

                pElement = pGraphicsContainer.Next
                Dim pEnv As IEnvelope
                Dim pEnv2 As IEnvelope

                Do Until pElement Is Nothing

                    ' The index frame itself is excluded; every other element is an obstacle,
                    ' whatever its name.
                    If pElement Is pElement2 Then
                        'is a index element
                    Else
                        ' Each obstacle is the element's drawn bounds, grown by 0.1 page units on
                        ' every side so listings keep a small gap; for example a 2 by 1 box
                        ' becomes 2.2 by 1.2.
                        pEnv = New Envelope
                        pElement.QueryBounds(pDisplay, pEnv)
                        pEnv2 = pEnv.Envelope
                        pEnv2.Expand(0.1, 0.1, False)
                        m_pWrapGeometries.Add(pEnv2)
                    End If

                    pElement = pGraphicsContainer.Next

                Loop

            End If

        Catch ex As Exception

            ' Exceptions from any step above stop at this dialog and are not rethrown.
            ShowDialog("An error has occured while attempting to initialize page index properties." & vbCrLf, "", "", ex, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, UserErrorDefaultButton.Default)

        End Try

    End Sub

    ''' <summary>
    ''' Delegates to General_Functions.HasPageIndexProperties and changes no member state.
    ''' </summary>
    Public Function IsPageIndexElement(ByRef GroupElement As IGroupElement) As Boolean

        Return General_Functions.HasPageIndexProperties(GroupElement)

    End Function

    ''' <summary>
    ''' Runs the full validation with persistence off, so any element can be tested without
    ''' replacing the settings loaded by SetIndexElement.
    ''' </summary>
    Public Function CanDrawIndex(ByRef IndexElement As IGroupElement) As Boolean

        Return CheckElementProperties(IndexElement, False)

    End Function

    ''' <summary>
    ''' A page number of 0, the default, makes DrawPage use the series default page when page-only
    ''' indexing applies. Errors are caught and shown in a dialog, not rethrown.
    ''' </summary>
    Public Sub RefreshIndex(Optional ByRef MapSeriesPageNumber As Integer = 0)
        Try
            Dim lPageNumber As Integer

            lPageNumber = MapSeriesPageNumber

            '=========================
            ' Check critical present data layout error conditions.
            '=========================
            If m_bIndexElementSet = False Then
                ' Raised inside the Try, so it reaches the dialog below rather than the caller.
                Err.Raise(vbObjectError + 513, "LorvoNiaManager.RefreshIndex", _
                "IndexElement has not been set.")
            End If


            '=========================
            'Checks to make sure the properties are set.
            '=========================
            If m_bCanDrawPageIndex = False Then
                Err.Raise(vbObjectError + 513, "LorvoNiaManager.RefreshIndex", _
                "IndexElement properties have not been set.")
            End If

            ' lPageNumber is a local copy, so DrawPage's ByRef parameter can't change the caller's
            ' variable.
            Call DrawPage(lPageNumber)

        Catch ex As Exception
            ShowDialog("An error has occured while attempting to upate page index." & vbCrLf, "", "", ex, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, UserErrorDefaultButton.Default)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the generated title, break and row groups and unlocks the aspect ratio so the empty
    ''' frame can be resized freely. The unset-element error here is raised outside any Try, so it
    ''' reaches the caller.
    ''' </summary>
    Public Sub DraftMode()


        If m_bIndexElementSet = False Then
            Err.Raise(vbObjectError + 513, "LorvoNiaManager.DraftMode", "IndexElement has not been set.")
        End If

        Dim lStep As Object
        Dim colClearArray As Collection
        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim sCurrentName As String

        colClearArray = New Collection

        ' Matching children are gathered first and deleted afterwards, because deleting inside
        ' this loop would shift the indexes still to be visited.
        For lStep = 0 To m_pIndexElement.ElementCount - 1
            pElement = m_pIndexElement.Element(lStep)
            pElementProperties = CType(pElement, IElementProperties)
            sCurrentName = pElementProperties.Name
            If sCurrentName = "ROWGROUP" Or sCurrentName = "TITLEGROUP" Or _
                    sCurrentName = "BREAKGROUP" Then
                colClearArray.Add(pElement)
            End If
        Next

        For lStep = 1 To colClearArray.Count
            m_pIndexElement.DeleteElement(CType(colClearArray.Item(lStep), IElement))
        Next

        colClearArray = Nothing

        Dim pBP As IBoundsProperties

        ' The group element is used as IBoundsProperties through late binding, which Option Strict
        ' Off allows.
        pBP = m_pIndexElement

        pBP.FixedAspectRatio = False

    End Sub

    Public Function MakePageIndexProperties() As IPropertySet
        '===========================
        ' Creates new property sets
        '===========================
        Return General_Functions.NewPageIndexProperties

    End Function

    ''' <summary>
    ''' Hands the element and settings to General_Functions.SetPageIndexProperties; a False result
    ''' becomes an error that reaches the caller, since nothing here catches it.
    ''' </summary>
    Public Sub AddPageIndexProperties(ByRef GroupElement As IGroupElement, ByRef SeriesProperties As IPropertySet)

        '===========================
        ' Set all element properties to link the group element to the page index
        '===========================
        Dim bReturn As Object


        ' bReturn is an Object, so Not works on whatever the helper returns; a False result turns
        ' into True here and the error is raised.
        bReturn = General_Functions.SetPageIndexProperties(GroupElement, SeriesProperties)

        If Not bReturn Then
            Err.Raise(vbObjectError + 513, "LorvoNiaManager.AddPageIndexProperties", _
            "Error attempting to set Page Index properties.")

        End If


    End Sub

    ''' <summary>
    ''' Passes the element to General_Functions.DeletePageIndexProperties; no member state is
    ''' touched, so a loaded element still counts as loaded until Reset or SetIndexElement.
    ''' </summary>
    Public Sub RemovePageIndexProperties(ByRef GroupElement As IGroupElement)

        '===========================
        ' Remove Page Index properties from a group element
        '===========================
        Call General_Functions.DeletePageIndexProperties(GroupElement)


    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Draws one page of the index. In order: build a fresh temporary table, work out the index
    ''' shape, fill the table per shape or per grid cell, read it sorted or unsorted, fold it into
    ''' m_pTempSavedListings, remove old groups, then place title, break and row groups top-down and
    ''' column by column, carrying a row that doesn't fit into the next column. Used height is
    ''' tracked in dProjSection against the frame height, and the draw point moves down by each
    ''' placed element's height.
    ''' </summary>
    Private Sub DrawPage(ByRef PageNumber As Integer)
        'Each page is drawn here.

        General_Functions.UpdateStatusBar("Indexing Page...", False, False, True)

        Dim bMakeRowbackgroundsSameHeight As Boolean
        Dim bBreakColumn As Boolean
        Dim bShowTitle As Boolean
        Dim bHasPreviousRow As Boolean
        Dim bHasCarriedRow As Boolean
        Dim bTitleRequired As Boolean
        Dim bSortColumn As Boolean
        Dim bAlternateBackground As Boolean
        Dim bCreateBreak As Boolean

        Dim dProjSection As Object
        Dim dColWidth As Object
        Dim dElementHeight As Object
        Dim dElementWidth As Object
        Dim dProjEndFrame As Object
        Dim a As Object
        Dim lRowCount As Object
        Dim lStep As Integer
        Dim lStep2 As Integer

        Dim vKey As Object
        Dim vVal As Object
        Dim vRowOIDs As Object
        Dim vListings As Object
        Dim vRowOID As Object
        Dim vPreviousRowOID As Object
        Dim vCarriedRowOID As Object
        Dim vCarriedPreviousRowOID As Object
        Dim dMarginOffset As Object
        Dim dMoreOffset As Object

        Dim pClone As IClone
        Dim pColumnProperties As IPropertySet
        Dim pDrawPoint As IPoint
        Dim colClearArray As Collection
        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim pEnvClone As IEnvelope
        Dim pFrameElement As IFrameElement
        Dim pMGon As IGeometry
        Dim pCellEnvelope As IEnvelope
        Dim pIndexFrame As IElement
        Dim pENV As IEnvelope 'Env of the Index Box
        Dim pIndexTmpTable As ITable
        Dim pPageIndexProjection As IGeometry
        Dim pFirstColumnListings As IPropertySet
        Dim pCursor As ICursor
        Dim pSortDescription As ITableSort
        Dim pQueryFilter As IQueryFilter
        Dim pCompare As ITableSortCallBack
        Dim pThisRowsElement As IElement
        Dim pLastRowGroup As IElement
        Dim pPtEnv As IPoint
        Dim sCurrentName As String
        Dim sFieldName As String
        Dim sSortFields As String

        Dim pApp As IApplication
        ' AppRef gives the running ArcMap application; its active view's screen display is used
        ' for every bounds and text measurement below.
        pApp = CreateObject("esriFramework.AppRef")
        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pDisplay As IDisplay
        Dim pDataFrameMap As IMap
        Dim pDataFrameActiveView As IActiveView
        Dim pDataFrameDisplay As IDisplay

        pMxDoc = pApp.Document
        pActiveView = pMxDoc.ActiveView
        pDisplay = pActiveView.ScreenDisplay

        ' The data frame's own display is read separately because its rotation decides which
        ' transform turns page-unit shapes into map units.
        pDataFrameMap = m_pDataFrame.Map
        pDataFrameActiveView = pDataFrameMap
        pDataFrameDisplay = pDataFrameActiveView.ScreenDisplay

        '============================
        ' create temporary table for listings
        '============================
        pIndexTmpTable = MakeIndexTempTable()

        ' Values above 1 ask for page-only indexing, which also needs a series frame that can draw
        ' pages; otherwise the whole data frame extent becomes the index shape.
        If m_lSelectionOption > 1 And m_bValidMapSeriesFrame = True Then
            '=============================================================
            ' Indexes for a Page only!
            '=============================================================
            Dim pMapSeriesManager As FENDEVEXMapSeriesManager
            Dim pPageFeature As IFeature
            Dim pShape As IGeometry
            Dim pShapeSpatialReference As ISpatialReference
            Dim pPageIndexShapeSpatialReference As ISpatialReference

            ' A new series manager is created and reset for each draw and bound to the indexed
            ' data frame before pages are requested.
            pMapSeriesManager = New FENDEVEXMapSeriesManager
            pMapSeriesManager.Reset()

            pMapSeriesManager.SetMapFrame(m_pDataFrame)


            ' A positive page number selects that series page; 0 or a negative number falls back
            ' to the manager's default page.
            If PageNumber > 0 Then
                pPageFeature = pMapSeriesManager.GetPageFeature(PageNumber)
            Else
                pPageFeature = pMapSeriesManager.GetPageFeature((pMapSeriesManager.DefaultPage))
            End If

            ' ShapeCopy leaves the feature untouched. The copy is tagged with its own spatial
            ' reference and then projected into the data frame's, so the relational tests in
            ' IndexShape compare shapes in one coordinate system.
            pShape = pPageFeature.ShapeCopy
            'Project the page shape to the Data Frame map.
            pShapeSpatialReference = pShape.SpatialReference
            pPageIndexShapeSpatialReference = m_pDataFrame.Map.SpatialReference
            m_pPageIndexShape = pShape
            m_pPageIndexShape.SpatialReference = pShapeSpatialReference
            m_pPageIndexShape.Project(pPageIndexShapeSpatialReference)

        Else
            '=============================================================
            ' Index expanded for the entire map!
            '=============================================================

            '==============================
            ' Turn the frame of the box into a polygon.
            '==============================
            pElement = CType(m_pDataFrame, IElement)
            ' The frame element's envelope is cloned because the unit conversion below writes into
            ' the envelope it is given.
            pClone = CType(pElement.Geometry.Envelope, IClone)
            pEnvClone = CType(pClone.Clone, IEnvelope)

            'transform the index shape
            If pDataFrameDisplay.DisplayTransformation.Rotation <> 0 Then
                'projection and transformation done simultaneously
                pMGon = Env2Polygon(pEnvClone)
                ' A rotated frame's visible area can't be described by an axis-aligned envelope,
                ' so the rectangle becomes a polygon that is scaled into map units and rotated to
                ' match the display.
                m_pPageIndexShape = TransformRotatedPageUnitsToMapUnits(pMGon, pMxDoc.PageLayout, m_pDataFrame)
                m_pPageIndexShape.SpatialReference = m_pDataFrame.Map.SpatialReference

            Else
                ' An unrotated frame converts the rectangle through screen coordinates, writing
                ' the map-unit result back into pEnvClone.
                TransformRectFromPageToMapUnits(pEnvClone, pMxDoc)
                pMGon = Env2Polygon(pEnvClone)
                m_pPageIndexShape = pMGon
            End If
        End If

        '=======================================
        ' Determine Grid Indexing or Just Box Indexing.
        '=======================================
        If m_bExpressionHasGrid = True And m_bDataFrameHasGrid = True Then
            'Expressions are using grid and Data Frame has a grid option selected
            For lStep = 0 To m_pIndexGrid.RowCount - 1
                ' Each grid cell is indexed on its own, passing the cell's Y label as the row and
                ' its X label as the column, so expressions using $$ROW or $$COLUMN can put the
                ' cell name in a listing. Rows form the outer loop, top to bottom.
                For lStep2 = 0 To m_pIndexGrid.ColumnCount - 1
                    'Extent Rectangle of the box envelope is in Page Topology
                    General_Functions.UpdateStatusBar("Indexing grid " & m_pIndexGrid.XLabel(lStep2) & "-" & m_pIndexGrid.YLabel(lStep), False, False, True)
                    pCellEnvelope = New Envelope
                    ' QueryCellExtent fills the new envelope with the cell's rectangle in page
                    ' units.
                    m_pIndexGrid.QueryCellExtent(lStep, lStep2, m_pDataFrame, pCellEnvelope)

                    pClone = CType(pCellEnvelope, IClone)
                    pEnvClone = CType(pClone.Clone, IEnvelope)

                    If pDataFrameDisplay.DisplayTransformation.Rotation <> 0 Then
                        'Rotating centered grid
                        pMGon = Env2Polygon(pEnvClone)
                        ' The row, column and counts let the transform place the cell at its own
                        ' position within the map extent before rotating about the frame center.
                        pPageIndexProjection = TransformRotatedPageUnitsToMapUnits(pMGon, pMxDoc.PageLayout, m_pDataFrame, True, lStep, lStep2, m_pIndexGrid.RowCount, m_pIndexGrid.ColumnCount)

                        pPageIndexProjection.SpatialReference = m_pDataFrame.Map.SpatialReference

                        IndexShape(pPageIndexProjection, pIndexTmpTable, pDisplay, m_pIndexGrid.YLabel(lStep), m_pIndexGrid.XLabel(lStep2))
                    Else
                        'Non-Rotating
                        TransformRectFromPageToMapUnits(pEnvClone, pMxDoc)

                        ' An unrotated cell passes its converted envelope directly as the search
                        ' geometry.
                        pMGon = pEnvClone

                        IndexShape(pMGon, pIndexTmpTable, pDisplay, m_pIndexGrid.YLabel(lStep), m_pIndexGrid.XLabel(lStep2))

                    End If

                Next lStep2
            Next lStep
        Else
            'Box Index
            General_Functions.UpdateStatusBar("Indexing page...", False, False, True)

            'Extent Rectangle of the box envelope is in Page Topology
            pElement = CType(m_pDataFrame, IElement)
            ' Box indexing uses the whole data frame rectangle, cloned so the conversion leaves
            ' the element geometry alone.
            pClone = CType(pElement.Geometry.Envelope, IClone)
            pEnvClone = CType(pClone.Clone, IEnvelope)

            If pDataFrameDisplay.DisplayTransformation.Rotation <> 0 Then
                pMGon = Env2Polygon(pEnvClone)
                pPageIndexProjection = TransformRotatedPageUnitsToMapUnits(pMGon, pMxDoc.PageLayout, m_pDataFrame)

                pPageIndexProjection.SpatialReference = m_pDataFrame.Map.SpatialReference
                IndexShape(pPageIndexProjection, pIndexTmpTable, pDisplay, "", "")

            Else
                'Non-Rotating
                TransformRectFromPageToMapUnits(pEnvClone, pMxDoc)

                pMGon = pEnvClone
                IndexShape(pMGon, pIndexTmpTable, pDisplay, "", "")

            End If

        End If

        '=======================================
        ' Search temporary table in sort order
        '=======================================
        If m_bSortColumns = True Then
            General_Functions.UpdateStatusBar("Sorting Listings (Please be patient. This can take a while)...", False, False, True)
            General_Functions.UpdateStatusBar("", True, False, False)

            pSortDescription = New TableSort
            pQueryFilter = New QueryFilter
            pQueryFilter.WhereClause = ""
            pCompare = New clsTableSortNumberAware

            Dim bHasSortField As Boolean

            bHasSortField = False

            ' Sort fields are the keys of m_pColumnSortOrder whose value is True, in the set's
            ' order, joined by commas; for example Street True, Page False, Grid True gives
            ' "Street,Grid". Each key must be a field name of the temporary table.
            m_pColumnSortOrder.GetAllProperties(vKey, vVal)

            For a = 0 To m_pColumnSortOrder.Count - 1
                bSortColumn = vVal(a)
                sFieldName = vKey(a)
                If bSortColumn = True Then
                    If bHasSortField = True Then
                        sSortFields = sSortFields & "," & sFieldName
                    Else
                        sSortFields = sFieldName
                        bHasSortField = True
                    End If
                End If
            Next a

            pSortDescription.Fields = sSortFields

            For a = 0 To m_pColumnSortOrder.Count - 1
                bSortColumn = vVal(a)
                sFieldName = vKey(a)
                If bSortColumn = True Then
                    ' Direction and case rule apply to every sort field alike: m_bSortAscending
                    ' False reverses all of them, and comparisons ignore case.
                    pSortDescription.Ascending(sFieldName) = m_bSortAscending
                    pSortDescription.CaseSensitive(sFieldName) = False
                End If
            Next a

            ' When no column is marked for sorting, the rows are read in table order instead.
            If VB.Len(sSortFields) > 0 Then
                pSortDescription.QueryFilter = pQueryFilter
                pSortDescription.Compare = pCompare
                pSortDescription.Table = pIndexTmpTable
                pSortDescription.Sort(Nothing)
                pCursor = pSortDescription.Rows
            Else
                pQueryFilter = New QueryFilter
                pQueryFilter.WhereClause = ""
                pCursor = pIndexTmpTable.Search(pQueryFilter, False)
            End If

            General_Functions.UpdateStatusBar("", False, True, False)

        Else
            pQueryFilter = New QueryFilter
            pQueryFilter.WhereClause = ""
            pCursor = pIndexTmpTable.Search(pQueryFilter, False)
        End If

        ' From here on listings come from m_pTempSavedListings; the temporary table is not read
        ' again during this draw.
        m_pTempSavedListings = PopulateRowsValuesPropertySet(pCursor, pIndexTmpTable)

        '=====================
        ' Remove previous listings
        '=====================
        colClearArray = New Collection

        ' Groups from the previous draw are collected and then deleted, leaving any other children
        ' of the index element in place.
        For a = 0 To m_pIndexElement.ElementCount - 1
            pElement = m_pIndexElement.Element(a)
            pElementProperties = CType(pElement, IElementProperties)
            sCurrentName = pElementProperties.Name
            If sCurrentName = "ROWGROUP" Or sCurrentName = "TITLEGROUP" Or _
                    sCurrentName = "BREAKGROUP" Then
                colClearArray.Add(pElement)
            End If
        Next

        For a = 1 To colClearArray.Count
            m_pIndexElement.DeleteElement(CType(colClearArray.Item(a), IElement))
        Next

        colClearArray = Nothing

        pIndexFrame = CType(m_pIndexElement, IElement)

        ' Drawing starts at the frame's upper-left corner; the frame's width and height are the
        ' limits for columns and rows.
        pENV = pIndexFrame.Geometry.Envelope

        pPtEnv = pENV.UpperLeft

        dElementWidth = pENV.Width
        dElementHeight = pENV.Height

        m_pColumnDisplayOrder.GetAllProperties(vKey, vVal)

        'Check the project options for the title and group.
        bShowTitle = False
        bBreakColumn = False

        ' A title row is drawn when any display column has ShowTitle set, and break checks run
        ' when any has BreakColumn set; each column's own flags then decide what its cell shows.
        For a = 0 To m_pColumnDisplayOrder.Count - 1
            'needs to check everyone as each column could have it enabled.
            pColumnProperties = m_pColumnsProperties.GetProperty(vKey(a))
            If pColumnProperties.GetProperty("ShowTitle") Then
                bShowTitle = True
            End If
            If pColumnProperties.GetProperty("BreakColumn") Then
                bBreakColumn = True
            End If
        Next a

        ' dProjSection is the height used in the current column group, and dColWidth the width
        ' taken by finished column groups plus their spacing.
        lRowCount = 0
        dProjSection = 0
        dColWidth = 0

        pClone = CType(pPtEnv, IClone)
        pDrawPoint = CType(pClone.Clone, IPoint)

        bAlternateBackground = False
        bTitleRequired = True
        bHasCarriedRow = False
        bHasPreviousRow = False

        ' Wrap offsets apply only when wrap text is on and display runs left to right.
        bCreateBreak = m_bWrapText
        If m_bDisplayLeftToRight = False Then
            bCreateBreak = False
        End If

        'sets the current bucket of all listings.
        pFirstColumnListings = m_pTempSavedListings.GetProperty(vKey(0))
        ' Row order comes from the OID keys of the first display column; every other column holds
        ' the same keys.
        pFirstColumnListings.GetAllProperties(vRowOIDs, vListings)

        dMarginOffset = 0
        bMakeRowbackgroundsSameHeight = False

        ' One pass past the last listing places the last row when it was carried over.
        For a = 0 To pFirstColumnListings.Count
            If a = pFirstColumnListings.Count Then
                If bHasCarriedRow = False Then Exit For
            Else
                ' On the extra pass vRowOID keeps the last listing's value, and only the carried
                ' row is placed.
                vRowOID = vRowOIDs(a)
            End If

            ' Status text updates every tenth row: the count's last digit is "0" at 0, 10, 20 and
            ' so on.
            If Right(CStr(CInt(lRowCount)), 1) = "0" Then
                General_Functions.UpdateStatusBar("Placing listings on layout: " & CStr(lRowCount), False, False, True)
            End If
            '==============
            ' Title Section
            '==============
            If bShowTitle = True And bTitleRequired = True Then
                ' A title row opens every column group. It is added only when the used height plus
                ' its height stays within the frame; otherwise drawing stops, since not even the
                ' title fits.
                pElement = MakeTitleGroup(pDrawPoint, pDisplay)
                If bCreateBreak = True Then
                    dMarginOffset = WrapOffset(pElement, pDisplay)
                    If dMarginOffset > 0 Then
                        Call MoveElementY(pElement, dMarginOffset)
                    End If
                End If
                ' dMarginOffset holds the latest wrap result and stays 0 with wrapping off.
                ' Example: frame height 5, used 0, title 0.3 gives 0.3, which fits, so the draw
                ' point moves down 0.3.
                dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                If dProjSection <= dElementHeight Then
                    m_pIndexElement.AddElement(pElement)
                    pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                    bTitleRequired = False
                Else
                    Exit For
                End If
            End If

            '==============
            'Break Section
            '==============
            If a = 0 Then
                ' Only for the first listing: NeedsTopMostBreak decides whether a break row goes
                ' above it, from AddStartingBreak and the first character of its break columns.
                If NeedsTopMostBreak(vRowOID) Then
                    pElement = MakeBreakGroup(vRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                    If bCreateBreak = True Then
                        dMarginOffset = WrapOffset(pElement, pDisplay)
                        If dMarginOffset > 0 Then
                            Call MoveElementY(pElement, dMarginOffset)
                        End If
                    End If
                    dProjEndFrame = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                    If dProjEndFrame <= dElementHeight Then
                        If bCreateBreak = True Then
                            dMoreOffset = WrapOffset(pElement, pDisplay)
                            If dMoreOffset > 0 Then
                                Call MoveElementY(pElement, dMoreOffset)
                            End If
                            dMarginOffset = dMarginOffset + dMoreOffset
                        End If
                        dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                        m_pIndexElement.AddElement(pElement)
                        pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                        bAlternateBackground = Not bAlternateBackground
                        pLastRowGroup = pElement
                    Else
                        pThisRowsElement = MakeRowGroup(vRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                        If bCreateBreak = True Then
                            dMarginOffset = WrapOffset(pElement, pDisplay)
                            If dMarginOffset > 0 Then
                                Call MoveElementY(pElement, dMarginOffset)
                            End If
                        End If
                        dProjEndFrame = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                        If dProjEndFrame <= dElementHeight Then
                            dProjSection = dProjSection + dElementHeight
                        End If
                    End If
                End If
            End If

            '==========================
            '  Place the row carried over from the last section
            '==========================
            If bHasCarriedRow = True Then
                ' A carried row that starts a new letter group gets its break row first, compared
                ' against the row that came before it when it was carried.
                If bBreakColumn And bHasPreviousRow Then
                    If RowNeedsBreak(vCarriedRowOID, vCarriedPreviousRowOID) Then
                        pElement = MakeBreakGroup(vCarriedRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                        If bCreateBreak = True Then
                            dMarginOffset = WrapOffset(pElement, pDisplay)
                            If dMarginOffset > 0 Then
                                Call MoveElementY(pElement, dMarginOffset)
                            End If
                        End If
                        dProjEndFrame = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                        If dProjEndFrame <= dElementHeight Then
                            dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                            m_pIndexElement.AddElement(pElement)
                            pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                            bAlternateBackground = Not bAlternateBackground
                            pLastRowGroup = pElement
                        Else
                            pThisRowsElement = MakeRowGroup(vCarriedRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                            If bCreateBreak = True Then
                                dMarginOffset = WrapOffset(pElement, pDisplay)
                                If dMarginOffset > 0 Then
                                    Call MoveElementY(pElement, dMarginOffset)
                                End If
                            End If
                            dProjEndFrame = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                            If dProjEndFrame <= dElementHeight Then
                                dProjSection = dProjSection + dElementHeight
                            End If
                        End If
                    End If
                End If
                ' The carried row is added without a height check, since it sits at the top of a
                ' fresh column group below its title.
                pElement = MakeRowGroup(vCarriedRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                If bCreateBreak = True Then
                    dMarginOffset = WrapOffset(pElement, pDisplay)
                    If dMarginOffset > 0 Then
                        Call MoveElementY(pElement, dMarginOffset)
                    End If
                End If
                dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                m_pIndexElement.AddElement(pElement)
                pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                bAlternateBackground = Not bAlternateBackground
                bHasCarriedRow = False
                ' On the extra pass the carried row is the last one, so the loop ends here.
                If a = pFirstColumnListings.Count Then Exit For
            End If

            '==========================
            '  Break before the current row
            '==========================
            If bBreakColumn And bHasPreviousRow Then
                ' RowNeedsBreak compares the first characters of the break columns in this row and
                ' the previous one; a change inserts a break row between them.
                If RowNeedsBreak(vRowOID, vPreviousRowOID) Then
                    pElement = MakeBreakGroup(vRowOID, pDrawPoint, pDisplay, bAlternateBackground)
                    If bCreateBreak = True Then
                        dMarginOffset = WrapOffset(pElement, pDisplay)
                        If dMarginOffset > 0 Then
                            Call MoveElementY(pElement, dMarginOffset)
                        End If
                    End If
                    dProjEndFrame = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                    If dProjEndFrame <= dElementHeight Then
                        dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
                        m_pIndexElement.AddElement(pElement)
                        pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                        bAlternateBackground = Not bAlternateBackground
                        pLastRowGroup = pElement
                    Else
                        'One Break Row Left then now full
                        bMakeRowbackgroundsSameHeight = True
                        ' When the break row doesn't fit, the previous row's backgrounds are
                        ' stretched toward the frame bottom and dProjSection is pushed past the
                        ' frame height, so the current row is carried into the next column.
                        ' Example: frame 5, used 4.8, previous row 0.2, break 0.3: 5.1 doesn't
                        ' fit, and the previous row's backgrounds are set to 0.2 + 5 - 4.8 = 0.4.
                        Call MakeBackgroundsSameHeight((GetElementHeight(pLastRowGroup, pDisplay) + dElementHeight) - dProjSection, pLastRowGroup)
                        dProjSection = dProjSection + dElementHeight
                    End If
                End If
            End If

            '==========================
            '  Make the most recent row
            '==========================
            pElement = MakeRowGroup(vRowOID, pDrawPoint, pDisplay, bAlternateBackground)

            ' The row is built at the draw point first and, with wrapping on, pushed down past any
            ' overlapping page element before its height is counted.
            If bCreateBreak = True Then
                dMarginOffset = WrapOffset(pElement, pDisplay)
                If dMarginOffset > 0 Then
                    Call MoveElementY(pElement, dMarginOffset)
                End If
            End If

            dProjSection = dProjSection + GetElementHeight(pElement, pDisplay) + dMarginOffset
            If dProjSection <= dElementHeight Then
                ' Repeat clearing starts from the second row, since the first has nothing before
                ' it to compare with.
                If m_bClearRepeatingText = True Then
                    'optional make repeating text blank
                    If bHasPreviousRow = True Then
                        pElement = ClearRepeatingText(pElement, vRowOID, vPreviousRowOID)
                    End If
                End If
                m_pIndexElement.AddElement(pElement)
                pDrawPoint.Y = pDrawPoint.Y - GetElementHeight(pElement, pDisplay) - dMarginOffset
                bAlternateBackground = Not bAlternateBackground
                pLastRowGroup = pElement
            Else
                ' A row that doesn't fit is remembered with its predecessor and drawn at the top
                ' of the next column group on the next pass.
                bHasCarriedRow = True
                vCarriedRowOID = vRowOID
                vCarriedPreviousRowOID = vPreviousRowOID
                ' If the break path above already stretched the previous row it is not stretched
                ' again, and the flag is cleared for the next column.
                If bMakeRowbackgroundsSameHeight = True Then
                    bMakeRowbackgroundsSameHeight = False
                Else
                    ' dProjSection already includes this row, so adding its height back gives the
                    ' gap left before it. Example: frame 5, used 4.7, previous row 0.2, row 0.4:
                    ' used becomes 5.1, and the previous row's backgrounds are set to (0.2 + 5 -
                    ' 5.1) + 0.4 = 0.5, which is 0.2 plus the 0.3 that was left.
                    Call MakeBackgroundsSameHeight(((GetElementHeight(pLastRowGroup, pDisplay) + dElementHeight) - dProjSection) + GetElementHeight(pElement, pDisplay), pLastRowGroup)
                End If

                'when adding a new section the projected start has to fit into the width or shift to the right
                '=====================================================
                dColWidth = dColWidth + GetElementWidth(pElement, pDisplay) + m_dRepeatSpacing
                ' A new column starts only while one more column width, after the columns and
                ' spacings so far, stays inside the frame. Example: frame 8, row width 2.5, spacing
                ' 0.2. After the first column 2.7 + 2.5 = 5.2 < 8, and after the second 5.4 + 2.5
                ' = 7.9 < 8. After the third 8.1 + 2.5 = 10.6 fails.
                If dColWidth + GetElementWidth(pElement, pDisplay) < dElementWidth Then
                    ' With repeating columns, a new column group starts at the frame top, moved
                    ' right by one row width plus the spacing, with a fresh title, the background
                    ' alternation reset and the used height cleared. Without repeating columns the
                    ' draw point stays where it is.
                    If m_bRepeatColumns = True Then
                        pDrawPoint.Y = pPtEnv.Y
                        pDrawPoint.X = pDrawPoint.X + GetElementWidth(pElement, pDisplay) + m_dRepeatSpacing
                        bTitleRequired = True
                        bAlternateBackground = False
                        dProjSection = 0
                    End If
                Else
                    ' Without frame expansion the index stops once the next column wouldn't fit;
                    ' with it, column groups keep going past the frame's right edge.
                    If m_bAllowFrameExpansion = False Then
                        Exit For
                    Else
                        If m_bRepeatColumns = True Then
                            pDrawPoint.Y = pPtEnv.Y
                            pDrawPoint.X = pDrawPoint.X + GetElementWidth(pElement, pDisplay) + m_dRepeatSpacing
                            bTitleRequired = True
                            bAlternateBackground = False
                            dProjSection = 0
                        End If
                    End If
                End If
            End If

            ' The previous-row values advance even when the row was carried, so the next break and
            ' repeat checks compare against it.
            bHasPreviousRow = True
            vPreviousRowOID = vRowOID
            lRowCount = lRowCount + 1
        Next a


        '=====================
        ' Move the Title Groups to the top of the drawing order
        '=====================
        colClearArray = New Collection
        ' Title groups are taken out and added back so they end last in the child list and draw
        ' above the row groups.
        For a = 0 To m_pIndexElement.ElementCount - 1
            pElement = m_pIndexElement.Element(a)
            pElementProperties = CType(pElement, IElementProperties)
            sCurrentName = pElementProperties.Name
            If sCurrentName = "TITLEGROUP" Then
                colClearArray.Add(pElement)
            End If
        Next

        For a = 1 To colClearArray.Count
            m_pIndexElement.DeleteElement(CType(colClearArray.Item(a), IElement))
        Next

        For a = 1 To colClearArray.Count
            m_pIndexElement.AddElement(CType(colClearArray.Item(a), IElement))
        Next

        colClearArray = Nothing

        If m_bDisplayLeftToRight = False Then
            For a = 0 To m_pIndexElement.ElementCount - 1
                pElement = m_pIndexElement.Element(a)
                ' Mirrors each group across the frame: the shift is frame width minus group width
                ' minus twice the group's offset from the frame's left edge. Example: frame 8 wide
                ' at x 0, groups 2.5 wide at x 0 and x 2.7 move by 5.5 and 0.1, landing at 5.5 and
                ' 2.8.
                Call MoveElementX(pElement, dElementWidth - GetElementWidth(pElement, pDisplay) - (2 * (pElement.Geometry.Envelope.XMin - pENV.XMin)))
            Next a
        End If

        'SHOW the New Index frame
        pFrameElement = CType(m_pIndexElement, IFrameElement)
        ' Draft mode is switched off on the index frame once listings are in place.
        pFrameElement.DraftMode = False

        General_Functions.UpdateStatusBar("", False, True, False)

        ' Forces a garbage collection, letting the runtime release COM wrappers created during the
        ' draw.
        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Reads the column widths stored on the element, not the member copies, and reports whether
    ''' their sum fits the frame width. Example: widths 1.5, 2 and 1 sum to 4.5, which fits a frame
    ''' 5 wide; with persistence on, the frame size and total width are then stored and the sizing
    ''' flag set.
    ''' </summary>
    Private Function CheckColumnSizing(ByRef IndexElement As IGroupElement, ByRef PersistValues As Boolean) As Boolean
        '==============================
        ' Check that page index width properties fill the row for all rows on a page
        ' dependent on the sum of all listing rows.
        '==============================
        Dim bReturn As Boolean = False
        Dim dTotalWidth As Double
        Dim x As Object

        If General_Functions.HasPageIndexProperties(IndexElement) = False Then
            Return False
        End If

        '=========================
        ' Initialze Page Index Properties to Public Variables.
        '=========================

        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim pPropertySet As IPropertySet
        Dim sListingColumnName As String
        Dim pColumnNames As IPropertySet
        Dim pColumnDefinitions As IPropertySet
        Dim pColumnDefinition As IPropertySet
        Dim pSelriNexProperties As IPropertySet
        Dim pPageIndexProperties As IPropertySet
        Dim pEnvelope As IEnvelope
        Dim vKey As Object
        Dim vValue As Object
        Dim dFrameWidth As Double
        Dim dFrameHeight As Double

        pElement = CType(IndexElement, IElement)
        pElementProperties = CType(pElement, IElementProperties)
        pPropertySet = pElementProperties.CustomProperty
        pSelriNexProperties = pPropertySet.GetProperty("SelriNexProperties")
        pPageIndexProperties = pSelriNexProperties.GetProperty("PageIndexProperties")
        pColumnNames = pPageIndexProperties.GetProperty("ColumnNames")
        pColumnDefinitions = pPageIndexProperties.GetProperty("ColumnsProperties")

        ' The frame size comes from the element's current geometry, so resizing the frame on the
        ' page can change the outcome.
        pEnvelope = pElement.Geometry.Envelope
        dFrameWidth = pEnvelope.Width
        dFrameHeight = pEnvelope.Height


        '============================
        ' Determine Drawable Columns on Each Page.
        '============================

        pColumnNames.GetAllProperties(vKey, vValue)

        dTotalWidth = 0
        ' Every name in ColumnNames must have an entry in ColumnsProperties with a ColumnWidth
        ' value.
        For x = 0 To pColumnNames.Count - 1
            sListingColumnName = vKey(x)
            pColumnDefinition = pColumnDefinitions.GetProperty(sListingColumnName)
            dTotalWidth = dTotalWidth + pColumnDefinition.GetProperty("ColumnWidth")
        Next x

        'dTotalWidth is sum of all listings columns
        'dFrameWidth is the width of the extent box.
        If dTotalWidth <= dFrameWidth Then
            bReturn = True

            If PersistValues = True Then
                m_dFrameWidth = dFrameWidth
                m_dFrameHeight = dFrameHeight
                m_dColumnGroupWidth = dTotalWidth
                m_bValidSizing = True
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Checks each column's expression in ColumnNames order and stops at the first invalid one. An
    ''' expression with no characters fails; for the feature layer source the evaluator verifies it
    ''' against the layer table, and for other sources any non-empty expression passes. It also
    ''' notes whether any expression uses the grid placeholders.
    ''' </summary>
    Private Function CheckColumnExpressions(ByRef IndexElement As IGroupElement, ByRef IndexLayerTable As ITable, ByRef lListingSource As Integer, ByRef PersistValues As Boolean) As Boolean
        '==============================
        ' Check that page index properties are set to valid values.
        ' Check expressions are valid
        '==============================

        Dim bValid As Boolean
        Dim bReturn As Boolean = False
        Dim x As Object
        Dim pColumnExpressions As Collection
        'Collection of Expression Strings

        If General_Functions.HasPageIndexProperties(IndexElement) = False Then
            Return False
        End If

        '=========================
        ' Initialze Page Index Properties to Public Variables.
        '=========================

        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim pPropertySet As IPropertySet
        Dim sListingColumnName As String
        Dim pColumnNames As IPropertySet
        Dim pColumnDefinitions As IPropertySet
        Dim pColumnDefinition As IPropertySet
        Dim pSelriNexProperties As IPropertySet
        Dim pPageIndexProperties As IPropertySet
        Dim vKey As Object
        Dim vValue As Object
        Dim sExpression As String
        Dim sGridReducedExpression As String
        Dim bHasGrid As Boolean

        pElement = CType(IndexElement, IElement)
        pElementProperties = CType(pElement, IElementProperties)
        pPropertySet = pElementProperties.CustomProperty
        pSelriNexProperties = pPropertySet.GetProperty("SelriNexProperties")
        pPageIndexProperties = pSelriNexProperties.GetProperty("PageIndexProperties")
        pColumnNames = pPageIndexProperties.GetProperty("ColumnNames")
        pColumnDefinitions = pPageIndexProperties.GetProperty("ColumnsProperties")

        '==========================
        ' Verify column names exist with matching field names
        '==========================
        pColumnNames.GetAllProperties(vKey, vValue)
        bValid = True
        bHasGrid = False
        pColumnExpressions = New Collection

        For x = 0 To pColumnNames.Count - 1
            sListingColumnName = vKey(x)
            pColumnDefinition = pColumnDefinitions.GetProperty(sListingColumnName)

            sExpression = pColumnDefinition.GetProperty("Expression")
            If VB.Len(sExpression) <= 0 Then
                bValid = False
            Else
                sGridReducedExpression = sExpression

                If lListingSource = 0 Then
                    'If value source is a local Table then it is possible to search the table.
                    bValid = m_pExpressionEvaluator.VerifyExpression(IndexLayerTable, sGridReducedExpression)
                Else
                    bValid = True
                End If

                'if $$COLUMN$$ or $$ROW$$ is in the string the listing uses the index grid
                If VB.InStr(1, sExpression, "$$ROW", vbTextCompare) > 0 Or VB.InStr(1, sExpression, "$$COLUMN", vbTextCompare) > 0 Then
                    ' The test ignores case and matches the prefixes "$$ROW" and "$$COLUMN", so
                    ' one such column is enough to switch DrawPage to per-cell indexing when the
                    ' frame has a visible index grid.
                    bHasGrid = True
                End If

            End If

            ' The expression is stored even when invalid; after an early exit the collection holds
            ' only the columns checked so far.
            pColumnExpressions.Add(sExpression, sListingColumnName)
            If bValid = False Then
                Exit For
            End If
        Next x

        bReturn = bValid

        ' With persistence on, the column names and expressions replace the member ones whether or
        ' not they passed.
        If PersistValues = True Then
            m_bValidColumnDefinitions = bValid
            m_bExpressionHasGrid = bHasGrid
            m_pColumnNames = pColumnNames
            m_pColumnExpressions = pColumnExpressions
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Resolves the data frame, series state, index grid, listing layer and column expressions.
    ''' Returns True only when the frame, layer, columns and column widths are all valid. With
    ''' PersistValues True the results are copied to the member fields; with False it only checks.
    ''' </summary>
    Private Function CheckElementProperties(ByRef IndexElement As IGroupElement, ByRef PersistValues As Boolean) As Boolean

        Dim a As Object
        Dim pComGraphicsLayer As ICompositeGraphicsLayer
        Dim pComLayer As ICompositeLayer
        Dim pPropertySet As IPropertySet
        Dim pMapFrame As IMapFrame
        Dim pDisplayTable As IDisplayTable
        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim pFeatureLayer As IFeatureLayer
        Dim pIndexTable As ITable
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pMapFrameMapGrids As IMapGrids
        Dim pMapGrid As IMapGrid
        Dim pSelriNexProperties As IPropertySet
        Dim pMapSeriesManager As FENDEVEXMapSeriesManager
        Dim pMxDocument As IMxDocument
        Dim pPageIndexProperties As IPropertySet
        Dim pApp As IApplication
        Dim pIndexGrid As IIndexGrid
        Dim pAnnoLayer As ILayer
        Dim pSeriesFrame As IMapFrame
        Dim sDataFrameName As String
        Dim sLayerName As String
        Dim lListingSource As Integer
        Dim lSelectionOption As Integer

        ' The function result starts False and stays so when the element has no page index
        ' properties.
        CheckElementProperties = False
        'Default bad condition

        If General_Functions.HasPageIndexProperties(IndexElement) = False Then
            Exit Function
        End If

        '=========================
        ' Variable initialization
        '=========================
        pApp = CreateObject("esriFramework.AppRef")

        pMxDocument = pApp.Document

        '=========================
        ' Initialze Page Index Properties to Public Variables.
        '=========================

        pElement = CType(IndexElement, IElement)
        pElementProperties = CType(pElement, IElementProperties)
        pPropertySet = pElementProperties.CustomProperty
        pSelriNexProperties = pPropertySet.GetProperty("SelriNexProperties")
        pPageIndexProperties = pSelriNexProperties.GetProperty("PageIndexProperties")
        sDataFrameName = pPageIndexProperties.GetProperty("DataFrameName")
        sLayerName = pPageIndexProperties.GetProperty("LayerName")
        lListingSource = pPageIndexProperties.GetProperty("ListingSource")
        lSelectionOption = pPageIndexProperties.GetProperty("SelectionOption")

        '=========================
        ' Check critical present data layout error conditions
        '=========================

        Dim bDataFrameConnection As Boolean
        Dim bIndexLayerConnection As Boolean
        Dim bValidColumns As Boolean
        Dim bValidSizing As Boolean
        Dim bCanDrawMapFrame As Boolean
        Dim bDataFrameHasGrid As Boolean
        Dim bValidMapSeriesFrame As Boolean
        Dim bGridFound As Boolean
        Dim bLayerFound As Boolean
        Dim bValid As Boolean

        bDataFrameConnection = False
        'Can Connect to a live updating Data Frame
        bDataFrameHasGrid = False
        bIndexLayerConnection = False
        'Can Connect to a live updating Layer
        bValidColumns = False
        bValidSizing = False
        bValid = False

        '=========================
        'Make sure Data Frame Connects. Check it's map series properties
        '=========================

        pSeriesFrame = General_Functions.FindDataFrame(pMxDocument, sDataFrameName)

        ' The frame is looked up in the document by its stored name; when nothing comes back every
        ' check that depends on it below stays False.
        If pSeriesFrame Is Nothing Then
            bValid = False
        Else
            pMapFrame = pSeriesFrame
            bValid = True
        End If


        If bValid = True Then
            bDataFrameConnection = True
        End If

        '=========================
        'Check Series Frame
        '=========================
        bValidMapSeriesFrame = False

        ' The frame counts as a series frame only when the manager both recognizes it and reports
        ' that it can draw pages; DrawPage uses this only to allow page-only indexing.
        If bValid = True Then
            pMapSeriesManager = New FENDEVEXMapSeriesManager
            If pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                If pMapSeriesManager.CanDrawPages(pMapFrame) = True Then
                    bValidMapSeriesFrame = True
                End If
            End If
        End If

        '=========================
        'Make sure Data Frame Has Grid
        '=========================
        pMapFrameMapGrids = CType(pMapFrame, IMapGrids)

        bGridFound = False

        If bValid = True Then
            ' Only a visible index grid counts; the first one found is used and any other map
            ' grids are ignored.
            If pMapFrameMapGrids.MapGridCount > 0 Then
                For a = 0 To pMapFrameMapGrids.MapGridCount - 1
                    pMapGrid = pMapFrameMapGrids.MapGrid(a)
                    If TypeOf pMapGrid Is IIndexGrid Then
                        pIndexGrid = CType(pMapGrid, IIndexGrid)
                        If pIndexGrid.Visible = True Then
                            bGridFound = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        If bGridFound = True Then
            bDataFrameHasGrid = True
        End If

        '=========================
        ' Make Sure Index Layer Connects.
        '=========================
        bLayerFound = False

        If bDataFrameConnection = True Then
            ' Listing source 0 is a feature layer, 1 an annotation layer, 2 the basic graphics
            ' layer ("<Default>") or a graphics sub-layer found by name.
            Select Case lListingSource
                Case 0
                    'Datasource
                    pLayer = General_Functions.FindFeatureLayer(sLayerName, (pSeriesFrame.Map))
                    ' The feature layer source needs a feature layer of that name; its display
                    ' table, which includes any joins, is kept for the expression checks.
                    If TypeOf pLayer Is IFeatureLayer Then
                        bLayerFound = True
                        pFeatureLayer = CType(pLayer, IFeatureLayer)
                        pDisplayTable = CType(pFeatureLayer, IDisplayTable)
                        pIndexTable = pDisplayTable.DisplayTable
                    End If
                Case 1
                    'Annotation
                    pLayer = General_Functions.FindFeatureLayer(sLayerName, (pSeriesFrame.Map))
                    ' Annotation may be a coverage annotation layer or a geodatabase annotation
                    ' layer reached as an FDO graphics layer.
                    If TypeOf pLayer Is ICoverageAnnotationLayer Or TypeOf pLayer Is IFDOGraphicsLayer Then
                        pAnnoLayer = pLayer
                        bLayerFound = True
                    End If

                Case 2
                    'Graphics layers
                    pMap = pSeriesFrame.Map
                    pComGraphicsLayer = CType(pMap.BasicGraphicsLayer, ICompositeGraphicsLayer)
                    pComLayer = CType(pComGraphicsLayer, ICompositeLayer)
                    ' "<Default>" is accepted without searching; any other name must match one of
                    ' the sub-layers of the basic graphics layer.
                    bLayerFound = (sLayerName = "<Default>")
                    For a = 0 To pComLayer.Count - 1
                        If pComLayer.Layer(a).Name = sLayerName Then
                            bLayerFound = True
                        End If
                    Next a

            End Select
        End If

        If bLayerFound = True Then
            bIndexLayerConnection = True
        End If

        '=========================
        'Make Sure Series Properties Connect name as well as fields.
        '=========================
        If bIndexLayerConnection = True Then
            ' Only the feature layer source passes a table, since the other sources have no table
            ' to check field names against.
            If lListingSource = 0 Then
                bValidColumns = CheckColumnExpressions(IndexElement, pIndexTable, lListingSource, PersistValues)
            Else
                bValidColumns = CheckColumnExpressions(IndexElement, Nothing, lListingSource, PersistValues)
            End If
        End If

        ' Sizing is checked even when earlier checks failed, so its flag reflects the widths on
        ' their own.
        bValidSizing = CheckColumnSizing(IndexElement, PersistValues)

        ' The grid and series frame checks don't enter this result; they only shape how DrawPage
        ' indexes.
        bCanDrawMapFrame = bDataFrameConnection And bIndexLayerConnection And bValidColumns And bValidSizing

        CheckElementProperties = bCanDrawMapFrame


        If PersistValues = True Then
            '=========================
            'Make Data Available publicly that is being searched
            '=========================
            m_bValidDataFrame = bDataFrameConnection
            m_bDataFrameHasGrid = bDataFrameHasGrid
            m_bValidLayer = bIndexLayerConnection
            m_bValidColumnDefinitions = bValidColumns
            m_bValidSizing = bValidSizing
            m_bValidMapSeriesFrame = bValidMapSeriesFrame

            If bDataFrameConnection = True Then
                '=========================
                'Make Accessible
                '=========================
                m_pDataFrame = pSeriesFrame
                ' For annotation and graphics sources pFeatureLayer is Nothing here, so
                ' m_pIndexLayer is cleared.
                m_pIndexLayer = pFeatureLayer
                m_pIndexLayerTable = pIndexTable
            End If

            If bDataFrameHasGrid = True Then
                m_pIndexGrid = pIndexGrid
            End If

            If bIndexLayerConnection = True Then
                Select Case lListingSource
                    ' The graphics source needs nothing beyond the layer name already held, so it
                    ' jumps to the end.
                    Case 2
                        GoTo FinishOff

                    Case 0
                        '=========================
                        'Make Accessible
                        '=========================
                        m_pIndexLayer = pFeatureLayer
                        m_pIndexLayerTable = pIndexTable
                    Case 1
                        '=========================
                        'Make Accessible
                        '=========================
                        m_pAnnotationLayer = pAnnoLayer
                End Select
            End If
        End If

FinishOff:
    End Function

    Private Function GetDataFrames(ByRef PageLayout As IPageLayout) As Collection
        'Get all dataframes on the page layout, including those in groups

        Dim a As Object
        Dim pColl As Collection
        Dim pElement2 As IElement
        Dim pElement As IElement
        Dim pEnumElement As IEnumElement
        Dim pMapFrame As IMapFrame
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pGroupElement As IGroupElement

        pColl = New Collection
        pGraphicsContainer = CType(PageLayout, IGraphicsContainer)
        pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next

        Do Until pElement Is Nothing
            If TypeOf pElement Is IMapFrame Then
                pMapFrame = CType(pElement, IMapFrame)
                pColl.Add(pMapFrame)
            ElseIf TypeOf pElement Is IEnumElement Then
                pEnumElement = CType(pElement, IEnumElement)
                pEnumElement.Reset()
                pElement2 = pEnumElement.Next
                Do Until pElement2 Is Nothing
                    If TypeOf pElement2 Is IMapFrame Then
                        pMapFrame = CType(pElement2, IMapFrame)
                        pColl.Add(pMapFrame)
                    End If
                    pElement2 = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is IGroupElement Then
                pGroupElement = CType(pElement, IGroupElement)
                For a = 0 To pGroupElement.ElementCount - 1
                    pElement2 = pGroupElement.Element(a)
                    If TypeOf pElement2 Is IMapFrame Then
                        pMapFrame = CType(pElement2, IMapFrame)
                        pColl.Add(pMapFrame)
                    End If
                Next a
            End If
            pElement = pGraphicsContainer.Next
        Loop

        Return pColl

    End Function

    ''' <summary>
    ''' Creates the temporary listings table in the default scratch workspace: an OID field plus one
    ''' text field of length 255 per column name, in key order. A table left with the same name by
    ''' an earlier draw is deleted first so CreateTable can reuse the name.
    ''' </summary>
    Private Function MakeIndexTempTable() As ITable

        Dim a As Integer
        Dim pTmpTable As ITable
        Dim pScratchDataSet As IDataset
        Dim pScratchDataSetEnum As IEnumDataset
        Dim pFeatureWorkSpace As IFeatureWorkspace
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pScratchWorkspaceFactory As IScratchWorkspaceFactory2
        Dim pWorkspace As IWorkspace
        Dim pUID As IUID

        pScratchWorkspaceFactory = New ScratchWorkspaceFactory
        ' The default scratch workspace is a throwaway workspace, so the table never touches the
        ' user's data.
        pWorkspace = pScratchWorkspaceFactory.DefaultScratchWorkspace

        'Add fields to a table definition
        pFields = New Fields
        pFieldsEdit = CType(pFields, IFieldsEdit)
        Dim vKey As Object
        Dim vValue As Object

        m_pColumnNames.GetAllProperties(vKey, vValue)

        ' One extra slot holds the OID field at index 0; column fields fill index 1 onward.
        ' Example: three column names give four fields.
        pFieldsEdit.FieldCount = m_pColumnNames.Count + 1

        'Create OID field
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Name = "OID"
            .Type = esriFieldType.esriFieldTypeOID
        End With
        pFieldsEdit.Field(0) = pField

        For a = 0 To m_pColumnNames.Count - 1

            pField = New Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Length = 255
                .Name = vKey(a)
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(a + 1) = pField

        Next a

        ' Only table datasets are scanned, and the loop stops at the first table with the listing
        ' table's name.
        pScratchDataSetEnum = pWorkspace.Datasets(esriDatasetType.esriDTTable)
        pScratchDataSet = pScratchDataSetEnum.Next

        Do Until pScratchDataSet Is Nothing

            If pScratchDataSet.Name = "LorvoNiaTmp" Then
                pScratchDataSet.Delete()
                Exit Do
            End If

            pScratchDataSet = pScratchDataSetEnum.Next

        Loop


        'Create CLSID for ObjectClass
        pUID = New UID
        ' The esriGeoDatabase.Object class ID creates a plain object table rather than a feature
        ' class.
        pUID.Value = "esriGeoDatabase.Object"

        'Use IFeatureWorkspace to create the table.
        pFeatureWorkSpace = CType(pWorkspace, IFeatureWorkspace)

        pTmpTable = pFeatureWorkSpace.CreateTable("LorvoNiaTmp", pFields, pUID, Nothing, "")

        Return pTmpTable

    End Function

    ''' <summary>
    ''' Builds one cell: a background rectangle named COLUMNBACKGROUND and a text element named
    ''' COLUMNTEXT, grouped as COLUMNELEMENT, with the rectangle's top-left at UpperLeft. Settings
    ''' are read from the column's property set on every call. RowText is ByRef, so the marker
    ''' removal below also changes the caller's variable.
    ''' </summary>
    Private Function MakeRowElement(ByRef RowText As String, ByRef pColumnProperties As IPropertySet, ByRef UseAlternateBackground As Boolean, ByRef UpperLeft As IPoint, ByRef Display As IDisplay, ByRef IsTitle As Boolean, ByRef IsBreak As Boolean) As IElement

        Dim bAlternateBackground As Boolean
        Dim bBreakColumn As Boolean
        Dim bBreakHeading As Boolean
        Dim bColorBackground As Boolean
        Dim bShowMissingLetters As Boolean
        Dim bDisplayTitle As Boolean
        Dim dRectY As Double
        Dim dBreakSpacing As Double
        Dim dWidth As Double
        Dim dMarginBottom As Double
        Dim dMarginLeft As Double
        Dim dMarginRight As Double
        Dim dMarginTop As Double
        Dim dTextWidth As Double
        Dim dUnitsHeight As Double
        Dim dTextExtentWidth As Double
        Dim sExpression As String
        Dim pAlternateBackgroundSymbol As ISymbol
        Dim pBackgroundSymbol As ISymbol
        Dim pBreakFontSymbol As ISymbol
        Dim pColumnFontSymbol As ISymbol
        Dim pTextPosition As IPoint
        Dim pTextElement As ITextElement
        Dim pBackgroundElement As IElement
        Dim pPlaceElement As IElement
        Dim pRowRectangleElement As IFillShapeElement
        Dim pRowGroupElement As IGroupElement
        Dim pRowElement As IElement
        Dim pStartingEnvelope As IEnvelope
        Dim pTransform As ITransform2D
        Dim sAlignment As String
        Dim pElementProperties As IElementProperties
        Dim pMainFontSymbol As ISimpleTextSymbol
        Dim sTitleText As String
        Dim pTitleFontSymbol As ISymbol
        Dim sTitleAlignment As String
        Dim pTitleBackgroundSymbol As ISymbol

        sExpression = pColumnProperties.GetProperty("Expression")
        pColumnFontSymbol = pColumnProperties.GetProperty("ColumnFontSymbol")
        bColorBackground = pColumnProperties.GetProperty("ColorBackground")
        pBackgroundSymbol = pColumnProperties.GetProperty("BackgroundSymbol")
        bAlternateBackground = pColumnProperties.GetProperty("AlternateBackground")
        pAlternateBackgroundSymbol = pColumnProperties.GetProperty("AlternateBackgroundSymbol")
        dWidth = pColumnProperties.GetProperty("ColumnWidth")
        dMarginTop = pColumnProperties.GetProperty("MarginTop")
        dMarginBottom = pColumnProperties.GetProperty("MarginBottom")
        dMarginLeft = pColumnProperties.GetProperty("MarginLeft")
        dMarginRight = pColumnProperties.GetProperty("MarginRight")
        sAlignment = pColumnProperties.GetProperty("Alignment")
        bBreakColumn = pColumnProperties.GetProperty("BreakColumn")
        bBreakHeading = pColumnProperties.GetProperty("BreakHeading")
        bShowMissingLetters = pColumnProperties.GetProperty("ShowMissingLetters")
        dBreakSpacing = pColumnProperties.GetProperty("BreakSpacing")
        pBreakFontSymbol = pColumnProperties.GetProperty("BreakFontSymbol")
        sTitleText = pColumnProperties.GetProperty("Title")
        bDisplayTitle = pColumnProperties.GetProperty("ShowTitle")
        pTitleFontSymbol = pColumnProperties.GetProperty("TitleFontSymbol")
        pTitleBackgroundSymbol = pColumnProperties.GetProperty("TitleBackgroundSymbol")
        sTitleAlignment = pColumnProperties.GetProperty("TitleAlignment")

        'remove the combined listing marker ($$LASTCOMBINE) before drawing.
        RowText = Replace(RowText, "$$LASTCOMBINE", "")

        ' The text area is the column width minus the left and right margins; for example width 2
        ' with margins of 0.1 each leaves 1.8 for SplitText.
        dTextWidth = dWidth - dMarginLeft - dMarginRight

        pTextElement = New TextElement

        ' Titles use the title font and title alignment, break rows the break font, and listings
        ' the column font; break rows keep the column's alignment.
        If IsTitle = True Then
            pMainFontSymbol = pTitleFontSymbol
            sAlignment = sTitleAlignment
        ElseIf IsBreak = True Then
            pMainFontSymbol = pBreakFontSymbol
        Else
            pMainFontSymbol = pColumnFontSymbol
        End If

        ' Center vertical alignment lets the anchor point set below sit at the middle of the text
        ' block.
        pMainFontSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter

        Select Case sAlignment
            Case "Left"
                pMainFontSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            Case "Right"
                pMainFontSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHARight
            Case "Center"
                pMainFontSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
            Case "Justify"
                pMainFontSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHAFull
        End Select

        'symbol has to be set prior to calling SplitText Method.
        pTextElement.Symbol = pMainFontSymbol

        ' Break rows without BreakHeading show a single space, giving a band one text line high
        ' with no visible letter.
        If IsBreak = True And bBreakHeading = False Then
            pTextElement.Text = SplitText(" ", dTextWidth, pMainFontSymbol, Display)
        Else
            pTextElement.Text = SplitText(RowText, dTextWidth, pMainFontSymbol, Display)
        End If

        pTextElement.ScaleText = False
        pPlaceElement = CType(pTextElement, IElement)

        Call GetTextSize(pTextElement, dTextExtentWidth, dUnitsHeight, Display)

        ' A break row with a heading gets BreakSpacing added above its text, unless its text is a
        ' single space, as MakeBreakGroup produces for digits and empty values.
        If IsBreak = True And bBreakHeading = True Then
            If RowText <> " " Then
                dRectY = dUnitsHeight + dMarginTop + dMarginBottom + dBreakSpacing
            Else
                dRectY = dUnitsHeight + dMarginTop + dMarginBottom
            End If
        Else
            dRectY = dUnitsHeight + dMarginTop + dMarginBottom
        End If

        pRowRectangleElement = New RectangleElement

        ' Titles always use the title background; other cells use the alternate symbol only when
        ' the row asks for it and the column allows it, and columns without a background color use
        ' the null symbol.
        If IsTitle = True Then
            pRowRectangleElement.Symbol = CType(pTitleBackgroundSymbol, IFillSymbol)
        ElseIf bColorBackground = True Then
            If UseAlternateBackground = True And bAlternateBackground = True Then
                pRowRectangleElement.Symbol = CType(pAlternateBackgroundSymbol, IFillSymbol)
            Else
                pRowRectangleElement.Symbol = CType(pBackgroundSymbol, IFillSymbol)
            End If
        Else
            pRowRectangleElement.Symbol = CType(m_pNullBackgroundSymbol, IFillSymbol)
        End If

        pBackgroundElement = CType(pRowRectangleElement, IElement)

        pStartingEnvelope = New EnvelopeClass
        ' The rectangle is built at the origin and moved so its top edge lies on UpperLeft.Y and
        ' it extends dRectY downward. Example: text 0.2 high with top and bottom margins of 0.05
        ' gives a rectangle 0.3 tall.
        pStartingEnvelope.PutCoords(0, 0, dWidth, dRectY)

        pTransform = pStartingEnvelope
        pTransform.Move(UpperLeft.X, UpperLeft.Y - dRectY)
        pBackgroundElement.Geometry = pStartingEnvelope

        pTextPosition = New PointClass

        ' Right-aligned text anchors at the right margin, centered text at the middle of the text
        ' area, and everything else at the left margin. Example: width 2, margins 0.1, centered
        ' text anchors at X + 0.1 + 0.9.
        If sAlignment = "Right" Then
            pTextPosition.X = UpperLeft.X + dWidth - dMarginRight
        ElseIf sAlignment = "Center" Then
            pTextPosition.X = UpperLeft.X + dMarginLeft + dTextWidth / 2
        Else
            pTextPosition.X = UpperLeft.X + dMarginLeft
        End If

        ' The text's center line sits the top margin plus half the text height below the top; with
        ' the example above that is 0.05 + 0.1 = 0.15, the middle of the 0.3 rectangle. Break
        ' headings move down by BreakSpacing.
        If IsBreak = True And bBreakHeading = True Then
            'expanded to allow room for a space
            pTextPosition.Y = UpperLeft.Y - dMarginTop - dUnitsHeight / 2 - dBreakSpacing
        Else
            pTextPosition.Y = UpperLeft.Y - dMarginTop - dUnitsHeight / 2
        End If

        pPlaceElement.Geometry = pTextPosition

        pRowGroupElement = New GroupElement

        pElementProperties = CType(pBackgroundElement, IElementProperties)
        pElementProperties.Name = "COLUMNBACKGROUND"
        pElementProperties = CType(pPlaceElement, IElementProperties)
        pElementProperties.Name = "COLUMNTEXT"


        'Give a name to the IElements so that the group name is consistant.
        pRowGroupElement.AddElement(pBackgroundElement)
        ' Background is added before text, so the text draws over the fill;
        ' MakeBackgroundsSameHeight finds the background by name and ClearRepeatingText finds the
        ' text by type.
        pRowGroupElement.AddElement(pPlaceElement)

        pRowElement = CType(pRowGroupElement, IElement)
        pElementProperties = CType(pRowElement, IElementProperties)
        pElementProperties.Name = "COLUMNELEMENT"

        MakeRowElement = pRowElement

    End Function

    ''' <summary>
    ''' Measures a text element with its symbol on the given display and treats the result as
    ''' points, converting it to page units: unchanged for points, divided by 72 and multiplied by
    ''' 2.54 for centimeters, and divided by 72 for any other unit. Example: 36 points gives 0.5 in
    ''' inches or 1.27 in centimeters.
    ''' </summary>
    Private Sub GetTextSize(ByVal pTextElement As ITextElement, ByRef dWidth As Double, ByRef dHeight As Double, ByRef Display As IDisplay)
        'Copied from ArcMap 9.1 Help on Working With Components:
        'How To: Center text vertically and return text size
        'This function returns the width and height of a text element in page units
        'by querying the element's symbol.
        'Start drawing.
        Display.StartDrawing(Display.hDC, CShort(esriScreenCache.esriNoScreenCache))
        Dim dblWidthTmp As Double, dblHeightTmp As Double
        ' The symbol measures on the display's device context, which is in use between
        ' StartDrawing and FinishDrawing.
        pTextElement.Symbol.GetTextSize(Display.hDC, Display.DisplayTransformation, pTextElement.Text, dblWidthTmp, dblHeightTmp)
        'Finish drawing.
        Display.FinishDrawing()

        If m_pPageUnits = esriUnits.esriPoints Then
            dWidth = dblWidthTmp
            dHeight = dblHeightTmp
        ElseIf m_pPageUnits = esriUnits.esriCentimeters Then
            dWidth = dblWidthTmp / 72.0# * 2.54
            dHeight = dblHeightTmp / 72.0# * 2.54
        Else
            dWidth = dblWidthTmp / 72.0#
            dHeight = dblHeightTmp / 72.0#
        End If

    End Sub

    ''' <summary>
    ''' QueryBounds gives the element's extent as drawn on the display, symbols included; all layout
    ''' arithmetic in DrawPage uses these heights and widths.
    ''' </summary>
    Private Function GetElementHeight(ByRef pElement As IElement, ByRef Display As IDisplay) As Object
        'Returns the height of the element bounds in page units.

        Dim bound As IEnvelope = New Envelope
        pElement.QueryBounds(Display, bound)
        GetElementHeight = bound.Height

    End Function

    Private Function GetElementWidth(ByRef pElement As IElement, ByRef Display As IDisplay) As Object
        'Returns the width of the element bounds in page units.

        Dim bound As IEnvelope = New Envelope
        pElement.QueryBounds(Display, bound)
        GetElementWidth = bound.Width

    End Function

    ''' <summary>
    ''' Fits text to a column width by inserting line breaks, and fills $$DOTS with a dot leader;
    ''' $$NEWLINE becomes a line break first. Text wider than the column is rebuilt character by
    ''' character, measuring each new prefix, and at an overflow the line breaks at a space, moves
    ''' the current word down, or hyphenates. Narrower text with $$DOTS gets as many dots as fit.
    ''' Tagged text is measured without its formatting tags.
    ''' </summary>
    Private Function SplitText(ByRef sExpression As String, ByRef dWidth As Double, ByRef pSymbol As ISymbol, ByRef pDisplay As IDisplay) As String
        'This version now supports both tags type labels or non tag type text.

        Dim bSplit As Boolean
        Dim bHasMoreText As Boolean
        Dim bFirstChar As Boolean
        Dim bHasTag As Boolean
        Dim bWordStarted As Boolean
        Dim bNewLine As Boolean
        Dim bMeasure As Boolean
        Dim dValue As Double
        Dim dHeight As Double
        Dim vCurrentPosition As Object
        Dim vLastPosition As Object
        Dim pSimpleTextSymbol As ISimpleTextSymbol
        Dim pTextDrawSupport As ITextDrawSupport
        Dim pTextElement As ITextElement
        Dim vPosition As Object
        Dim sCurrentChar As String
        Dim sSpaceElement As String
        Dim sOriginalString As String
        Dim sCurrentElement As String
        Dim sLabelString As String
        Dim vStrippedText As String
        Dim sNewString As String
        Dim lPtBefore As Object
        Dim vWordLength As Object
        Dim vLength As Object

        bHasTag = HasTags(sExpression)
        sExpression = Replace(sExpression, "$$NEWLINE", vbCrLf)

        'dot calc only gets used if dots are used.
        sOriginalString = sExpression

        ' The $$DOTS position is read before the marker is removed; later steps need to know
        ' whether it was present and whether it stood at the very end.
        lPtBefore = InStr(1, sExpression, "$$DOTS", vbTextCompare)
        If lPtBefore > 0 Then
            bSplit = True
        Else
            bSplit = False
        End If

        sExpression = Replace(sExpression, "$$DOTS", "")

        ' True only when $$DOTS ended the text. Example: "Main St$$DOTS" finds it at 8 and leaves
        ' 7 characters, and 7 equals 8 - 1. Without $$DOTS the position is 0, and no length equals
        ' -1.
        If Len(sExpression) = lPtBefore - 1 Then
            bHasMoreText = True
        Else
            bHasMoreText = False
        End If

        'create a text element to measure the line length of.
        pTextElement = New TextElement
        pSimpleTextSymbol = CType(pSymbol, ISimpleTextSymbol)
        pTextDrawSupport = pTextElement.Symbol

        ' GetDrawText splits tagged text into its visible text and a position array, which later
        ' decides which characters are measured.
        If bHasTag = True Then
            Call pTextDrawSupport.GetDrawText(sExpression, vStrippedText, vPosition)
        End If

        'If the stripped text still has tags then treat the text as having no tags
        If HasTags(vStrippedText) = True Then
            ' If tags remain after stripping, the text is measured as plain text with the tags in
            ' it.
            bHasTag = False
        End If


        pTextElement.Symbol = pSimpleTextSymbol

        If bHasTag = True Then
            pTextElement.Text = vStrippedText
        Else
            pTextElement.Text = sExpression
        End If

        pTextElement.ScaleText = False
        ' dValue is the full text width, compared with the column width to choose one of the three
        ' paths below.
        Call GetTextSize(pTextElement, dValue, dHeight, pDisplay)
        'dWidth is the set width of the box
        If dValue > dWidth Then
            '===================================================
            ' Split the text into lines that fit the column width
            '===================================================
            vLength = Len(sExpression)
            sLabelString = ""
            bFirstChar = True
            bNewLine = True
            bWordStarted = False
            bMeasure = True
            vCurrentPosition = 1

            ' Walks the text one character at a time, building sLabelString as the result;
            ' vWordLength counts characters of the current word after a space.
            Do While vCurrentPosition <= vLength
                sCurrentChar = Mid(sExpression, CInt(vCurrentPosition), 1)
                ' Existing line breaks are kept and start a new line; the character is then
                ' treated as a space so it is skipped as leading whitespace.
                If sCurrentChar = vbCr Or sCurrentChar = vbLf Then
                    sLabelString = sLabelString & sCurrentChar
                    bNewLine = True
                    bWordStarted = False
                    sCurrentChar = " "
                End If

                ' Spaces at the start of a line are dropped.
                If bNewLine And StrComp(sCurrentChar, " ", vbTextCompare) = 0 Then
                    'skip spaces at the start of a line
                Else
                    If StrComp(sCurrentChar, " ", vbTextCompare) = 0 Then
                        vWordLength = 0
                        bWordStarted = True
                    ElseIf bWordStarted Then
                        vWordLength = vWordLength + 1
                    End If

                    sNewString = sLabelString & sCurrentChar

                    ' With tags, only characters whose index is in the position array are
                    ' measured, and the prefix is stripped of tags first; other characters are
                    ' appended without measuring.
                    If bHasTag Then
                        bMeasure = IsInArray(vPosition, vCurrentPosition - 1)
                        If bMeasure Then
                            Call pTextDrawSupport.GetDrawText(sNewString, vStrippedText, vLastPosition)
                            If HasTags(vStrippedText) Then
                                vStrippedText = StripTags(vStrippedText)
                            End If
                            sNewString = vStrippedText
                        End If
                    Else
                        bMeasure = True
                    End If

                    If bMeasure Then
                        pTextElement.Text = sNewString
                        Call GetTextSize(pTextElement, dValue, dHeight, pDisplay)
                        If dValue > dWidth Then
                            ' A first character that is already wider than the column can't be
                            ' split, so an error is raised; it propagates out of DrawPage to the
                            ' RefreshIndex dialog.
                            If bFirstChar Then
                                Err.Raise(vbObjectError + 513, "MLCSeriesIndexManager.SplitText", "Column width is set too narrow for selected Font!")
                            End If
                            ' An overflowing space becomes a line break. Inside a word that
                            ' followed a space, the space before the word becomes the break: "big
                            ' ca" plus "t" with word length 3 gives "big", a break, then "cat".
                            ' Otherwise the last character moves down behind a hyphen: "abcde"
                            ' plus "f" gives "abcd-", a break, then "ef".
                            If StrComp(sCurrentChar, " ", vbTextCompare) = 0 Then
                                sLabelString = sLabelString & vbCrLf
                                bNewLine = True
                                bWordStarted = False
                                vWordLength = 0
                            ElseIf bWordStarted Then
                                'move the current word to the next line
                                sLabelString = Left(sLabelString, Len(sLabelString) - vWordLength) & vbCrLf & Right(sLabelString, vWordLength - 1) & sCurrentChar
                                vWordLength = 0
                                bNewLine = False
                                bWordStarted = False
                            Else
                                'hyphenate a word longer than the column
                                sLabelString = Left(sLabelString, Len(sLabelString) - 1) & "-" & vbCrLf & Right(sLabelString, 1) & sCurrentChar
                                bNewLine = False
                                bWordStarted = False
                                vWordLength = 0
                            End If
                        Else
                            ' The character fits, so it joins the current line.
                            sLabelString = sLabelString & sCurrentChar
                            bNewLine = False
                        End If
                    Else
                        sLabelString = sLabelString & sCurrentChar
                        bNewLine = False
                    End If
                End If

                vCurrentPosition = vCurrentPosition + 1
                bFirstChar = False
                If vCurrentPosition <= 0 Then
                    Err.Raise(vbObjectError + 513, "MLCSeriesIndexManager.SplitText", "Column width is set too narrow for selected Font!")
                End If
            Loop

            ' With $$DOTS at the end of wrapped text, dots are added to the last line until it no
            ' longer fits, and the surplus is trimmed.
            If bSplit And bHasMoreText Then
                'fill the rest of the last line with dots
                If bHasTag Then
                    Call pTextDrawSupport.GetDrawText(sLabelString, vStrippedText, vLastPosition)
                    pTextElement.Text = vStrippedText
                Else
                    pTextElement.Text = sLabelString
                End If
                pTextElement.ScaleText = False
                Call GetTextSize(pTextElement, dValue, dHeight, pDisplay)
                sSpaceElement = "."
                Do While dValue <= dWidth
                    sCurrentElement = sLabelString & sSpaceElement
                    If bHasTag Then
                        Call pTextDrawSupport.GetDrawText(sCurrentElement, vStrippedText, vLastPosition)
                        pTextElement.Text = vStrippedText
                    Else
                        pTextElement.Text = sCurrentElement
                    End If
                    pTextElement.ScaleText = False
                    Call GetTextSize(pTextElement, dValue, dHeight, pDisplay)
                    sSpaceElement = sSpaceElement & "."
                Loop
                ' The loop overshoots by one dot and the counter grows once more, so two are
                ' removed. Example: if five dots fit and six don't, the counter ends at seven and
                ' is cut to five.
                sSpaceElement = Left(sSpaceElement, Len(sSpaceElement) - 2)
                sLabelString = sLabelString & sSpaceElement
            End If

        ElseIf dValue < dWidth Then

            ' Narrow text with $$DOTS gets the dot run in place of the marker wherever it stands,
            ' so text after it is pushed right; for example "Main St$$DOTS12" becomes "Main St"
            ' then dots then "12". The loop runs at least once because dValue is below the width
            ' here.
            If bSplit = True Then
                'insert periods until the string width is covered.
                sSpaceElement = "."
                Do While dValue <= dWidth

                    'dotted line segment
                    sCurrentElement = Replace(sOriginalString, "$$DOTS", sSpaceElement)
                    If bHasTag = True Then
                        Call pTextDrawSupport.GetDrawText(sCurrentElement, vStrippedText, vLastPosition)
                        pTextElement.Text = vStrippedText
                    Else
                        pTextElement.Text = sCurrentElement
                    End If
                    pTextElement.ScaleText = False
                    Call GetTextSize(pTextElement, dValue, dHeight, pDisplay)
                    sSpaceElement = sSpaceElement & "."
                Loop

                sSpaceElement = Left(sSpaceElement, Len(sSpaceElement) - 2)
                ' Same trim as above: the final run is the longest one measured that still fit.
                sLabelString = Replace(sOriginalString, "$$DOTS", sSpaceElement)
            Else
                'No split needed for the text.
                sLabelString = sExpression
            End If

        Else
            ' Text exactly as wide as the column is returned unchanged, with $$DOTS removed.
            sLabelString = sExpression
        End If

        'end of check
        If bHasTag = True Then
            ' For tagged text whose visible part ends with a line feed once trailing spaces are
            ' trimmed, everything from the last CR LF on is cut, so no empty last line is drawn.
            Call pTextDrawSupport.GetDrawText(sLabelString, vStrippedText, vLastPosition)
            vStrippedText = RTrim(vStrippedText)
            If Len(vStrippedText) > 0 Then
                If Asc(Right(vStrippedText, 1)) = 10 Then
                    sLabelString = Left(sLabelString, InStrRev(sLabelString, vbCrLf, -1, vbBinaryCompare) - 1)
                End If
            End If
        End If

        SplitText = sLabelString

    End Function

    ''' <summary>
    ''' Builds the title row: one cell per display column, left to right, showing the column title
    ''' when ShowTitle is set and a space otherwise so all columns keep their width. Cells are given
    ''' one height and, for right-to-left display, mirrored within the row. The group is named
    ''' TITLEGROUP so later draws can find and remove it.
    ''' </summary>
    Private Function MakeTitleGroup(ByRef pUpperLeft As IPoint, ByRef pDisplay As IDisplay) As IElement

        Dim dXShift As Object
        Dim a As Object
        Dim pPointClone As IClone
        Dim pColumnProperties As IPropertySet
        Dim pPoint As IPoint
        Dim pRowElement As IElement
        Dim pProperties As IElementProperties
        Dim pGroupElement As IGroupElement
        Dim sTitle As String
        Dim vKey As Object
        Dim vValue As Object
        Dim dElementHeight As Object
        Dim dHeight As Object

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)

        pGroupElement = New GroupElement
        dXShift = 0

        pPointClone = CType(pUpperLeft, IClone)

        pPoint = CType(pPointClone.Clone, IPoint)

        For a = 0 To m_pColumnDisplayOrder.Count - 1

            pColumnProperties = m_pColumnsProperties.GetProperty(vKey(a))

            If pColumnProperties.GetProperty("ShowTitle") Then
                sTitle = pColumnProperties.GetProperty("Title")
                ' A blank title becomes a space so the cell still has text to measure.
                If sTitle = "" Then
                    sTitle = " "
                End If
            Else
                sTitle = " "
            End If

            pRowElement = MakeRowElement(sTitle, pColumnProperties, False, pPoint, pDisplay, True, False)

            ' The next cell starts at this cell's drawn width, so column widths, not text length,
            ' set the layout.
            pPoint.X = pPoint.X + GetElementWidth(pRowElement, pDisplay)
            pGroupElement.AddElement(pRowElement)

        Next a

        'Make all column backgrounds the height of the tallest one.
        dHeight = 0
        ' All backgrounds take the tallest cell's height, so a wrapped title in one column
        ' stretches the whole row. Example: cells 0.3, 0.5 and 0.3 high all become 0.5.
        For a = 0 To pGroupElement.ElementCount - 1
            pRowElement = pGroupElement.Element(a)
            dElementHeight = GetElementHeight(pRowElement, pDisplay)
            If dElementHeight > dHeight Then
                dHeight = dElementHeight
            End If
        Next

        MakeBackgroundsSameHeight(dHeight, pGroupElement)

        If m_bDisplayLeftToRight = False Then
            dXShift = GetElementWidth(pGroupElement, pDisplay)
            For a = 0 To pGroupElement.ElementCount - 1
                pRowElement = pGroupElement.Element(a)
                ' Same mirroring as in MakeRowGroup, relative to the title group's width and its
                ' upper-left X.
                Call MoveElementX(pRowElement, dXShift - GetElementWidth(pRowElement, pDisplay) - (2 * (pRowElement.Geometry.Envelope.XMin - pUpperLeft.X)))
            Next a
        End If

        pRowElement = CType(pGroupElement, IElement)
        pProperties = CType(pRowElement, IElementProperties)
        pProperties.Name = "TITLEGROUP"

        MakeTitleGroup = CType(pGroupElement, IElement)

    End Function

    ''' <summary>
    ''' Builds a break row from the same columns: break columns show the first character of this
    ''' row's value, others a space. Digits and empty values also show a space, matching
    ''' RowNeedsBreak, which ignores numeric first characters. Named BREAKGROUP so the next draw
    ''' removes it.
    ''' </summary>
    Private Function MakeBreakGroup(ByRef vRowOID As Object, ByRef pUpperLeft As IPoint, ByRef pDisplay As IDisplay, ByRef bUseAlternateBackground As Boolean) As IElement

        Dim dXShift As Object
        Dim a As Object
        Dim pPointClone As IClone
        Dim pColumnProperties As IPropertySet
        Dim pRowProperties As IPropertySet
        Dim pPoint As IPoint
        Dim pRowElement As IElement
        Dim pProperties As IElementProperties
        Dim pGroupElement As IGroupElement
        Dim sListingValue As String
        Dim vKey As Object
        Dim vValue As Object
        Dim dElementHeight As Object
        Dim dHeight As Object

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)
        pGroupElement = New GroupElement
        dXShift = 0
        pPointClone = CType(pUpperLeft, IClone)

        pPoint = CType(pPointClone.Clone, IPoint)

        For a = 0 To m_pColumnDisplayOrder.Count - 1

            pColumnProperties = m_pColumnsProperties.GetProperty(vKey(a))


            If pColumnProperties.GetProperty("BreakColumn") Then
                pRowProperties = m_pTempSavedListings.GetProperty(vKey(a))
                ' Example: "Elm St" shows "E", while "5th Ave" shows a space.
                sListingValue = Left(CStr(pRowProperties.GetProperty(CStr(vRowOID))), 1)

                If IsNumeric(sListingValue) Then
                    sListingValue = " "
                End If

                If Len(sListingValue) = 0 Then
                    sListingValue = " "
                End If
            Else
                sListingValue = " "
            End If

            pRowElement = MakeRowElement(sListingValue, pColumnProperties, bUseAlternateBackground, pPoint, pDisplay, False, True)

            pPoint.X = pPoint.X + GetElementWidth(pRowElement, pDisplay)
            pGroupElement.AddElement(pRowElement)
        Next a

        'Make all column backgrounds the height of the tallest one.
        dHeight = 0
        For a = 0 To pGroupElement.ElementCount - 1
            pRowElement = pGroupElement.Element(a)
            dElementHeight = GetElementHeight(pRowElement, pDisplay)
            If dElementHeight > dHeight Then
                dHeight = dElementHeight
            End If
        Next

        MakeBackgroundsSameHeight(dHeight, pGroupElement)

        If m_bDisplayLeftToRight = False Then
            dXShift = GetElementWidth(pGroupElement, pDisplay)
            For a = 0 To pGroupElement.ElementCount - 1
                pRowElement = pGroupElement.Element(a)
                Call MoveElementX(pRowElement, dXShift - GetElementWidth(pRowElement, pDisplay) - (2 * (pRowElement.Geometry.Envelope.XMin - pUpperLeft.X)))
            Next a
        End If

        pRowElement = CType(pGroupElement, IElement)
        pProperties = CType(pRowElement, IElementProperties)
        pProperties.Name = "BREAKGROUP"

        MakeBreakGroup = CType(pGroupElement, IElement)

    End Function

    ''' <summary>
    ''' Builds one listing row: for each display column, the text stored under this row's OID in
    ''' m_pTempSavedListings becomes a cell placed right after the previous one. Heights are
    ''' equalized and, for right-to-left display, cells mirrored. Named ROWGROUP so the next draw
    ''' removes it.
    ''' </summary>
    Private Function MakeRowGroup(ByRef vRowOID As Object, ByRef pUpperLeft As IPoint, ByRef pDisplay As IDisplay, ByRef bUseAlternateBackground As Boolean) As IElement

        Dim dXShift As Object
        Dim a As Object
        Dim pPointClone As IClone
        Dim pColumnRowProperties As IPropertySet
        Dim pRow As IPropertySet
        Dim pPoint As IPoint
        Dim pRowElement As IElement
        Dim pProperties As IElementProperties
        Dim pGroupElement As IGroupElement
        Dim sListingValue As String
        Dim vKey As Object
        Dim vValue As Object
        Dim dElementHeight As Object
        Dim dHeight As Object

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)
        pGroupElement = New GroupElement
        dXShift = 0

        pPointClone = CType(pUpperLeft, IClone)

        pPoint = CType(pPointClone.Clone, IPoint)

        For a = 0 To m_pColumnDisplayOrder.Count - 1

            pColumnRowProperties = m_pColumnsProperties.GetProperty(vKey(a))
            pRow = m_pTempSavedListings.GetProperty(vKey(a))
            ' The OID is used as text because listings are keyed by the OID string.
            sListingValue = CStr(pRow.GetProperty(CStr(vRowOID)))

            pRowElement = MakeRowElement(sListingValue, pColumnRowProperties, bUseAlternateBackground, pPoint, pDisplay, False, False)

            pPoint.X = pPoint.X + GetElementWidth(pRowElement, pDisplay)
            pGroupElement.AddElement(pRowElement)

        Next a

        'Make all column backgrounds the height of the tallest one.
        dHeight = 0
        For a = 0 To pGroupElement.ElementCount - 1
            pRowElement = pGroupElement.Element(a)
            dElementHeight = GetElementHeight(pRowElement, pDisplay)
            If dElementHeight > dHeight Then
                dHeight = dElementHeight
            End If
        Next

        ' All cells take the tallest cell's height, so a wrapped value in one column stretches the
        ' whole row.
        MakeBackgroundsSameHeight(dHeight, pGroupElement)

        If m_bDisplayLeftToRight = False Then
            dXShift = GetElementWidth(pGroupElement, pDisplay)
            For a = 0 To pGroupElement.ElementCount - 1
                pRowElement = pGroupElement.Element(a)
                ' Mirrors each column cell inside the row so column order reverses for
                ' right-to-left display. The formula is the same as the frame-level mirror, but
                ' relative to the group width (taken before any cell moves) and pUpperLeft.X.
                Call MoveElementX(pRowElement, dXShift - GetElementWidth(pRowElement, pDisplay) - (2 * (pRowElement.Geometry.Envelope.XMin - pUpperLeft.X)))
            Next a
        End If

        pRowElement = CType(pGroupElement, IElement)
        pProperties = CType(pRowElement, IElementProperties)
        pProperties.Name = "ROWGROUP"

        MakeRowGroup = CType(pGroupElement, IElement)

    End Function

    ''' <summary>
    ''' Sets every COLUMNBACKGROUND in a row-like group to the given height. Each direct child
    ''' should be a cell group as built by MakeRowElement; direct children that are not groups are
    ''' skipped. DrawPage also calls it on the last placed row to fill a column toward the frame
    ''' bottom.
    ''' </summary>
    Private Sub MakeBackgroundsSameHeight(ByRef Height As Object, ByRef pGroupElement As IGroupElement)
        'This procedure assumes a group of groups

        Dim a As Object
        Dim b As Object
        Dim pColumnElement As IElement
        Dim pBackgroundElement As IElement
        Dim pElementProperties As IElementProperties
        Dim vOrgHeight As Object
        Dim pEnv As IEnvelope
        Dim pColumnGroup As IGroupElement
        Dim pTransform As ITransform2D

        For a = 0 To pGroupElement.ElementCount - 1
            pColumnElement = pGroupElement.Element(a)
            If TypeOf pColumnElement Is IGroupElement Then
                pColumnGroup = CType(pColumnElement, IGroupElement)
                For b = 0 To pColumnGroup.ElementCount - 1
                    pBackgroundElement = pColumnGroup.Element(b)
                    pElementProperties = CType(pBackgroundElement, IElementProperties)
                    If pElementProperties.Name = "COLUMNBACKGROUND" Then
                        pBackgroundElement.Geometry.Envelope.Height = CDbl(Height)
                        ' The envelope gets the new height and is then moved vertically by the old
                        ' height minus the new one before being set back on the element. Example:
                        ' a cell stretched from 0.2 to 0.4 moves by -0.2.
                        pEnv = pBackgroundElement.Geometry.Envelope
                        vOrgHeight = pEnv.Height
                        pEnv.Height = CDbl(Height)
                        pTransform = CType(pEnv, ITransform2D)
                        pTransform.Move(0, vOrgHeight - Height)
                        pBackgroundElement.Geometry = pEnv
                    End If
                Next b
            End If
        Next a

    End Sub

    ''' <summary>
    ''' True when any break column's first character differs between the two rows, compared without
    ''' case, and the current row's character is not a digit. Example: "apple" after "Banana"
    ''' breaks, "Apple" after "avocado" doesn't, and "3rd St" never does. Stops at the first
    ''' differing column.
    ''' </summary>
    Private Function RowNeedsBreak(ByRef vRowOID As Object, ByRef vPreviousRowOID As Object) As Boolean

        Dim bReturn As Boolean
        Dim a As Object
        Dim pColumnProperties As IPropertySet
        Dim pRow As IPropertySet
        Dim bBreakCol As Boolean
        Dim sCurrentFirstGroupID As String
        Dim sPreviousFirstGroupID As String
        Dim vKey As Object
        Dim vValue As Object

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)
        sCurrentFirstGroupID = ""
        sPreviousFirstGroupID = ""

        bReturn = False
        For a = 0 To m_pColumnDisplayOrder.Count - 1
            pColumnProperties = m_pColumnsProperties.GetProperty(vKey(a))
            bBreakCol = pColumnProperties.GetProperty("BreakColumn")
            pRow = m_pTempSavedListings.GetProperty(vKey(a))
            If bBreakCol = True Then
                sCurrentFirstGroupID = Left(CStr(pRow.GetProperty(CStr(vRowOID))), 1)
                sPreviousFirstGroupID = Left(CStr(pRow.GetProperty(CStr(vPreviousRowOID))), 1)
                If IsNumeric(sCurrentFirstGroupID) = False Then
                    If StrComp(sCurrentFirstGroupID, sPreviousFirstGroupID, vbTextCompare) <> 0 Then
                        bReturn = True
                        Exit For
                    End If
                End If
            End If

        Next a

        RowNeedsBreak = bReturn

    End Function

    ''' <summary>
    ''' Reads the cursor into per-column property sets keyed by OID text, dropping exact duplicates
    ''' of the previous kept row and, when folding is on, merging rows whose leading columns repeat
    ''' into the last kept row's last cell. Columns are read by display-order key, each of which
    ''' must be a field of the table. Rows are compared only with their predecessor, so only
    ''' adjacent duplicates are caught, as after sorting.
    ''' </summary>
    Private Function PopulateRowsValuesPropertySet(ByRef pCursor As ICursor, ByRef pTable As ITable) As IPropertySet

        Dim a As Object
        Dim b As Object
        Dim bCombine As Boolean
        Dim vRow As Integer
        Dim pColProperty As IPropertySet
        Dim pVals As IPropertySet
        Dim pRow As IRow
        Dim sCurrentValue As String
        Dim sCurrentRowString As String 'Value of entire row
        Dim sPreviousRowString As String
        Dim vKey As Object
        Dim vVal As Object
        Dim sCombinedValue As String
        Dim sExistingCombinedValue As String
        Dim sCurrentCombinedValue As String
        Dim sPreviousCombinedValue As String
        Dim lPrevOIDs As Integer
        Dim lFieldIndex As Object
        Dim vArray() As String

        m_pColumnDisplayOrder.GetAllProperties(vKey, vVal)
        pVals = New PropertySet

        ' One empty property set per display column, keyed by column name.
        For b = 0 To m_pColumnDisplayOrder.Count - 1
            pColProperty = New PropertySet
            pVals.SetProperty(vKey(b), pColProperty)
        Next b

        sCurrentRowString = ""
        sPreviousRowString = ""
        sCurrentCombinedValue = ""
        sPreviousCombinedValue = ""
        bCombine = False
        pRow = pCursor.NextRow
        b = 0

        Do While Not pRow Is Nothing

            b = b + 1

            ' Status text every tenth row, when the row count ends in 0.
            If Right(CStr(CInt(b)), 1) = "0" Then
                General_Functions.UpdateStatusBar("Removing Duplicates, Combining and Storing listings..." & b, False, False, False)
            End If

            vRow = pRow.OID
            sCurrentRowString = ""
            sCurrentCombinedValue = ""

            For a = 0 To m_pColumnDisplayOrder.Count - 1

                pColProperty = pVals.GetProperty(vKey(a))
                lFieldIndex = pTable.FindField(vKey(a))
                sCurrentValue = CStr(pRow.Value(CInt(lFieldIndex)))
                sCurrentRowString = sCurrentRowString & sCurrentValue
                ' sCurrentCombinedValue joins every column but the last; rows agreeing on it are
                ' candidates for folding.
                If a <= m_pColumnDisplayOrder.Count - 2 Then
                    sCurrentCombinedValue = sCurrentCombinedValue & sCurrentValue
                End If
                ' Cells are stored first and removed again below when the row turns out to be a
                ' duplicate or is folded.
                pColProperty.SetProperty(CStr(vRow), sCurrentValue)

            Next a

            '=======================================================================
            ' Remove duplicate rows and combine listings that differ only in the last column.
            '=======================================================================
            If StrComp(sCurrentRowString, sPreviousRowString, vbTextCompare) = 0 Then
                'is duplicate - needs to be removed regardless of everything else
                For a = 0 To m_pColumnDisplayOrder.Count - 1
                    ' A row matching the previous kept row across all columns is dropped from
                    ' every column.
                    pColProperty = pVals.GetProperty(vKey(a))
                    pColProperty.RemoveProperty(CStr(vRow))
                Next a
            ElseIf m_bCombineListings = True And m_pColumnDisplayOrder.Count > 1 Then
                ' Example: rows (Oak St, 12), (Oak St, 13), (Oak St, 14) with delimiter ", " fold
                ' into one row whose last cell reads "12, 13, 14".
                If StrComp(sCurrentCombinedValue, sPreviousCombinedValue, vbTextCompare) = 0 Then
                    'combine
                    pColProperty = pVals.GetProperty(vKey(m_pColumnDisplayOrder.Count - 1))
                    ' sCombinedValue is this row's last-column value; lPrevOIDs names the kept row
                    ' that receives it.
                    sCombinedValue = pColProperty.GetProperty(CStr(vRow))
                    If b <= 1 Then
                        sExistingCombinedValue = ""
                    Else
                        'lPrevOIDs = key of the row the current value is combined into
                        sExistingCombinedValue = pColProperty.GetProperty(CStr(lPrevOIDs))
                    End If
                    If m_bCombineFirstAndLast Then
                        'only the first and last values are kept
                        bCombine = True
                        ' Only the part before the marker is kept, so each fold replaces the
                        ' latest value. Example: "12" becomes "12$$LASTCOMBINE, 13" and then
                        ' "12$$LASTCOMBINE, 14".
                        vArray = Split(sExistingCombinedValue, "$$LASTCOMBINE", -1, vbBinaryCompare)
                        If m_bCombineWithNewLine Then
                            sExistingCombinedValue = vArray(0) & "$$LASTCOMBINE$$NEWLINE" & sCombinedValue
                        Else
                            sExistingCombinedValue = vArray(0) & "$$LASTCOMBINE" & m_sCombineDelimeter & sCombinedValue
                        End If
                    Else
                        If m_bCombineWithNewLine Then
                            sExistingCombinedValue = sExistingCombinedValue & "$$NEWLINE" & sCombinedValue
                        Else
                            sExistingCombinedValue = sExistingCombinedValue & m_sCombineDelimeter & sCombinedValue
                        End If
                    End If

                    ' The merged text goes onto the kept row; the folded row's own cells are
                    ' removed next.
                    pColProperty.SetProperty(CStr(lPrevOIDs), sExistingCombinedValue)

                    'remove extra listings because of overlap
                    For a = 0 To m_pColumnDisplayOrder.Count - 1
                        pColProperty = pVals.GetProperty(vKey(a))
                        pColProperty.RemoveProperty(CStr(vRow))
                    Next a

                    sPreviousRowString = sCurrentRowString
                    sPreviousCombinedValue = sCurrentCombinedValue
                Else
                    ' pColProperty still refers to the last display column from the loop above, so
                    ' the marker is removed from the kept row's last cell: "12$$LASTCOMBINE, 14"
                    ' becomes "12, 14".
                    If m_bCombineFirstAndLast And bCombine = True Then
                        'remove indicator of combined listings
                        sExistingCombinedValue = pColProperty.GetProperty(CStr(lPrevOIDs))
                        sExistingCombinedValue = Replace(sExistingCombinedValue, "$$LASTCOMBINE", "")
                        pColProperty.SetProperty(CStr(lPrevOIDs), sExistingCombinedValue)
                    End If

                    ' A row that starts a new group becomes the kept row that later rows fold
                    ' into.
                    lPrevOIDs = vRow
                    sPreviousRowString = sCurrentRowString
                    sPreviousCombinedValue = sCurrentCombinedValue
                    bCombine = False

                End If
            Else
                ' Without folding, every non-duplicate row becomes the new reference row.
                lPrevOIDs = vRow
                sPreviousRowString = sCurrentRowString
                sPreviousCombinedValue = sCurrentCombinedValue
            End If

            pRow = pCursor.NextRow
        Loop

        PopulateRowsValuesPropertySet = pVals

    End Function

    ''' <summary>
    ''' Adds one temporary-table row for each listing found within Shape, the frame, page or grid
    ''' cell in map units. For each candidate it finds a center point, applies the center-only test
    ''' against Shape and the selection test against m_pPageIndexShape, then evaluates every column
    ''' expression with ROW, COLUMN, CENTERX, CENTERY and, for text sources, ANNOTATION as extra
    ''' fields. A row whose expressions all give blank text is not inserted.
    ''' </summary>
    Private Sub IndexShape(ByRef Shape As IGeometry, ByRef pTable As ITable, ByRef pDisplay As IDisplay, Optional ByRef Row As String = "", Optional ByRef Column As String = "")

        Dim bEmptyRow As Boolean
        Dim bListingFeatureWithinIndexMask As Boolean
        Dim bContains As Boolean
        Dim bCrosses As Boolean
        Dim bPass As Boolean
        Dim bOverlaps As Boolean
        Dim bHasCenter As Boolean
        Dim a As Object
        Dim pArea As IArea
        Dim pBuffer As IRowBuffer
        Dim pPoint As IPoint
        Dim pGeometryClone As IClone
        Dim pCompGraphicsLayer As ICompositeGraphicsLayer
        Dim pCoverageAnnoLayer As ICoverageAnnotationLayer2
        Dim pDisplayTable As IDisplayTable
        Dim pElement As IElement
        Dim pEnumElement As IEnumElement
        Dim pEnv As IEnvelope
        Dim pFDOGraphicsLayer As IFDOGraphicsLayer
        Dim pFeature As IFeature
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureLayerDefinition As IFeatureLayerDefinition
        Dim pOIDTable As ITable
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pGraphicsLayer As IGraphicsLayer
        Dim pGeometry As IGeometry
        Dim pMap As IMap
        Dim pSpatialReference As ISpatialReference
        Dim pCursor As ICursor
        Dim pPolyline As IPolyline
        Dim pRelationalOperator As IRelationalOperator
        Dim pTmpFields As Collection
        Dim pOIDFeature As IRow
        Dim pTextElement As ITextElement
        Dim sDefQuery As String
        Dim vFieldName As String
        Dim vFieldExpression As String
        Dim sLabelString As String
        Dim vKey As Object
        Dim vValue As Object
        Dim dblCenterX As Object
        Dim dblCenterY As Object

        ' A buffered insert cursor; rows are written when Flush is called at the end.
        pCursor = pTable.Insert(True)

        m_pColumnNames.GetAllProperties(vKey, vValue)

        Select Case m_lListingSource
            Case 0
                'features from a data layer

                pFeatureLayer = m_pIndexLayer
                If pFeatureLayer Is Nothing Then Exit Sub

                pFeatureLayerDefinition = CType(pFeatureLayer, IFeatureLayerDefinition)
                sDefQuery = ""
                ' The layer's definition query is passed as the where clause, so features excluded
                ' by it are not listed.
                sDefQuery = pFeatureLayerDefinition.DefinitionExpression
                'Shape = geometry of the box or Grid
                pFeatureCursor = SpatialQuery(pFeatureLayer, Shape, esriSpatialRelEnum.esriSpatialRelIntersects, sDefQuery)

                If pFeatureCursor Is Nothing Then
                    Exit Sub
                End If

                pFeature = pFeatureCursor.NextFeature

                Do Until pFeature Is Nothing
                    ' ShapeCopy is projected into the data frame's spatial reference so it matches
                    ' Shape and the page shape.
                    pGeometry = pFeature.ShapeCopy
                    If pGeometry.IsEmpty = False Then
                        pSpatialReference = m_pDataFrame.Map.SpatialReference
                        pGeometry.Project(pSpatialReference)

                        'This section determines the center point of the geometry.
                        pPoint = New Point
                        bHasCenter = True

                        ' Center point: a point is its own center, other 0-dimensional shapes use
                        ' their envelope's centroid, lines the point halfway along their length,
                        ' polygons their centroid. Any other dimension has no center and skips the
                        ' center-only test.
                        If pGeometry.Dimension = esriGeometryDimension.esriGeometry0Dimension Then
                            If pGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                                pPoint = CType(pGeometry, IPoint)
                            Else
                                pArea = CType(pGeometry.Envelope.Envelope, IArea)
                                pPoint = pArea.Centroid
                            End If
                        ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                            pPolyline = CType(pGeometry, IPolyline)
                            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pPoint)
                        ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                            pArea = CType(pGeometry, IArea)
                            pPoint = pArea.Centroid
                        Else
                            bHasCenter = False
                        End If

                        bListingFeatureWithinIndexMask = True
                        ' The center-only test uses Shape, the frame or grid cell, while the
                        ' selection test below uses the page shape.
                        If m_bIndexCenterOnly = True And bHasCenter = True Then
                            '=========================
                            'This category indexes on the centroid if it lies within the mask.
                            '=========================
                            If pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                                ' In center-only mode lines and polygons are replaced by their
                                ' center point, and that point is also what the selection test
                                ' below checks.
                                pGeometry = pPoint
                            ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                                pGeometry = pPoint
                            End If
                            pRelationalOperator = CType(Shape, IRelationalOperator)
                            If pRelationalOperator.Contains(pGeometry) = False Then
                                bListingFeatureWithinIndexMask = False
                            End If
                        End If
                        ' An empty center gives 0 for both CENTERX and CENTERY.
                        If pPoint.IsEmpty Then
                            dblCenterX = 0
                            dblCenterY = 0
                        Else
                            dblCenterX = pPoint.X
                            dblCenterY = pPoint.Y

                            ' Coordinates beyond plus or minus 360 are formatted as whole numbers,
                            ' for example 512345.67 becomes "512346", while smaller values keep
                            ' their decimals.
                            If dblCenterX > 360 Or dblCenterX < -360 Then
                                dblCenterX = VB6.Format(dblCenterX, "##")
                            End If
                            If dblCenterY > 360 Or dblCenterY < -360 Then
                                dblCenterY = VB6.Format(dblCenterY, "##")
                            End If
                        End If

                        '=========================
                        'Geometry contains and touches relationship begins here
                        '=========================
                        bPass = True
                        pRelationalOperator = CType(m_pPageIndexShape, IRelationalOperator)

                        ' Options 0 and 2 accept a listing the page shape contains, crosses or
                        ' overlaps; 1 and 3 accept only one it contains, so a feature cut by the
                        ' page edge is left out.
                        If m_lSelectionOption = 0 Or m_lSelectionOption = 2 Then
                            bContains = True
                            bCrosses = True
                            bOverlaps = True

                            ' Errors in these three tests are skipped. A test that fails keeps its
                            ' preset True.
                            On Error Resume Next
                            bContains = pRelationalOperator.Contains(pGeometry)
                            bCrosses = pRelationalOperator.Crosses(pGeometry)

                            bOverlaps = pRelationalOperator.Overlaps(pGeometry)
                            On Error GoTo 0

                            If bContains = False And bCrosses = False And bOverlaps = False Then
                                bPass = False
                            End If
                        ElseIf m_lSelectionOption = 1 Or m_lSelectionOption = 3 Then

                            If pRelationalOperator.Contains(pGeometry) = False Then
                                bPass = False
                            End If

                        End If

                        ' Both the selection test and the center-only test must pass before a row
                        ' is built.
                        If bPass = True And bListingFeatureWithinIndexMask = True Then

                            pTmpFields = New Collection
                            pTmpFields.Add(Row, "ROW")
                            pTmpFields.Add(Column, "COLUMN")
                            pTmpFields.Add(dblCenterX, "CENTERX")
                            pTmpFields.Add(dblCenterY, "CENTERY")
                            'Needs to check if table comes from a RelQuery

                            pFeatureClass = pFeatureLayer.FeatureClass
                            pDisplayTable = CType(pFeatureLayer, IDisplayTable)
                            ' For a joined layer the row is fetched from the display table by OID
                            ' so expressions can read joined fields; otherwise the feature itself
                            ' serves as the row.
                            If TypeOf pDisplayTable.DisplayTable Is IRelQueryTable Then
                                pOIDTable = pDisplayTable.DisplayTable
                                pOIDFeature = pOIDTable.GetRow(pFeature.OID)
                            Else
                                pOIDTable = CType(pFeatureClass, ITable)
                                pOIDFeature = pFeature
                            End If
                            bEmptyRow = True

                            pBuffer = pTable.CreateRowBuffer

                            ' Each column's expression is evaluated in m_pColumnNames order and
                            ' written to the field of that name.
                            For a = 0 To m_pColumnNames.Count - 1
                                vFieldName = vKey(a)
                                vFieldExpression = m_pColumnExpressions.Item(vFieldName)
                                sLabelString = ""
                                sLabelString = m_pExpressionEvaluator.MakeLabel(pOIDTable, pOIDFeature, vFieldExpression, pTmpFields)
                                sLabelString = Trim(sLabelString)
                                pBuffer.Value(pTable.FindField(vFieldName)) = sLabelString
                                If sLabelString <> "" Then
                                    'value was found
                                    bEmptyRow = False
                                End If
                            Next a

                            If bEmptyRow = False Then
                                pCursor.InsertRow(pBuffer)
                            End If
                        End If

                    End If
                    pFeature = pFeatureCursor.NextFeature
                Loop
            Case 1
                'Annotation layers

                If TypeOf m_pAnnotationLayer Is IFDOGraphicsLayer Then
                    ' FDO annotation is searched within the shape's envelope scaled three times
                    ' about its center, for example 10 by 10 becomes 30 by 30; the Shape test
                    ' below then removes text from the extra area.
                    pFDOGraphicsLayer = CType(m_pAnnotationLayer, IFDOGraphicsLayer)
                    pGraphicsContainer = CType(pFDOGraphicsLayer, IGraphicsContainer)
                    pEnv = Shape.Envelope.Envelope
                    pEnv.Expand(3, 3, True)
                    pEnumElement = pGraphicsContainer.LocateElementsByEnvelope(pEnv)
                ElseIf TypeOf m_pAnnotationLayer Is ICoverageAnnotationLayer2 Then
                    pCoverageAnnoLayer = CType(m_pAnnotationLayer, ICoverageAnnotationLayer2)
                    pEnv = Shape.Envelope
                    ' Coverage annotation generates its text elements for the shape's envelope on
                    ' the given display.
                    pEnumElement = pCoverageAnnoLayer.GenerateGraphics(pEnv, pDisplay, False)
                End If

                If pEnumElement Is Nothing Then
                    Exit Sub
                Else
                    pEnumElement.Reset()
                    pElement = pEnumElement.Next
                    Do Until pElement Is Nothing
                        ' Only text elements with a non-empty geometry are considered.
                        If TypeOf pElement Is ITextElement And pElement.Geometry.IsEmpty = False Then
                            pGeometryClone = CType(pElement.Geometry, IClone)
                            pGeometry = CType(pGeometryClone.Clone, IGeometry)
                            pSpatialReference = m_pDataFrame.Map.SpatialReference
                            pGeometry.Project(pSpatialReference)

                            pPoint = New Point
                            bHasCenter = True
                            If pGeometry.Dimension = esriGeometryDimension.esriGeometry0Dimension Then
                                If pGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                                    pPoint = CType(pGeometry, IPoint)
                                Else
                                    pArea = CType(pGeometry.Envelope.Envelope, IArea)
                                    pPoint = pArea.Centroid
                                End If
                            ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                                pPolyline = CType(pGeometry, IPolyline)
                                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pPoint)
                            ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                                pArea = CType(pGeometry, IArea)
                                pPoint = pArea.Centroid
                            Else
                                bHasCenter = False
                            End If

                            If pPoint.IsEmpty Then
                                dblCenterX = 0
                                dblCenterY = 0
                            Else
                                dblCenterX = pPoint.X
                                dblCenterY = pPoint.Y

                                If dblCenterX > 360 Or dblCenterX < -360 Then
                                    dblCenterX = VB6.Format(dblCenterX, "##")
                                End If
                                If dblCenterY > 360 Or dblCenterY < -360 Then
                                    dblCenterY = VB6.Format(dblCenterY, "##")
                                End If
                            End If


                            bListingFeatureWithinIndexMask = True
                            If m_bIndexCenterOnly = True And bHasCenter = True Then
                                '=========================
                                'This category indexes on the centroid if it lies within the mask.
                                '=========================
                                If pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                                    pGeometry = pPoint
                                ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                                    pGeometry = pPoint
                                End If

                                pRelationalOperator = CType(Shape, IRelationalOperator)
                                If pRelationalOperator.Contains(pGeometry) = False Then
                                    bListingFeatureWithinIndexMask = False
                                End If
                            End If

                            '=========================
                            'Geometry contains and touches relationship begins here
                            '=========================
                            bPass = True
                            pRelationalOperator = CType(m_pPageIndexShape, IRelationalOperator)

                            ' Same option rule as for features, applied to the text element's
                            ' geometry.
                            If m_lSelectionOption = 0 Or m_lSelectionOption = 2 Then
                                If pRelationalOperator.Contains(pGeometry) = True Or pRelationalOperator.Crosses(pGeometry) = True Or pRelationalOperator.Overlaps(pGeometry) = True Then
                                Else
                                    bPass = False
                                End If
                            ElseIf m_lSelectionOption = 1 Or m_lSelectionOption = 3 Then
                                If pRelationalOperator.Contains(pGeometry) = True Then
                                Else : bPass = False
                                End If

                            End If

                            '=========================
                            'Annotation layer specific condition
                            '=========================
                            If TypeOf m_pAnnotationLayer Is IFDOGraphicsLayer Then
                                ' FDO annotation found in the enlarged envelope must also meet
                                ' Shape itself.
                                pRelationalOperator = CType(Shape, IRelationalOperator)
                                If pRelationalOperator.Contains(pGeometry) = True Or pRelationalOperator.Crosses(pGeometry) = True Or pRelationalOperator.Overlaps(pGeometry) = True Then
                                Else : bPass = False
                                End If
                            End If

                            '=========================
                            'Final Listing Topology Determination
                            '=========================
                            If bPass = True And bListingFeatureWithinIndexMask = True Then
                                pTextElement = CType(pElement, ITextElement)
                                sLabelString = pTextElement.Text
                                sLabelString = Trim(sLabelString)

                                pTmpFields = New Collection
                                pTmpFields.Add(sLabelString, "ANNOTATION")
                                pTmpFields.Add(Row, "ROW")
                                pTmpFields.Add(Column, "COLUMN")
                                pTmpFields.Add(dblCenterX, "CENTERX")
                                pTmpFields.Add(dblCenterY, "CENTERY")
                                bEmptyRow = True
                                pBuffer = pTable.CreateRowBuffer

                                For a = 0 To m_pColumnNames.Count - 1
                                    vFieldName = vKey(a)
                                    vFieldExpression = m_pColumnExpressions.Item(vFieldName)
                                    sLabelString = ""
                                    ' No table or row is passed, so expressions can draw only on
                                    ' the annotation text, grid labels and center coordinates.
                                    sLabelString = m_pExpressionEvaluator.MakeLabel(Nothing, Nothing, vFieldExpression, pTmpFields)
                                    sLabelString = Trim(sLabelString)
                                    pBuffer.Value(pTable.FindField(vFieldName)) = sLabelString
                                    If sLabelString <> "" Then
                                        'value was found
                                        bEmptyRow = False
                                    End If
                                Next a
                                If bEmptyRow = False Then
                                    pCursor.InsertRow(pBuffer)
                                End If


                            End If

                        End If
                        pElement = pEnumElement.Next
                    Loop
                End If
            Case 2
                'Graphic layers

                pMap = m_pDataFrame.Map
                pCompGraphicsLayer = CType(pMap.BasicGraphicsLayer, ICompositeGraphicsLayer)
                ' "<Default>" lists text from the basic graphics layer itself; any other name uses
                ' the sub-layer with that name.
                If m_sLayerName = "<Default>" Then
                    pGraphicsContainer = CType(pCompGraphicsLayer, IGraphicsContainer)
                Else
                    pGraphicsLayer = pCompGraphicsLayer.FindLayer(m_sLayerName)
                    pGraphicsContainer = CType(pGraphicsLayer, IGraphicsContainer)
                End If

                pGraphicsContainer.Reset()
                ' Same enlarged search as for FDO annotation: the envelope is scaled three times
                ' and Shape filters the result below.
                pEnv = Shape.Envelope.Envelope
                pEnv.Expand(3, 3, True)
                pEnumElement = pGraphicsContainer.LocateElementsByEnvelope(pEnv)

                If pEnumElement Is Nothing Then
                    Exit Sub
                Else
                    pEnumElement.Reset()
                    pElement = pEnumElement.Next
                    Do Until pElement Is Nothing
                        If TypeOf pElement Is ITextElement And pElement.Geometry.IsEmpty = False Then
                            pGeometryClone = CType(pElement.Geometry, IClone)
                            pGeometry = CType(pGeometryClone.Clone, IGeometry)
                            pSpatialReference = m_pDataFrame.Map.SpatialReference
                            pGeometry.Project(pSpatialReference)

                            pPoint = New Point
                            bHasCenter = True
                            If pGeometry.Dimension = esriGeometryDimension.esriGeometry0Dimension Then
                                If pGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                                    pPoint = CType(pGeometry, IPoint)
                                Else
                                    pArea = CType(pGeometry.Envelope.Envelope, IArea)
                                    pPoint = pArea.Centroid
                                End If
                            ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                                pPolyline = CType(pGeometry, IPolyline)
                                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pPoint)
                            ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                                pArea = CType(pGeometry, IArea)
                                pPoint = pArea.Centroid
                            Else
                                bHasCenter = False
                            End If

                            If pPoint.IsEmpty Then
                                dblCenterX = 0
                                dblCenterY = 0
                            Else
                                dblCenterX = pPoint.X
                                dblCenterY = pPoint.Y

                                If dblCenterX > 360 Or dblCenterX < -360 Then
                                    dblCenterX = VB6.Format(dblCenterX, "##")
                                End If
                                If dblCenterY > 360 Or dblCenterY < -360 Then
                                    dblCenterY = VB6.Format(dblCenterY, "##")
                                End If
                            End If

                            bListingFeatureWithinIndexMask = True
                            If m_bIndexCenterOnly = True And bHasCenter = True Then
                                '=========================
                                'This category indexes on the centroid if it lies within the mask.
                                '=========================
                                If pGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then
                                    pGeometry = pPoint
                                ElseIf pGeometry.Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                                    pGeometry = pPoint
                                End If

                                pRelationalOperator = CType(Shape, IRelationalOperator)
                                If pRelationalOperator.Contains(pGeometry) = False Then
                                    bListingFeatureWithinIndexMask = False
                                End If
                            End If

                            '=========================
                            'Both bPass and bListingFeatureWithinIndexMask need to be true to insert a listing
                            '=========================

                            bPass = True
                            pRelationalOperator = CType(m_pPageIndexShape, IRelationalOperator)

                            If m_lSelectionOption = 0 Or m_lSelectionOption = 2 Then
                                If pRelationalOperator.Contains(pGeometry) = True Or pRelationalOperator.Crosses(pGeometry) = True Or pRelationalOperator.Overlaps(pGeometry) = True Then
                                Else
                                    bPass = False
                                End If
                            ElseIf m_lSelectionOption = 1 Or m_lSelectionOption = 3 Then
                                '=========================
                                'Requires the object to be completely within the area.
                                '=========================
                                If pRelationalOperator.Contains(pGeometry) = True Then
                                Else : bPass = False
                                End If

                            End If

                            pRelationalOperator = CType(Shape, IRelationalOperator)
                            ' Graphics text must also meet Shape itself, since the search envelope
                            ' was enlarged.
                            If pRelationalOperator.Contains(pGeometry) = True Or pRelationalOperator.Crosses(pGeometry) = True Or pRelationalOperator.Overlaps(pGeometry) = True Then
                            Else : bPass = False
                            End If
                            If bPass = True And bListingFeatureWithinIndexMask = True Then
                                pTextElement = CType(pElement, ITextElement)
                                sLabelString = pTextElement.Text

                                sLabelString = Trim(sLabelString)

                                pTmpFields = New Collection
                                pTmpFields.Add(sLabelString, "ANNOTATION")
                                pTmpFields.Add(Row, "ROW")
                                pTmpFields.Add(Column, "COLUMN")
                                pTmpFields.Add(dblCenterX, "CENTERX")
                                pTmpFields.Add(dblCenterY, "CENTERY")
                                bEmptyRow = True
                                pBuffer = pTable.CreateRowBuffer

                                For a = 0 To m_pColumnNames.Count - 1
                                    vFieldName = vKey(a)
                                    vFieldExpression = m_pColumnExpressions.Item(vFieldName)
                                    sLabelString = ""
                                    sLabelString = m_pExpressionEvaluator.MakeLabel(Nothing, Nothing, vFieldExpression, pTmpFields)
                                    sLabelString = Trim(sLabelString)
                                    pBuffer.Value(pTable.FindField(vFieldName)) = sLabelString
                                    If sLabelString <> "" Then
                                        'value was found
                                        bEmptyRow = False
                                    End If
                                Next a
                                If bEmptyRow = False Then
                                    pCursor.InsertRow(pBuffer)
                                End If

                            End If

                        End If
                        pElement = pEnumElement.Next
                    Loop
                End If
        End Select

        ' Writes the buffered rows; DrawPage reads the table only after all IndexShape calls are
        ' done.
        pCursor.Flush()

        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Returns a non-recycling cursor over features of the layer that meet searchGeometry under
    ''' spatialRelation and the where clause. If the layer has a definition selection set, only that
    ''' set is searched; otherwise the whole feature class.
    ''' </summary>
    Private Function SpatialQuery(ByRef pFeatureLayer As IFeatureLayer, ByRef searchGeometry As IGeometry, ByRef spatialRelation As esriSpatialRelEnum, Optional ByRef whereClause As String = "") As IFeatureCursor
        '=========================
        'Select all to the paramters passed to it.
        '=========================
        Dim pFeatureClass As IFeatureClass
        Dim pQueryFilter As IQueryFilter
        Dim pFeatureLayerDefinition As IFeatureLayerDefinition
        Dim pSelectionSet As ISelectionSet

        Dim pFeatureCursor As IFeatureCursor

        pFeatureClass = pFeatureLayer.FeatureClass

        ' Set up the spatial filter
        Dim pSpatialFilter As ISpatialFilter
        pSpatialFilter = New SpatialFilter
        ' The geometry field name comes from the feature class, so the filter works whatever the
        ' shape field is called.
        pSpatialFilter.Geometry = searchGeometry
        pSpatialFilter.GeometryField = pFeatureClass.ShapeFieldName
        pSpatialFilter.SpatialRel = spatialRelation
        pSpatialFilter.WhereClause = whereClause

        pQueryFilter = pSpatialFilter

        '=========================
        'Search the layer's definition selection set if it has one
        '=========================
        pFeatureLayerDefinition = CType(pFeatureLayer, IFeatureLayerDefinition)

        If pFeatureLayerDefinition.DefinitionSelectionSet Is Nothing = False Then
            pSelectionSet = pFeatureLayerDefinition.DefinitionSelectionSet
            pSelectionSet.Search(pQueryFilter, False, pFeatureCursor)
        Else
            pFeatureCursor = pFeatureClass.Search(pQueryFilter, False)
        End If

        Return pFeatureCursor
    End Function

    ''' <summary>
    ''' Converts a page-unit rectangle to map units in place: the page layout display maps it to
    ''' device coordinates, then the data frame display maps those back to map coordinates. The
    ''' result is written into pEnv, which is why callers pass a clone.
    ''' </summary>
    Private Sub TransformRectFromPageToMapUnits(ByRef pEnv As IEnvelope, ByRef pMXDoc As IMxDocument)
        Dim pActiveDataFrameActiveView As IActiveView
        Dim pActiveDataFrame As IMap
        Dim pMapScreenDisplayTransform As IDisplayTransformation
        Dim pPageLayoutScreenDisplayTransform As IDisplayTransformation
        Dim pPageLayoutActiveView As IActiveView
        Dim pRect As tagRECT
        '=================================================
        'Page units to screen, then screen to map units
        '=================================================

        pActiveDataFrame = m_pDataFrame.Map

        pPageLayoutActiveView = CType(pMXDoc.PageLayout, IActiveView)
        pActiveDataFrameActiveView = CType(pActiveDataFrame, IActiveView)
        pPageLayoutScreenDisplayTransform = pPageLayoutActiveView.ScreenDisplay.DisplayTransformation
        pMapScreenDisplayTransform = pActiveDataFrameActiveView.ScreenDisplay.DisplayTransformation
        ' The first call fills pRect with device coordinates; the second reads pRect and writes
        ' map coordinates into pEnv.
        pPageLayoutScreenDisplayTransform.TransformRect(pEnv, pRect, CInt(esriDisplayTransformationEnum.esriTransformPosition Or esriDisplayTransformationEnum.esriTransformToDevice))
        pMapScreenDisplayTransform.TransformRect(pEnv, pRect, CInt(esriDisplayTransformationEnum.esriTransformPosition Or esriDisplayTransformationEnum.esriTransformToMap))

    End Sub

    ''' <summary>
    ''' Blanks cell text in the leading run of columns whose value equals the previous row's,
    ''' compared without case, stopping at the first column that differs. Columns whose expression
    ''' uses $$ROW or $$COLUMN are skipped and don't end the run. Example: (Oak St, A, 12) after
    ''' (Oak St, A, 10) blanks the first two cells; (Oak St, B, 12) blanks only the first.
    ''' </summary>
    Private Function ClearRepeatingText(ByRef pRowElement As IElement, ByRef vRowOID As Object, ByRef vPreviousRowOID As Object) As IElement
        'Blanks the column text of a row that repeats the previous row.

        Dim a As Object 'counts each column
        Dim b As Object
        Dim pColumnElement As IElement
        Dim pGroupElement As IGroupElement
        Dim pColumnGroup As IGroupElement
        Dim pTextElement As ITextElement
        Dim pColumnProperty As IPropertySet
        Dim pRow As IPropertySet
        Dim sRowValue As String
        Dim sPreviousRowValue As String
        Dim sExpression As String
        Dim vKey As Object
        Dim vValue As Object

        ClearRepeatingText = pRowElement 'Return unaltered to start.

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)

        pGroupElement = CType(pRowElement, IGroupElement)
        For a = 0 To m_pColumnDisplayOrder.Count - 1
            pColumnProperty = m_pColumnsProperties.GetProperty(vKey(a))
            sExpression = pColumnProperty.GetProperty("Expression")
            'does not check grid row or column expressions
            If InStr(1, sExpression, "$$ROW", vbTextCompare) <= 0 And InStr(1, sExpression, "$$COLUMN", vbTextCompare) <= 0 Then
                pRow = m_pTempSavedListings.GetProperty(vKey(a))
                sRowValue = pRow.GetProperty(CStr(vRowOID))
                sPreviousRowValue = pRow.GetProperty(CStr(vPreviousRowOID))
                If StrComp(sRowValue, sPreviousRowValue, vbTextCompare) = 0 Then
                    ' Relies on child a of the row group being display column a, which holds
                    ' because MakeRowGroup adds cells in display order; mirroring moves them but
                    ' keeps that order.
                    pColumnGroup = CType(pGroupElement.Element(a), IGroupElement)
                    For b = 0 To pColumnGroup.ElementCount - 1
                        pColumnElement = pColumnGroup.Element(b)
                        If TypeOf pColumnElement Is ITextElement Then
                            pTextElement = CType(pColumnElement, ITextElement)
                            ' Only the text is blanked; the background stays, so the row keeps its
                            ' size and color.
                            pTextElement.Text = " "
                        End If
                    Next b
                Else
                    Exit For
                End If
            End If
        Next a


        ClearRepeatingText = CType(pGroupElement, IElement)


    End Function

    ''' <summary>
    ''' Decides whether a break row goes above the first listing: only when AddStartingBreak is on
    ''' and some break column's value starts with a non-digit character.
    ''' </summary>
    Private Function NeedsTopMostBreak(ByRef vRowOID As Object) As Boolean
        Dim bReturn As Boolean
        Dim a As Object
        Dim pColumnProperties As IPropertySet
        Dim pRow As IPropertySet
        Dim bBreakCol As Boolean
        Dim sCurrentFirstGroupID As String
        Dim vKey As Object
        Dim vValue As Object

        If m_bAddStartingBreak = False Then
            NeedsTopMostBreak = False
            Exit Function
        End If

        m_pColumnDisplayOrder.GetAllProperties(vKey, vValue)
        sCurrentFirstGroupID = ""
        bReturn = False
        For a = 0 To m_pColumnDisplayOrder.Count - 1
            pColumnProperties = m_pColumnsProperties.GetProperty(vKey(a))
            bBreakCol = pColumnProperties.GetProperty("BreakColumn")
            pRow = m_pTempSavedListings.GetProperty(vKey(a))
            If bBreakCol = True Then
                ' Example: "Elm St" asks for a break, while "5th Ave" doesn't.
                sCurrentFirstGroupID = Left(CStr(pRow.GetProperty(CStr(vRowOID))), 1)
                If IsNumeric(sCurrentFirstGroupID) = False Then
                    bReturn = True
                    Exit For
                End If
            End If
        Next a


        NeedsTopMostBreak = bReturn

    End Function

    ''' <summary>
    ''' Returns how far an element must move down to clear every wrap obstacle, or 0 when wrapping
    ''' is off or nothing overlaps. It steps the bounds envelope, not the element, 0.1 page units
    ''' down until no obstacle is met, then adds 0.1 more. Example: overlapping at 0, 0.1 and 0.2
    ''' but clear at 0.3 gives 0.3 + 0.1 = 0.4. The caller applies the move with MoveElementY.
    ''' </summary>
    Private Function WrapOffset(ByRef pElement As IElement, ByRef Display As IDisplay) As Object
        Dim pRelEnv As IEnvelope
        Dim pRelEnv2 As IEnvelope
        Dim pWrapEnv As IEnvelope
        Dim lStep As Object
        Dim dSpaceAdded As Object
        Dim bLoopRepeat As Boolean
        Dim bOverlap As Boolean

        pRelEnv = New Envelope
        pElement.QueryBounds(Display, pRelEnv)
        pRelEnv2 = pRelEnv.Envelope

        WrapOffset = 0

        If m_bWrapText = False Then
            Exit Function
        End If

        dSpaceAdded = 0
        bLoopRepeat = True 'Default move down if no element is moved.
        bOverlap = False

        ' Each step restarts from the first obstacle, so clearing one obstacle and landing on
        ' another keeps moving down.
        Do While bLoopRepeat = True
            For lStep = 1 To m_pWrapGeometries.Count
                pWrapEnv = CType(m_pWrapGeometries.Item(lStep), IEnvelope)
                ' Counts as overlap when the element's Y range meets the obstacle's Y range and its X
                ' range meets the obstacle's X range, also when one holds the other.
                If (pRelEnv2.YMin <= pWrapEnv.YMax And pRelEnv2.YMax >= pWrapEnv.YMin) And _
                    (pRelEnv2.XMin <= pWrapEnv.XMax And pRelEnv2.XMax >= pWrapEnv.XMin) Then
                    bOverlap = True
                    Exit For
                End If
            Next lStep

            If bOverlap = True Then
                dSpaceAdded = dSpaceAdded + 0.1
                'positive amount is shift down, negative is shift up
                pRelEnv2.Offset(0, -0.1)

                bLoopRepeat = True
                bOverlap = False
            Else
                bLoopRepeat = False
            End If
        Loop

        If dSpaceAdded > 0 Then
            dSpaceAdded = dSpaceAdded + 0.1
        End If

        WrapOffset = dSpaceAdded

    End Function

    ''' <summary>
    ''' Makes IPolygon from IEnvelope
    ''' </summary>
    ''' <param name="pEnv">The input envelope</param>
    ''' <returns>a polygon representing the geometry of the envelope</returns>
    ''' <remarks></remarks>
    Public Function Env2Polygon(ByRef pEnv As IEnvelope) As IPolygon
        Dim pSegmentCollection As ISegmentCollection


        ' SetRectangle turns the envelope into a closed four-sided polygon with the same corners.
        pSegmentCollection = New PolygonClass
        pSegmentCollection.SetRectangle(pEnv)
        Return pSegmentCollection

    End Function

    ''' <summary>
    ''' Transforms the polygon then projects it
    ''' </summary>
    ''' <param name="pPolygon">Input polygon in page units</param>
    ''' <param name="pPageLayout">Pagelayout object (used to extract page to MapUnits conversion</param>
    ''' <param name="pMapFrame">The map whose rotation is to be transformed into the polygon</param>
    ''' <param name="IsIndexGrid">True if this is for the index Grid else false</param>
    ''' <param name="Row">Index Grid row</param>
    ''' <param name="Col">Index Grid column</param>
    ''' <param name="RowCount">All rows in Index Grid</param>
    ''' <param name="ColCount">All cols in Index Grid</param>
    ''' <returns>transformed polygon in map units</returns>
    ''' <remarks></remarks>
    Public Function TransformRotatedPageUnitsToMapUnits _
        (ByRef pPolygon As IPolygon, ByRef pPageLayout As IPageLayout, _
        ByRef pMapFrame As IMapFrame, Optional ByRef IsIndexGrid As Boolean = False, _
        Optional ByRef Row As Object = Nothing, Optional ByRef Col As Object = Nothing, _
        Optional ByRef RowCount As Short = 0, Optional ByRef ColCount As Short = 0) _
            As IPolygon
        'Transforms the polygon then projects it
        Dim pTransform2D As ITransform2D
        Dim pArea As IArea
        Dim pCenterPoint As IPoint
        Dim pEnv As IEnvelope
        Dim pMap As IMap
        Dim dRadians As Double
        Dim dScale As Double
        Dim pActiveView As IActiveView
        Dim pRotationCenter As IPoint
        Dim pShapeCenter As IPoint

        TransformRotatedPageUnitsToMapUnits = Nothing

        ' The same polygon object is moved, scaled and rotated in place and then returned.
        pTransform2D = pPolygon
        pArea = pTransform2D
        pCenterPoint = pArea.Centroid
        pMap = pMapFrame.Map
        pActiveView = pMap
        ' The target area is the data frame's current visible extent in map units.
        pEnv = pActiveView.Extent

        pRotationCenter = New Point
        pShapeCenter = New Point

        If IsIndexGrid = True Then
            pRotationCenter.X = (pEnv.LowerLeft.X + pEnv.UpperRight.X) / 2
            pRotationCenter.Y = (pEnv.LowerLeft.Y + pEnv.UpperRight.Y) / 2
            ' Grid cells get their own center: column c of C sits (c + 0.5) / C across, and row r
            ' of R sits (R - r - 0.5) / R up from the bottom, so row 0 is the top row. Example:
            ' with 4 rows, row 0 is 0.875 of the height up; with 3 columns, column 1 is halfway
            ' across.
            pShapeCenter.X = pEnv.LowerLeft.X + (pEnv.UpperRight.X - pEnv.LowerLeft.X) * ((Col + 0.5) / ColCount)
            pShapeCenter.Y = pEnv.LowerLeft.Y + (pEnv.UpperRight.Y - pEnv.LowerLeft.Y) * (((RowCount - Row) - 0.5) / RowCount)
        Else
            pShapeCenter.X = (pEnv.LowerLeft.X + pEnv.UpperRight.X) / 2
            pShapeCenter.Y = (pEnv.LowerLeft.Y + pEnv.UpperRight.Y) / 2
            'create rotation center point.
            pRotationCenter.X = (pEnv.LowerLeft.X + pEnv.UpperRight.X) / 2
            pRotationCenter.Y = (pEnv.LowerLeft.Y + pEnv.UpperRight.Y) / 2
        End If

        ' The frame's display rotation in degrees, converted to radians.
        dRadians = Deg2Rad(pActiveView.ScreenDisplay.DisplayTransformation.Rotation)
        dScale = PageUnitsToMapUnits(pPageLayout, pMap)

        ' Order matters: the polygon is centered on the origin, moved to the target center, scaled
        ' there by map scale times the page-to-map unit factor, then rotated about the frame
        ' center by minus the display rotation. Example: inches to meters gives 0.0254, so at
        ' scale 10000 one page unit becomes 254 map units.
        With pTransform2D
            'move the shape centroid to the (0,0) coordinate
            .Move(-pCenterPoint.X, -pCenterPoint.Y)
            'move the shape to the rotated frame center point
            .Move(pShapeCenter.X, pShapeCenter.Y)
            'scale the shape to map units around its new center point.
            .Scale(pShapeCenter, pMapFrame.Map.MapScale * dScale, pMapFrame.Map.MapScale * dScale)
            'finally rotate the shape to the appropriate angle
            .Rotate(pRotationCenter, -dRadians)
        End With

        TransformRotatedPageUnitsToMapUnits = pTransform2D

    End Function

    ''' <summary>
    ''' Copied from ArcGIS help on Working with Components. How to: Write code by applying generic properties and parameters
    ''' </summary>
    ''' <param name="pPageLayout">Pagelayout</param>
    ''' <param name="pMap">Map for scaling</param>
    ''' <returns>Units/page unit</returns>
    ''' <remarks></remarks>
    Public Function PageUnitsToMapUnits(ByRef pPageLayout As IPageLayout, ByRef pMap As IMap) As Double
        'Copied from ArcMap 9.1 Help on Working With Components:
        'How To: Write code by applying generic properties and parameters
        Dim pPageLayoutActiveView As IActiveView
        Dim pMapActiveView As IActiveView
        Dim pUnitConverter As IUnitConverter

        'careful, assumes that only one display transformation is used for all drawing/layouts in the doc
        pPageLayoutActiveView = pPageLayout
        pMapActiveView = pMap

        pUnitConverter = New UnitConverter
        ' Factor that converts one page unit into map units, taken from the units of each view's
        ' display transformation; for example 0.0254 from inches to meters.
        PageUnitsToMapUnits = pUnitConverter.ConvertUnits(1,
            pPageLayoutActiveView.ScreenDisplay.DisplayTransformation.Units,
            pMapActiveView.ScreenDisplay.DisplayTransformation.Units)

    End Function

    ''' <summary>
    ''' Copied from ArcGIS help on Working with Components. How to: Write code by applying generic properties and parameters
    ''' </summary>
    ''' <param name="dDeg">Angle in degree</param>
    ''' <returns>angle in radians</returns>
    ''' <remarks></remarks>
    Public Function Deg2Rad(ByRef dDeg As Double) As Double
        'Copied from ArcMap 9.1 Help on Working With Components:
        'How To: Write code by applying generic properties and parameters
        Dim dPI As Double

        ' Atan(1) is a quarter of pi, so this gives pi; 90 degrees becomes about 1.5708.
        dPI = Atan(1) * 4
        Deg2Rad = dDeg / 180! * dPI

    End Function

    ''' <summary>
    ''' Positive shifts move the element down the page, which is the direction of WrapOffset's
    ''' results.
    ''' </summary>
    Private Sub MoveElementY(ByRef pElement As IElement, ByRef Yshift As Object)

        Dim pTransform As ITransform2D

        pTransform = CType(pElement, ITransform2D)
        pTransform.Move(0, 0 - Yshift)

    End Sub

    ''' <summary>
    ''' Positive shifts move right; used for the mirroring in right-to-left display.
    ''' </summary>
    Private Sub MoveElementX(ByRef pElement As IElement, ByRef Xshift As Object)

        Dim pTransform As ITransform2D

        pTransform = CType(pElement, ITransform2D)
        pTransform.Move(CDbl(Xshift), 0)

    End Sub

    ''' <summary>
    ''' True when any entry of vArray, rounded to a whole number, equals vSearchItem; SplitText uses
    ''' it to check whether a character index is in the position array from GetDrawText.
    ''' </summary>
    Private Function IsInArray(ByVal vArray As Object, ByRef vSearchItem As Object) As Boolean
        Dim a As Object
        Dim b As Object
        Dim bFound As Boolean

        bFound = False

        ' UBound requires vArray to be an array; each entry is formatted with no decimals before
        ' comparison.
        For a = 0 To UBound(vArray)
            b = FormatNumber(vArray(a), 0)
            If CInt(b) = vSearchItem Then
                bFound = True
                Exit For
            End If
        Next a

        IsInArray = bFound

    End Function

    ''' <summary>
    ''' True when the text contains the start of any of twelve ArcGIS text formatting tags, matched
    ''' without case; a closing tag alone, such as "&lt;/BOL&gt;", doesn't count.
    ''' </summary>
    Private Function HasTags(ByRef sExpression As String) As Boolean
        HasTags = False

        If InStr(1, sExpression, "<FNT", vbTextCompare) >= 1 Or InStr(1, sExpression, "<CLR", vbTextCompare) >= 1 Or InStr(1, sExpression, "<BOL", vbTextCompare) >= 1 Or InStr(1, sExpression, "<ITA", vbTextCompare) >= 1 Or InStr(1, sExpression, "<UND", vbTextCompare) >= 1 Or InStr(1, sExpression, "<ACP", vbTextCompare) >= 1 Or InStr(1, sExpression, "<SCP", vbTextCompare) >= 1 Or InStr(1, sExpression, "<SUP", vbTextCompare) >= 1 Or InStr(1, sExpression, "<SUB", vbTextCompare) >= 1 Or InStr(1, sExpression, "<CHR", vbTextCompare) >= 1 Or InStr(1, sExpression, "<WRD", vbTextCompare) >= 1 Or InStr(1, sExpression, "<LIN", vbTextCompare) >= 1 Then
            HasTags = True
        End If

    End Function

    ''' <summary>
    ''' Removes tags by cutting from the last "&lt;" to the last "&gt;" on each pass, until no
    ''' "&lt;" or "&gt;" is left. Example: "&lt;BOL&gt;Main&lt;/BOL&gt; St" loses "&lt;/BOL&gt;"
    ''' then "&lt;BOL&gt;", giving "Main St".
    ''' </summary>
    Private Function StripTags(ByRef sExpression As String) As String
        Dim FinalText As String
        Dim CurrentText As String
        Dim lCharPosition As Object
        Dim lCloseBracket As Object
        Dim lOpenBracket As Object
        Dim lInfiniteLoopCatch As Object

        FinalText = sExpression
        lInfiniteLoopCatch = 0
        'text with formatting tags
        CurrentText = sExpression

        Do While InStr(1, CurrentText, "<", vbTextCompare) >= 1 And InStr(1, CurrentText, ">", vbTextCompare) >= 1

            lInfiniteLoopCatch = lInfiniteLoopCatch + 1
            lCharPosition = Len(CurrentText)
            lCloseBracket = InStrRev(CurrentText, ">", -1, vbTextCompare)
            lOpenBracket = InStrRev(CurrentText, "<", -1, vbTextCompare)

            'remove the last tag if both brackets exist and the closing one follows the opening one
            If lCloseBracket >= 1 And lOpenBracket >= 1 Then
                ' When the last ">" comes before the last "<", nothing is cut, so the text stays
                ' the same and the loop ends only at the 1000-pass cap.
                If lCloseBracket > lOpenBracket Then
                    CurrentText = Left(CurrentText, lOpenBracket - 1) & Right(CurrentText, lCharPosition - lCloseBracket)
                End If
            End If

            If lInfiniteLoopCatch > 1000 Then
                FinalText = CurrentText
                GoTo CalculationDone
            End If
        Loop
        FinalText = CurrentText

CalculationDone:
        StripTags = FinalText

    End Function

#End Region
End Class
