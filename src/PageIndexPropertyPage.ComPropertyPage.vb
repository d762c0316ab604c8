' A COM property page that lets ArcMap users edit the page-index settings stored on a group
' element, registered under the element property pages category. The host calls Applies to test
' the selected objects and SetObjects to take the qualifying element and a private copy of its
' property set. Activate unpacks that copy into the m_ fields and fills the form. Apply writes a
' further copy back to the element and either redraws it or forces it into draft mode. Deactivate
' drops every reference and disposes the control. The dirty flag, changed only through
' SetPageDirty, links these steps and reports changes to the page site.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

Partial Public Class PageIndexPropertyPage
    Inherits UserControl
    Implements IComPropertyPage

    ''' <summary>
    ''' COM registration calls this when the assembly is registered, passing the page's type so its
    ''' CLSID can be added to the category.
    ''' </summary>
    <ComVisible(False), ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces give literal braces, so a GUID g yields
        ' "HKEY_CLASSES_ROOT\CLSID\{g}", the key form passed to the category helper.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.ElementPropertyPages.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.ElementPropertyPages.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Working copy of the element's property set, made in SetObjects. Apply copies it again before
    ''' storing it, so the element and the page never share one instance.
    ''' </summary>
    Dim m_PageIndexProperties As IPropertySet
    Dim m_PageIndexElement As IGroupElement
    Dim m_pDataFrames As Collection
    Dim m_pIndexLayers As Collection
    Dim m_pAnnotationLayers As Collection
    Dim m_pDataFrame As IMapFrame
    Dim m_pMapSeriesManager As FENDEVEXMapSeries.FENDEVEXMapSeriesManager
    Dim m_pExpressionBuilder As FENDEVEXExpressions.IExpressionBuilder
    Dim m_pMapSeriesFrames As Collection

    Dim m_sDataFrameName As String
    Dim m_sLayerName As String
    Dim m_lListingSource As Integer
    Dim m_lSelectionOption As Integer
    Dim m_pColumnNames As IPropertySet
    Dim m_pColumnsProperties As IPropertySet
    Dim m_bDisplayLeftToRight As Boolean
    Dim m_pColumnDisplayOrder As IPropertySet
    Dim m_bSortColumns As Boolean
    Dim m_pColumnSortOrder As IPropertySet
    Dim m_bSortAscending As Boolean
    Dim m_bRepeatColumns As Boolean
    Dim m_dRepeatSpacing As Double
    Dim m_bCombineListings As Boolean
    Dim m_bCombineWithNewLine As Boolean
    Dim m_sCombineDelimeter As String
    Dim m_bCombineFirstAndLast As Boolean
    Dim m_bClearRepeatingText As Boolean
    Dim m_bAddStartingBreak As Boolean
    Dim m_bWrapText As Boolean
    Dim m_bIndexCenterOnly As Boolean
    Dim m_bAllowFrameExpansion As Boolean
    Dim m_bValidDataFrame As Boolean
    Dim m_bValidLayer As Boolean
    Dim m_bValidColumnDefinitions As Boolean
    Dim m_bValidSizing As Boolean

    ''' <summary>
    ''' These temporary symbols are cleared in Deactivate along with the other references.
    ''' </summary>
    Dim m_sLastColumnName As String
    Dim m_pTmpColumnFontSymbol As ISimpleTextSymbol
    Dim m_pTmpBackgroundSymbol As ISymbol
    Dim m_pTmpAlternateBackgroundSymbol As ISymbol
    Dim m_pTmpBreakFontSymbol As ISimpleTextSymbol
    Dim m_pTmpTitleFontSymbol As ISimpleTextSymbol
    Dim m_pTmpTitleBackgroundSymbol As ISymbol

    ''' <summary>
    ''' m_lListingSource holds these values as a plain Integer read from "ListingSource", not as
    ''' this enum type.
    ''' </summary>
    Public Enum enumListingSource
        Layer = 0
        Annotation = 1
        Graphics = 2
    End Enum

    ''' <summary>
    ''' Changed only through SetPageDirty, so the site hears only about real transitions.
    ''' </summary>
    Dim m_dirtyFlag As Boolean = False
    Private m_pageSite As IComPropertyPageSite
    Private m_pageTitle As String

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Activate comctl32.dll visual styles
        Windows.Forms.Application.EnableVisualStyles()

        m_pageTitle = "Page Index"
    End Sub
    
    ''' <summary>
    ''' PageChanged fires only when the state actually flips, so calling with True twice notifies
    ''' once. The TypeOf test is False for Nothing, so the page works before PageSite is set.
    ''' </summary>
    Private Sub SetPageDirty(ByVal dirty As Boolean)
        If m_dirtyFlag <> dirty Then
            m_dirtyFlag = dirty
            If TypeOf m_pageSite Is IComPropertyPageSite Then m_pageSite.PageChanged()
        End If
    End Sub

    ''' <summary>
    ''' The flag is cleared after SetupForActivation, so the page starts clean whatever filling the
    ''' controls did. The window handle is returned as a 32-bit integer for the host.
    ''' </summary>
    Public Function Activate() As Integer Implements IComPropertyPage.Activate
        SetupForActivation()
        SetPageDirty(False)
        Return Me.Handle.ToInt32()
    End Function

    ''' <summary>
    ''' Returns True at the first group element that passes HasPageIndexProperties. Other objects
    ''' are skipped, and an empty set gives False.
    ''' </summary>
    Public Function Applies(ByVal objects As ISet) As Boolean Implements IComPropertyPage.Applies
        ' Check the objects to see if they can be edited with this property page.
        If Not TypeOf objects Is ISet Then Return False
        If objects.Count = 0 Then Return False

        Dim bReturnValue As Boolean = False

        ' Reset makes enumeration start from the first object even if the set was walked before.
        ' Next returns Nothing at the end, which ends the loop.
        objects.Reset()
        Dim obj As Object = objects.Next
        Do Until obj Is Nothing
            If TypeOf obj Is IGroupElement Then
                If HasPageIndexProperties(obj) Then
                    bReturnValue = True
                    Exit Do
                End If
            End If
            obj = objects.Next
        Loop

        Return bReturnValue
    End Function

    Public Sub Apply() Implements IComPropertyPage.Apply
        Try
            ' When nothing was edited, Apply does nothing at all.
            If m_dirtyFlag Then
                'actually write out user changes
                Dim pFrameElement As IFrameElement
                Dim pCopy As IObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
                ' Storing a copy means later edits on the page cannot reach the element until the
                ' next Apply.
                Dim pPropsCopy As IPropertySet = pCopy.Copy(m_PageIndexProperties) 'we need a copy of the propertyset 
                SetPageIndexProperties(m_PageIndexElement, pPropsCopy)
                'properteis already set on pageIndexElement

                Dim pageIndex As New LorvoNiaManager
                pageIndex.SetIndexElement(m_PageIndexElement)
                ' For a drawable element in draft mode, only the manager's DraftMode is called.
                ' Otherwise the layout refresh command is found by its UID and run; if it is not
                ' found, no refresh happens.
                If pageIndex.CanDrawIndex(m_PageIndexElement) Then
                    pFrameElement = m_PageIndexElement

                    If pFrameElement.DraftMode Then
                        pageIndex.DraftMode()
                    Else
                        'Force a graphics refresh so update will occur
                        Dim pApp As IApplication
                        ' AppRef returns the running application, which gives access to its
                        ' command bars.
                        pApp = CType(CreateObject("esriFramework.AppRef"), IApplication)

                        Dim pId As IUID = New UID
                        pId.Value = "FENDEVEXLayoutsCmds.RefreshLayout"
                        Dim pCmdItem As ICommandItem = pApp.Document.CommandBars.Find(pId, False, False)
                        If Not pCmdItem Is Nothing Then pCmdItem.Execute()
                    End If
                Else
                    ' Properties that cannot be drawn stay stored on the element, but the element
                    ' is switched to draft mode and the user is told.
                    pageIndex.DraftMode()
                    pFrameElement = CType(m_PageIndexElement, IFrameElement)
                    pFrameElement.DraftMode = True
                    MsgBox("Page Index can not be drawn with current properties.", MsgBoxStyle.Information, "Properties Incomplete")
                End If

                ' Reached only when no exception occurs. A failure goes to the handler with the
                ' page still dirty, so a later Apply tries again.
                SetPageDirty(False)
            End If
        Catch ex As Exception
            'The following code provides common error handling
            FENDEVEXExceptionHandler.HandledExceptionManager.ShowDialog("An error has occured while attempting to apply page index properties." & vbCrLf, "", "", ex, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, FENDEVEXExceptionHandler.HandledExceptionManager.UserErrorDefaultButton.Default)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing needs undoing, because edits live only in the copied property set and reach the
    ''' element only through Apply.
    ''' </summary>
    Public Sub Cancel() Implements IComPropertyPage.Cancel
        If m_dirtyFlag Then
            SetPageDirty(False)
        End If
    End Sub

    ''' <summary>
    ''' Releases the page's references and then disposes the control, so this instance has no window
    ''' after it returns.
    ''' </summary>
    Public Sub Deactivate() Implements IComPropertyPage.Deactivate
        m_PageIndexProperties = Nothing
        m_PageIndexElement = Nothing
        m_pDataFrames = Nothing
        m_pIndexLayers = Nothing
        m_pAnnotationLayers = Nothing
        m_pDataFrame = Nothing
        m_pMapSeriesManager = Nothing
        m_pExpressionBuilder = Nothing

        m_pColumnsProperties = Nothing
        m_pColumnDisplayOrder = Nothing
        m_pColumnSortOrder = Nothing

        m_pTmpColumnFontSymbol = Nothing
        m_pTmpBackgroundSymbol = Nothing
        m_pTmpAlternateBackgroundSymbol = Nothing
        m_pTmpBreakFontSymbol = Nothing
        m_pTmpTitleFontSymbol = Nothing
        m_pTmpTitleBackgroundSymbol = Nothing

        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' The "1" suffix avoids a clash with UserControl.Height while still implementing the interface
    ''' member. Width1, Show1 and Hide1 follow the same pattern.
    ''' </summary>
    Public ReadOnly Property Height1() As Integer Implements IComPropertyPage.Height
        Get
            Return Me.Height
        End Get
    End Property
    ''' <summary>
    ''' A context ID of zero and an empty help file mean the page offers no help.
    ''' </summary>
    Public ReadOnly Property HelpContextID(ByVal controlID As Integer) As Integer Implements IComPropertyPage.HelpContextID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IComPropertyPage.HelpFile
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Show and Hide do nothing; the page's work happens in Activate, Apply and Deactivate.
    ''' </summary>
    Public Sub Hide1() Implements IComPropertyPage.Hide
    End Sub

    Public ReadOnly Property IsPageDirty() As Boolean Implements IComPropertyPage.IsPageDirty
        Get
            Return m_dirtyFlag
        End Get
    End Property

    Public WriteOnly Property PageSite() As IComPropertyPageSite Implements IComPropertyPage.PageSite
        Set(ByVal value As IComPropertyPageSite)
            m_pageSite = value
        End Set
    End Property

    ''' <summary>
    ''' The priority is always 0 and the setter ignores its value, as the Title setter does.
    ''' </summary>
    Public Property Priority() As Integer Implements IComPropertyPage.Priority
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Unlike Applies, this loop does not stop early, so with several qualifying elements the last
    ''' one becomes m_PageIndexElement.
    ''' </summary>
    Public Sub SetObjects(ByVal objects As ISet) Implements IComPropertyPage.SetObjects
        If objects Is Nothing Then Exit Sub
        If objects.Count = 0 Then Exit Sub

        objects.Reset()
        Dim obj As Object = objects.Next
        Do Until obj Is Nothing
            If TypeOf obj Is IGroupElement Then
                If HasPageIndexProperties(obj) Then
                    m_PageIndexElement = obj
                    Dim pProperties As IPropertySet = GetPageIndexProperties(obj)

                    '   'keep copy of properities
                    Dim pCopy As IObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
                    ' Edits are made on this copy, so the element is untouched until Apply.
                    m_PageIndexProperties = pCopy.Copy(pProperties)
                End If
            End If
            obj = objects.Next
        Loop

    End Sub

    Public Sub Show1() Implements IComPropertyPage.Show
    End Sub

    Public Property Title() As String Implements IComPropertyPage.Title
        Get
            Return m_pageTitle
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public ReadOnly Property Width1() As Integer Implements IComPropertyPage.Width
        Get
            Return Me.Width
        End Get
    End Property

    ''' <summary>
    ''' True while SetupForActivation loads the fields and fills the controls; it starts True until
    ''' the first activation completes.
    ''' </summary>
    Private m_bInitializing As Boolean = True

    Private Sub SetupForActivation()
        m_bInitializing = True

        'get settings
        m_sDataFrameName = m_PageIndexProperties.GetProperty("DataFrameName")
        m_sLayerName = m_PageIndexProperties.GetProperty("LayerName")
        m_lListingSource = m_PageIndexProperties.GetProperty("ListingSource")
        m_lSelectionOption = m_PageIndexProperties.GetProperty("SelectionOption") 'selection of index polygons

        m_pColumnNames = m_PageIndexProperties.GetProperty("ColumnNames")
        Dim pProperties As IPropertySet = m_PageIndexProperties.GetProperty("ColumnsProperties")
        Dim pCopy As IObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        ' Only the column properties are copied here. ColumnNames, ColumnDisplayOrder and
        ' ColumnSortOrder are referenced directly from m_PageIndexProperties.
        m_pColumnsProperties = pCopy.Copy(pProperties)
        m_bDisplayLeftToRight = m_PageIndexProperties.GetProperty("DisplayLeftToRight")
        m_pColumnDisplayOrder = m_PageIndexProperties.GetProperty("ColumnDisplayOrder")
        m_bSortColumns = m_PageIndexProperties.GetProperty("SortColumns")
        m_pColumnSortOrder = m_PageIndexProperties.GetProperty("ColumnSortOrder")
        m_bSortAscending = m_PageIndexProperties.GetProperty("SortAscending")

        m_bRepeatColumns = m_PageIndexProperties.GetProperty("RepeatColumns")
        m_dRepeatSpacing = m_PageIndexProperties.GetProperty("RepeatSpacing")

        m_bCombineListings = m_PageIndexProperties.GetProperty("CombineListings")
        m_bCombineWithNewLine = m_PageIndexProperties.GetProperty("CombineWithNewLine")
        m_sCombineDelimeter = m_PageIndexProperties.GetProperty("CombineDelimeter")
        m_bCombineFirstAndLast = m_PageIndexProperties.GetProperty("CombineFirstAndLast")

        m_bClearRepeatingText = m_PageIndexProperties.GetProperty("ClearRepeatingText")
        m_bAddStartingBreak = m_PageIndexProperties.GetProperty("AddStartingBreak")

        m_bWrapText = m_PageIndexProperties.GetProperty("WrapText")

        m_bIndexCenterOnly = m_PageIndexProperties.GetProperty("IndexCenterOnly")
        ' Version 1 sets are given AllowFrameExpansion = False without reading the key, while
        ' version 2 or later reads it. For example, Version 3 reads the stored value. A version
        ' below 1 leaves the field as it was.
        Dim iVersion As Integer = m_PageIndexProperties.GetProperty("Version")
        If iVersion = 1 Then
            m_bAllowFrameExpansion = False
        ElseIf iVersion >= 2 Then
            m_bAllowFrameExpansion = m_PageIndexProperties.GetProperty("AllowFrameExpansion")
        End If

        ' Every validity flag starts False before PopulateForm runs.
        m_bValidDataFrame = False
        m_bValidLayer = False
        m_bValidColumnDefinitions = False
        m_bValidSizing = False

        PopulateForm()

        m_bInitializing = False
        ' The selection handler is called directly, after m_bInitializing is cleared, so it runs
        ' as it would for a user's selection of the current column.
        If lstListingColumns.Items.Count > 0 Then lstListingColumns_SelectedIndexChanged(lstListingColumns, New System.EventArgs())

        'set page view
        SSTabPageIndexProperties.SelectedIndex = 0
        SSTabColumnProps.SelectedIndex = 0

        'disable properties not available for license level
        Dim lastLicense As Boolean = False
        ' lastLicense is reset before each call. A level below 2 disables the whole tab control,
        ' and a level below 3 disables Add and Remove, so level 2 gives enabled tabs with Add and
        ' Remove disabled.
        If LicenseLevel(lastLicense) < 2 Then
            SSTabPageIndexProperties.Enabled = False
        Else
            SSTabPageIndexProperties.Enabled = True
        End If

        lastLicense = False
        If LicenseLevel(lastLicense) < 3 Then
            cmdAdd.Enabled = False
            cmdRemove.Enabled = False
        Else
            cmdAdd.Enabled = True
            cmdRemove.Enabled = True
        End If

        ' Repaints the page after all the controls have been set.
        Me.Refresh()

        m_bInitializing = False
    End Sub

End Class
