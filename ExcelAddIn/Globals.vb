''' <summary>
''' Holds shared references to the add-in instance, the application factory and the ribbon
''' collection, so other classes can reach them without passing them around. The add-in and the
''' factory can each be set only once. The ribbon collection is built from the factory on first
''' access, so Factory must be set before Ribbons is read.
''' </summary>
<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")> _
Friend NotInheritable Class Globals

  Private Sub New()
    MyBase.New()
  End Sub

  Private Shared _ThisAddIn As ThisAddIn

  Friend Shared Property ThisAddIn() As ThisAddIn
    Get
      Return _ThisAddIn
    End Get
    Set(ByVal value As ThisAddIn)
      ' A second assignment throws NotSupportedException, so the first instance stays registered.
      If _ThisAddIn Is Nothing Then
        _ThisAddIn = value
      Else
        Throw New System.NotSupportedException
      End If
    End Set
  End Property

  Private Shared _factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory

  Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Excel.ApplicationFactory
    Get
      Return _factory
    End Get
    Set(ByVal value As Global.Microsoft.Office.Tools.Excel.ApplicationFactory)
      If _factory Is Nothing Then
        _factory = value
      Else
        Throw New System.NotSupportedException
      End If
    End Set
  End Property

  Private Shared _ThisRibbonCollection As ThisRibbonCollection

  Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
    Get
      If _ThisRibbonCollection Is Nothing Then
        _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
      End If
      Return _ThisRibbonCollection
    End Get
  End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
  Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

  <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Friend ReadOnly Property RibbonHomeTab() As RibbonHomeTab
    Get
      ' Returns the RibbonHomeTab instance that the base collection holds for that type.
      Return Me.GetRibbon(Of RibbonHomeTab)()
    End Get
  End Property

  Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
    MyBase.New(factory)
  End Sub
End Class
