' Stand-in for the VSTO ribbon designer types (Microsoft.Office.Tools.Ribbon): ribbons, tabs, groups,
' buttons and menus that hold what the add-ins set. The host's actions (a click, opening a menu) are
' the only members beyond those that the add-ins use.
Imports System.ComponentModel

Namespace Microsoft.Office.Tools.Ribbon

  Public Enum RibbonControlIdType
    Custom
    Office
  End Enum

  Public Class RibbonControlEventArgs
    Inherits EventArgs
  End Class

  Public Class RibbonUIEventArgs
    Inherits EventArgs
  End Class

  ''' <summary>
  ''' Makes the controls, and keeps every ribbon made with it.
  ''' </summary>
  Public Class RibbonFactory
    Friend ReadOnly Ribbons As New List(Of RibbonBase)

    Public Function CreateRibbonTab() As RibbonTab
      Return New RibbonTab
    End Function

    Public Function CreateRibbonGroup() As RibbonGroup
      Return New RibbonGroup
    End Function

    Public Function CreateRibbonButton() As RibbonButton
      Return New RibbonButton
    End Function

    Public Function CreateRibbonMenu() As RibbonMenu
      Return New RibbonMenu
    End Function
  End Class

  Public Class RibbonComponent
    Inherits Component

    Public Property Name As String

    Public Sub SuspendLayout()
    End Sub

    Public Sub ResumeLayout(ByVal performLayout As Boolean)
    End Sub

    Public Sub PerformLayout()
    End Sub
  End Class

  Public Class RibbonBase
    Inherits RibbonComponent

    Public Property RibbonType As String
    Public ReadOnly Property Tabs As New List(Of RibbonTab)
    Protected ReadOnly Property Factory As RibbonFactory
    Friend window As Object

    ''' <summary>
    ''' The Outlook window (Explorer or Inspector) that shows this ribbon; Nothing in other hosts.
    ''' </summary>
    Public ReadOnly Property Context As Object
      Get
        Return window
      End Get
    End Property

    Public Event Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs)

    Public Sub New(ByVal factory As RibbonFactory)
      Me.Factory = factory
      factory.Ribbons.Add(Me)
    End Sub

    Friend Sub OnLoad()
      RaiseEvent Load(Me, New RibbonUIEventArgs)
    End Sub
  End Class

  Public Class RibbonControlId
    Public Property ControlIdType As RibbonControlIdType
    Public Property OfficeId As String
  End Class

  Public Class RibbonControl
    Inherits RibbonComponent

    Public Property Label As String
    Public Property ControlSize As Global.Microsoft.Office.Core.RibbonControlSize
    Public Property OfficeImageId As String
    Public Property ScreenTip As String
    Public Property ShowImage As Boolean
    Public Property SuperTip As String
  End Class

  Public Class RibbonTab
    Inherits RibbonControl

    Public ReadOnly Property ControlId As New RibbonControlId
    Public ReadOnly Property Groups As New List(Of RibbonGroup)
  End Class

  Public Class RibbonGroup
    Inherits RibbonControl

    Public ReadOnly Property Items As New List(Of RibbonControl)
  End Class

  Public Class RibbonButton
    Inherits RibbonControl

    Public Event Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)

    ''' <summary>
    ''' The user clicks this button.
    ''' </summary>
    Public Sub PerformClick()
      RaiseEvent Click(Me, New RibbonControlEventArgs)
    End Sub
  End Class

  Public Class RibbonMenu
    Inherits RibbonControl

    Public Property Dynamic As Boolean
    Public ReadOnly Property Items As New List(Of RibbonControl)

    Public Event ItemsLoading(ByVal sender As Object, ByVal e As RibbonControlEventArgs)

    ''' <summary>
    ''' The user opens this menu; a dynamic menu loads its items first.
    ''' </summary>
    Public Function Open() As List(Of RibbonControl)
      If Dynamic Then RaiseEvent ItemsLoading(Me, New RibbonControlEventArgs)
      Return Items
    End Function
  End Class

  ''' <summary>
  ''' The add-in's ribbons, by type.
  ''' </summary>
  Public Class RibbonCollectionBase
    Private ReadOnly factory As RibbonFactory

    Protected Sub New(ByVal factory As RibbonFactory)
      Me.factory = factory
    End Sub

    Protected Function GetRibbon(Of T As RibbonBase)() As T
      Return factory.Ribbons.OfType(Of T)().FirstOrDefault(Function(r) r.GetType() Is GetType(T))
    End Function

    ''' <summary>
    ''' This host has one window of each kind, so the ribbons of any window are all of them.
    ''' </summary>
    Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(ByVal context As Object) As T
      Return DirectCast(CObj(Me), T)
    End Function
  End Class

End Namespace
