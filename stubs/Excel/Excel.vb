' Stand-in for Excel as a program: starts the Excel stand-in, loads ExcelAddIn beside it through the
' host's part, and does what a user would with each value:
'   Excel menu VALUE...    puts it in a cell, right-clicks the cell, prints the cell menu and picks ダイヤル発信
'   Excel ribbon VALUE...  puts it in a cell, makes the cell active and clicks Home > 電話 > ダイヤル発信
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Module Excel
  Function Main(ByVal args As String()) As Integer
    If args.Length = 0 OrElse (args(0) <> "menu" AndAlso args(0) <> "ribbon") Then
      Console.WriteLine("usage: Excel menu|ribbon VALUE...")
      Return 2
    End If
    Dim app As New Application
    Dim host As New OfficeStandIn.AddInHost(Reflection.Assembly.Load("ExcelAddIn"), app)
    For i As Integer = 1 To args.Length - 1
      Dim cell As Range = CType(app.ActiveSheet, Worksheet).Range("A" & i)
      cell.Value = args(i)
      Console.WriteLine("A" & i & " = " & args(i))
      If args(0) = "menu" Then
        Dim menu As CommandBar = app.RightClick(cell)
        Dim dial As CommandBarButton = Nothing
        For n As Integer = 1 To menu.Controls.Count
          If menu.Controls(n).BeginGroup Then Console.WriteLine("  ----")
          Console.WriteLine("  " & menu.Controls(n).Caption)
          If menu.Controls(n).Caption = "ダイヤル発信" Then dial = menu.Controls(n)
        Next
        dial.Execute()
      Else
        cell.Activate()
        CType(host.FindControl("TabHome", "電話", "ダイヤル発信"), RibbonButton).PerformClick()
      End If
    Next
    host.Close()
    Return 0
  End Function
End Module
