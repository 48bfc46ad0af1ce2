' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): the active explorer and the
' items selected in it, and an item's own window. Every New Application attaches to the one running
' Outlook, as COM does.
Namespace Microsoft.Office.Interop.Outlook

  Public Class Application
    Private Shared ReadOnly running As New Explorer

    Public ReadOnly Property ActiveExplorer As Explorer
      Get
        Return running
      End Get
    End Property
  End Class

  Public Class Explorer
    Public ReadOnly Property Selection As New Selection

    Public Sub ClearSelection()
      Selection.items.Clear()
    End Sub

    Public Sub AddToSelection(ByVal item As Object)
      Selection.items.Add(item)
    End Sub
  End Class

  ''' <summary>
  ''' The selected items, numbered from 1.
  ''' </summary>
  Public Class Selection
    Friend ReadOnly items As New List(Of Object)

    Public ReadOnly Property Count As Integer
      Get
        Return items.Count
      End Get
    End Property

    Public Function Item(ByVal index As Object) As Object
      Return items(CInt(index) - 1)
    End Function
  End Class

  Public Class ContactItem
    Public Property BusinessTelephoneNumber As String = ""
    Public Property HomeTelephoneNumber As String = ""
    Public Property MobileTelephoneNumber As String = ""
  End Class

  Public Class MailItem
  End Class

  ''' <summary>
  ''' The window of one item, opened by the user.
  ''' </summary>
  Public Class Inspector
    Public ReadOnly Property CurrentItem As Object

    Public Sub New(ByVal item As Object)
      CurrentItem = item
    End Sub
  End Class

End Namespace
