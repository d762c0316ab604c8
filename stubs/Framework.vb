' Stand-in for the host's ArcObjects libraries ESRI.ArcGIS.Framework, ESRI.ArcGIS.ArcMapUI and
' ESRI.ArcGIS.ADF (not to be had here): the application, its document and the registration of
' property pages. Only the types and members that LorvoNia, its example and its tests call.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.Framework

    Public Interface IComPropertyPageSite
        Sub PageChanged()
    End Interface

    Public Interface IComPropertyPage
        Function Activate() As Integer
        Function Applies(ByVal objects As ISet) As Boolean
        Sub Apply()
        Sub Cancel()
        Sub Deactivate()
        ReadOnly Property Height() As Integer
        ReadOnly Property HelpContextID(ByVal controlID As Integer) As Integer
        ReadOnly Property HelpFile() As String
        Sub Hide()
        ReadOnly Property IsPageDirty() As Boolean
        WriteOnly Property PageSite() As IComPropertyPageSite
        Property Priority() As Integer
        Sub SetObjects(ByVal objects As ISet)
        Sub Show()
        Property Title() As String
        ReadOnly Property Width() As Integer
    End Interface

    Public Interface ICommandItem
        Sub Execute()
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
    End Interface

    Public Interface IDocument
        ReadOnly Property CommandBars() As ICommandBars
    End Interface

    Public Interface IAnimationProgressor
        Sub Show()
        Sub Hide()
        Sub Play(Optional ByVal startFrame As Integer = 0, Optional ByVal endFrame As Integer = -1, Optional ByVal repeat As Integer = -1)
        Sub [Stop]()
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressAnimation() As IAnimationProgressor
    End Interface

    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        ReadOnly Property StatusBar() As IStatusBar
    End Interface

    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursorID As Object)
    End Interface

    ''' <summary>The running host application. Constructing one starts it: AppRef then answers for it.</summary>
    Public Class Application
        Implements IApplication

        Friend Shared Current As IApplication

        Public Sub New(ByVal Document As IDocument)
            Me.Document = Document
            Current = Me
        End Sub

        Public ReadOnly Property Document() As IDocument Implements IApplication.Document
        Public ReadOnly Property StatusBar() As IStatusBar = New StatusBar Implements IApplication.StatusBar
    End Class

    ''' <summary>The application the host started; creating one when none runs fails.</summary>
    <System.Runtime.InteropServices.ProgId("esriFramework.AppRef")>
    Public Class AppRef
        Implements IApplication

        Public Sub New()
            If Application.Current Is Nothing Then Throw New InvalidOperationException("No application is running.")
        End Sub

        Public ReadOnly Property Document() As IDocument Implements IApplication.Document
            Get
                Return Application.Current.Document
            End Get
        End Property

        Public ReadOnly Property StatusBar() As IStatusBar Implements IApplication.StatusBar
            Get
                Return Application.Current.StatusBar
            End Get
        End Property
    End Class

    Public Class StatusBar
        Implements IStatusBar

        Private ReadOnly m_pMessages As New Dictionary(Of Integer, String)

        Public ReadOnly Property ProgressAnimation() As IAnimationProgressor = New AnimationProgressor Implements IStatusBar.ProgressAnimation

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Return If(m_pMessages.ContainsKey(pane), m_pMessages(pane), "")
            End Get
            Set(ByVal value As String)
                m_pMessages(pane) = value
            End Set
        End Property
    End Class

    Public Class AnimationProgressor
        Implements IAnimationProgressor

        ''' <summary>
        ''' Show, Hide, Play and Stop do nothing here. In ArcMap they show, run, stop and hide the
        ''' progress animation in the status bar.
        ''' </summary>
        Public Sub Show() Implements IAnimationProgressor.Show
        End Sub

        Public Sub Hide() Implements IAnimationProgressor.Hide
        End Sub

        Public Sub Play(Optional ByVal startFrame As Integer = 0, Optional ByVal endFrame As Integer = -1, Optional ByVal repeat As Integer = -1) Implements IAnimationProgressor.Play
        End Sub

        Public Sub [Stop]() Implements IAnimationProgressor.Stop
        End Sub
    End Class

    ''' <summary>Commands found by the value of their UID.</summary>
    Public Class CommandBars
        Implements ICommandBars

        Private ReadOnly m_pCommands As New Dictionary(Of String, ICommandItem)

        Public Sub Register(ByVal uidValue As String, ByVal Command As ICommandItem)
            m_pCommands(uidValue) = Command
        End Sub

        Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
            Dim sValue As String = CStr(If(TypeOf identifier Is IUID, CType(identifier, IUID).Value, identifier))
            Return If(m_pCommands.ContainsKey(sValue), m_pCommands(sValue), Nothing)
        End Function
    End Class

    ''' <summary>Cursor 2 is the wait cursor; any other the default one.</summary>
    Public Class MouseCursor
        Implements IMouseCursor

        Public Sub SetCursor(ByVal cursorID As Object) Implements IMouseCursor.SetCursor
            System.Windows.Forms.Cursor.Current = If(CInt(cursorID) = 2, System.Windows.Forms.Cursors.WaitCursor, System.Windows.Forms.Cursors.Default)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property ActiveView() As IActiveView
        ReadOnly Property Maps() As IMaps
        ReadOnly Property PageLayout() As IPageLayout
    End Interface

    ''' <summary>The document: its maps and the page layout, which is the active view. The focus map
    ''' is the first map unless set.</summary>
    Public Class MxDocument
        Implements IMxDocument, ESRI.ArcGIS.Framework.IDocument

        Public ReadOnly Property Maps() As IMaps = New Maps Implements IMxDocument.Maps
        Public ReadOnly Property PageLayout() As IPageLayout = New PageLayout Implements IMxDocument.PageLayout
        Public ReadOnly Property CommandBars() As ESRI.ArcGIS.Framework.ICommandBars = New ESRI.ArcGIS.Framework.CommandBars Implements ESRI.ArcGIS.Framework.IDocument.CommandBars

        ''' <summary>
        ''' Here the active view is always the page layout. In ArcMap it is the focus map in data
        ''' view, and the page layout only in layout view.
        ''' </summary>
        Public ReadOnly Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
            Get
                Return CType(PageLayout, IActiveView)
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>The component category of element property pages. Register lists the class key
    ''' (HKEY_CLASSES_ROOT\CLSID\{guid}) under the category; Unregister takes it off.</summary>
    Public Class ElementPropertyPages
        Public Const CATID As String = "{B56A7C49-83D4-11D2-A2E9-080009B6F22B}"

        Public Shared Sub Register(ByVal regKey As String)
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(CategoryKey(regKey)).Close()
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKey(CategoryKey(regKey), False)
        End Sub

        Private Shared Function CategoryKey(ByVal regKey As String) As String
            Return regKey.Substring(regKey.IndexOf("\"c) + 1) & "\Implemented Categories\" & CATID
        End Function
    End Class

End Namespace
