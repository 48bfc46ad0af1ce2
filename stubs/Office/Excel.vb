' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): one sheet of cells, its window
' and active cell, and the cell right-click menu. The host's actions (a right-click on a cell) are
' the only members beyond those that the add-in uses.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

  Public Class Application
    Public ReadOnly Property CommandBars As New CommandBars
    Public ReadOnly Property ActiveWindow As New Window
    Public ReadOnly Property ActiveSheet As Object

    Public Event SheetBeforeRightClick(ByVal Sh As Object, ByVal Target As Range, ByRef Cancel As Boolean)

    ''' <summary>
    ''' Starts with an empty sheet whose A1 is active, and a cell menu holding a few built-in items.
    ''' </summary>
    Public Sub New()
      ActiveSheet = New Worksheet(ActiveWindow)
      Dim cellMenu As CommandBar = CommandBars.Add("Cell")
      For Each caption As String In {"切り取り(&T)", "コピー(&C)", "貼り付け(&P)"}
        cellMenu.Controls.Add(MsoControlType.msoControlButton).Caption = caption
      Next
    End Sub

    ''' <summary>
    ''' The user right-clicks a cell: it becomes active, SheetBeforeRightClick is raised, and the
    ''' cell menu opens unless a handler cancelled it (then Nothing).
    ''' </summary>
    Public Function RightClick(ByVal target As Range) As CommandBar
      Dim cancel As Boolean
      target.Activate()
      RaiseEvent SheetBeforeRightClick(ActiveSheet, target, cancel)
      Return If(cancel, Nothing, CommandBars("Cell"))
    End Function
  End Class

  Public Class Window
    Public Property ActiveCell As Range
  End Class

  Public Class Worksheet
    Private ReadOnly window As Window
    Private ReadOnly cells As New Dictionary(Of String, Range)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal window As Window)
      Me.window = window
      Range("A1").Activate()
    End Sub

    ''' <summary>
    ''' The cell at an address such as "B2".
    ''' </summary>
    Public ReadOnly Property Range(ByVal address As String) As Range
      Get
        If Not cells.ContainsKey(address) Then cells(address) = New Range(window)
        Return cells(address)
      End Get
    End Property
  End Class

  Public Class Range
    Private ReadOnly window As Window

    Friend Sub New(ByVal window As Window)
      Me.window = window
    End Sub

    Public Property Value As Object

    ''' <summary>
    ''' What the cell displays: its value as text.
    ''' </summary>
    Public ReadOnly Property Text As Object
      Get
        Return Convert.ToString(Value)
      End Get
    End Property

    Public Sub Activate()
      window.ActiveCell = Me
    End Sub
  End Class

End Namespace
