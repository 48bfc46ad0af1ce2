' Stand-in for the VSTO runtime's add-in types (Microsoft.Office.Tools and its Excel and Outlook
' factories, Microsoft.VisualStudio.Tools.Applications.Runtime): only the members that the add-ins
' use. AddInHost calls the loading steps in the order that VSTO does.
Namespace Microsoft.Office.Tools

  Public Class Factory
    Private ReadOnly ribbonFactory As New Ribbon.RibbonFactory

    Public Function GetRibbonFactory() As Ribbon.RibbonFactory
      Return ribbonFactory
    End Function
  End Class

  ''' <summary>
  ''' Cached document data. This host keeps none, so AddInBase.DataHost is Nothing.
  ''' </summary>
  Public Interface ICachedDataHost
    ReadOnly Property IsCacheInitialized As Boolean
    Sub FillCachedData(ByVal hostItem As Object)
    Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
    Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
    Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
  End Interface

  Public Class AddInBase
    Private ReadOnly serviceProvider As IServiceProvider

    Public Event Startup As EventHandler
    Public Event Shutdown As EventHandler

    Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider,
                      ByVal primaryCookie As String, ByVal identifier As String)
      Me.serviceProvider = serviceProvider
    End Sub

    Protected ReadOnly Property DataHost As ICachedDataHost

    ''' <summary>
    ''' The host's object, e.g. its Application, from the host's service provider.
    ''' </summary>
    Protected Function GetHostItem(Of T)(ByVal type As Type, ByVal primaryCookie As String) As T
      Return CType(serviceProvider.GetService(type), T)
    End Function

    Protected Friend Overridable Sub Initialize()
    End Sub

    Protected Friend Overridable Sub InitializeDataBindings()
    End Sub

    Protected Friend Overridable Sub FinishInitialization()
    End Sub

    Protected Sub OnStartup()
      RaiseEvent Startup(Me, EventArgs.Empty)
    End Sub

    Protected Friend Overridable Sub OnShutdown()
      RaiseEvent Shutdown(Me, EventArgs.Empty)
    End Sub

    Protected Sub BeginInit()
    End Sub

    Protected Sub EndInit()
    End Sub
  End Class

  ''' <summary>
  ''' Base of the add-in's task pane and smart tag collections; this host shows neither.
  ''' </summary>
  Public Class HostCollection
    Implements IDisposable

    Public Sub BeginInit()
    End Sub

    Public Sub EndInit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class

  Public Class CustomTaskPaneCollection
    Inherits HostCollection
  End Class

  Public Class SmartTagCollection
    Inherits HostCollection
  End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel

  Public Class ApplicationFactory
    Inherits Global.Microsoft.Office.Tools.Factory

    Public Function CreateCustomTaskPaneCollection(ByVal serviceProvider As IServiceProvider, ByVal hostContext As Object,
        ByVal primaryCookie As String, ByVal identifier As String, ByVal container As Object) As CustomTaskPaneCollection
      Return New CustomTaskPaneCollection
    End Function

    Public Function CreateSmartTagCollection(ByVal serviceProvider As IServiceProvider, ByVal hostContext As Object,
        ByVal primaryCookie As String, ByVal identifier As String, ByVal container As Object) As SmartTagCollection
      Return New SmartTagCollection
    End Function
  End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

  Public Class Factory
    Inherits Global.Microsoft.Office.Tools.Factory
  End Class

End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

  ''' <summary>
  ''' Marks the add-in class that the host starts.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Class)>
  Public NotInheritable Class StartupObjectAttribute
    Inherits Attribute

    Public Sub New(ByVal index As Integer)
    End Sub
  End Class

End Namespace
