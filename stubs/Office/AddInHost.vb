' The host's part of loading an add-in, as the VSTO runtime does it: finds the class marked
' StartupObject, constructs it with its factory and this host as service provider, runs its
' initialization (so Startup), builds every ribbon class of the add-in for each window it opens and
' raises their Load.
' The Excel and Outlook start programs and the tests load the add-ins through it.
Imports System.Reflection
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Namespace OfficeStandIn

  Public Class AddInHost
    Implements IServiceProvider

    Private ReadOnly application As Object
    Private ReadOnly ribbonClasses As Type()
    Public ReadOnly Property AddIn As AddInBase
    Public ReadOnly Property Ribbons As New List(Of RibbonBase)

    ''' <summary>
    ''' Loads the add-in in addInAssembly into the host whose object model starts at application, and
    ''' opens the host's first window (in Outlook its main window, the Explorer).
    ''' </summary>
    Public Sub New(ByVal addInAssembly As Assembly, ByVal application As Object, Optional ByVal window As Object = Nothing)
      Me.application = application
      Dim types As Type() = addInAssembly.GetTypes()
      Dim constructor As ConstructorInfo = types.Single(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False)).GetConstructors().Single()
      Dim factory As Object = Activator.CreateInstance(constructor.GetParameters()(0).ParameterType)
      AddIn = CType(constructor.Invoke({factory, Me}), AddInBase)
      AddIn.Initialize()
      AddIn.InitializeDataBindings()
      AddIn.FinishInitialization()
      ribbonClasses = types.Where(Function(x) x.IsSubclassOf(GetType(RibbonBase)) AndAlso Not x.IsAbstract).ToArray()
      OpenWindow(window)
    End Sub

    ''' <summary>
    ''' The user opens a window (in Outlook an Explorer or an item's Inspector; elsewhere Nothing): it
    ''' gets a ribbon of each ribbon class, with the window as Context, and their Load is raised.
    ''' </summary>
    Public Sub OpenWindow(ByVal window As Object)
      For Each t As Type In ribbonClasses
        Dim ribbon As RibbonBase = CType(Activator.CreateInstance(t), RibbonBase)
        ribbon.window = window
        Ribbons.Add(ribbon)
        ribbon.OnLoad()
      Next
    End Sub

    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
      Return If(serviceType.IsInstanceOfType(application), application, Nothing)
    End Function

    ''' <summary>
    ''' The user finds a control on a ribbon of window: the tab with that Office id, its group and
    ''' control with those labels.
    ''' </summary>
    Public Function FindControl(ByVal tabOfficeId As String, ByVal groupLabel As String, ByVal label As String,
                                Optional ByVal window As Object = Nothing) As RibbonControl
      Return (From ribbon In Ribbons, tab In ribbon.Tabs, group In tab.Groups, control In group.Items
              Where ribbon.Context Is window AndAlso tab.ControlId.OfficeId = tabOfficeId AndAlso group.Label = groupLabel AndAlso control.Label = label
              Select control).Single()
    End Function

    ''' <summary>
    ''' The host closes.
    ''' </summary>
    Public Sub Close()
      AddIn.OnShutdown()
    End Sub
  End Class

End Namespace
