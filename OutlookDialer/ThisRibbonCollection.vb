''' <summary>
''' Gives typed access to the add-in's ribbons: each property returns the ribbon of its class, and
''' the two default Item properties narrow the collection to the ribbons of one Inspector or
''' Explorer window. Every lookup goes through the base class's GetRibbon and
''' GetRibbonContextCollection, and the class keeps no fields of its own.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode(),
 System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")>
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Friend ReadOnly Property RibbonContactTel() As RibbonContactTel
        Get
            Return Me.GetRibbon(Of RibbonContactTel)()
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Friend ReadOnly Property RibbonExplorerTel() As RibbonExplorerTel
        Get
            Return Me.GetRibbon(Of RibbonExplorerTel)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class
