' Stand-in for the Office core library (Microsoft.Office.Core): the command bars that hold Excel's
' cell right-click menu, and the ribbon control sizes, with only the members that the add-ins use.
Namespace Microsoft.Office.Core

  Public Enum MsoControlType
    msoControlButton
  End Enum

  Public Enum MsoButtonStyle
    msoButtonIconAndCaption
  End Enum

  Public Enum RibbonControlSize
    RibbonControlSizeLarge
  End Enum

  ''' <summary>
  ''' The host's command bars by name, e.g. "Cell" for the cell right-click menu.
  ''' </summary>
  Public Class CommandBars
    Private ReadOnly bars As New Dictionary(Of String, CommandBar)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal index As Object) As CommandBar
      Get
        Return bars(CStr(index))
      End Get
    End Property

    Public Function Add(ByVal name As String) As CommandBar
      bars(name) = New CommandBar
      Return bars(name)
    End Function
  End Class

  Public Class CommandBar
    Public ReadOnly Property Controls As New CommandBarControls
  End Class

  ''' <summary>
  ''' The items of a command bar, numbered from 1.
  ''' </summary>
  Public Class CommandBarControls
    Private ReadOnly items As New List(Of CommandBarControl)

    Default Public ReadOnly Property Item(ByVal index As Object) As CommandBarControl
      Get
        Return items(CInt(index) - 1)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return items.Count
      End Get
    End Property

    ''' <summary>
    ''' Adds a button before the item numbered Before, or at the end. Buttons are the only type
    ''' asked for.
    ''' </summary>
    Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing,
                        Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing,
                        Optional ByVal Temporary As Object = Nothing) As CommandBarControl
      Dim control As New CommandBarButton
      items.Insert(If(Before Is Nothing, items.Count, CInt(Before) - 1), control)
      Return control
    End Function
  End Class

  Public Class CommandBarControl
    Public Property Caption As String
    Public Property Tag As String
    Public Property BeginGroup As Boolean
  End Class

  Public Class CommandBarButton
    Inherits CommandBarControl

    Public Property Style As MsoButtonStyle
    Public Property FaceId As Integer

    Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    ''' <summary>
    ''' The user picks this item: raises Click.
    ''' </summary>
    Public Sub Execute()
      Dim cancelDefault As Boolean
      RaiseEvent Click(Me, cancelDefault)
    End Sub
  End Class

End Namespace
