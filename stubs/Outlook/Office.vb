' Stand-in for Office's ribbon types (Microsoft.Office.Core), the Office tools runtime that loads
' an Outlook add-in (Microsoft.Office.Tools…) and its StartupObject attribute: only the members
' ShowReminders calls, so that the add-in builds and runs without Office.

Namespace Global.Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal ribbonID As String) As String
    End Interface

    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
    End Interface
End Namespace

Namespace Global.Microsoft.VisualStudio.Tools.Applications.Runtime
    ''' <summary>Marks the class the runtime creates to start the add-in.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(ByVal index As Integer)
        End Sub
    End Class
End Namespace

Namespace Global.Microsoft.Office.Tools
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The cached data store of a document; an Outlook add-in has none.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal host As Object)
        Sub StartCaching(ByVal host As Object, ByVal memberName As String)
        Sub StopCaching(ByVal host As Object, ByVal memberName As String)
        Function IsCached(ByVal host As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal host As Object, ByVal memberName As String) As Boolean
    End Interface
End Namespace

Namespace Global.Microsoft.Office.Tools.Ribbon
    Public Class RibbonFactory
    End Class

    Public MustInherit Class RibbonCollectionBase
        Protected Sub New(ByVal factory As RibbonFactory)
        End Sub

        ''' <summary>The ribbons of one Outlook window, in a collection of the same type.</summary>
        Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(ByVal context As Object) As T
            ' The context argument is ignored in this stub: each call builds a new collection
            ' through the non-public constructor that takes a RibbonFactory, so two calls for the
            ' same window give two different objects.
            Return CType(Activator.CreateInstance(GetType(T), Global.System.Reflection.BindingFlags.Instance Or Global.System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {New RibbonFactory}, Nothing), T)
        End Function
    End Class
End Namespace

Namespace Global.Microsoft.Office.Tools.Outlook
    Public Interface IFormRegion
    End Interface

    Public MustInherit Class FormRegionCollectionBase
        Protected ReadOnly FormRegions As IList(Of IFormRegion)

        Protected Sub New(ByVal list As IList(Of IFormRegion))
            FormRegions = list
        End Sub
    End Class

    Public Class Factory
        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory
        End Function

        Public Function CreateCustomTaskPaneCollection(ByVal host As Object, ByVal hostContext As Object, ByVal primaryCookie As String, ByVal identifier As String, ByVal container As Object) As CustomTaskPaneCollection
            ' All five arguments are ignored in this stub, which returns an empty collection whose
            ' BeginInit, EndInit and Dispose do nothing.
            Return New CustomTaskPaneCollection
        End Function
    End Class

    ''' <summary>
    ''' The base of an Outlook add-in. The host calls Start, Ribbon and Shutdown; they run the
    ''' overridable steps in the order the Office runtime does.
    ''' </summary>
    Public MustInherit Class OutlookAddInBase
        Private ReadOnly serviceProvider As IServiceProvider

        Public Event Startup As EventHandler

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            Me.serviceProvider = serviceProvider
        End Sub

        Protected ReadOnly Property DataHost As ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        Protected Function GetHostItem(Of T)(ByVal type As Type, ByVal primaryCookie As String) As T
            Return CType(serviceProvider.GetService(type), T)
        End Function

        Public Function GetFormRegions() As IList(Of IFormRegion)
            ' This stub always returns a new empty list, so an add-in started by it has no form
            ' regions.
            Return New List(Of IFormRegion)
        End Function

        Public Function GetFormRegions(ByVal window As Object, ByVal collectionType As Type) As Object
            Return Activator.CreateInstance(collectionType, GetFormRegions())
        End Function

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
        End Sub

        Protected Overridable Function CreateRibbonExtensibilityObject() As Core.IRibbonExtensibility
            Return Nothing
        End Function

        Friend Sub Start()
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        Friend Function Ribbon() As Core.IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function

        Friend Sub Shutdown()
            OnShutdown()
        End Sub
    End Class
End Namespace
