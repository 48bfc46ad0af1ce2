' The host's part of loading an add-in, as the VSTO runtime does it: finds the class marked
' StartupObject, constructs it with its factory and this host as service provider, runs its
' initialization (so Startup), builds every ribbon class of the add-in and raises their Load.
' The Excel and Outlook start programs and the tests load the add-ins through it.
Imports System.Reflection
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Namespace OfficeStandIn

  Public Class AddInHost
    Implements IServiceProvider

    Private ReadOnly application As Object
    Public ReadOnly Property AddIn As AddInBase
    Public ReadOnly Property Ribbons As New List(Of RibbonBase)

    ''' <summary>
    ''' Loads the add-in in addInAssembly into the host whose object model starts at application.
    ''' </summary>
    Public Sub New(ByVal addInAssembly As Assembly, ByVal application As Object)
      Me.application = application
      Dim types As Type() = addInAssembly.GetTypes()
      Dim constructor As ConstructorInfo = types.Single(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False)).GetConstructors().Single()
      Dim factory As Object = Activator.CreateInstance(constructor.GetParameters()(0).ParameterType)
      AddIn = CType(constructor.Invoke({factory, Me}), AddInBase)
      AddIn.Initialize()
      AddIn.InitializeDataBindings()
      AddIn.FinishInitialization()
      For Each t As Type In types.Where(Function(x) x.IsSubclassOf(GetType(RibbonBase)) AndAlso Not x.IsAbstract)
        Ribbons.Add(CType(Activator.CreateInstance(t), RibbonBase))
      Next
      Ribbons.ForEach(Sub(r) r.OnLoad())
    End Sub

    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
      Return If(serviceType.IsInstanceOfType(application), application, Nothing)
    End Function

    ''' <summary>
    ''' The user finds a control on a ribbon: the tab with that Office id, its group and control with
    ''' those labels.
    ''' </summary>
    Public Function FindControl(ByVal tabOfficeId As String, ByVal groupLabel As String, ByVal label As String) As RibbonControl
      Return (From ribbon In Ribbons, tab In ribbon.Tabs, group In tab.Groups, control In group.Items
              Where tab.ControlId.OfficeId = tabOfficeId AndAlso group.Label = groupLabel AndAlso control.Label = label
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
