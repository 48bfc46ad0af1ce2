' Stand-in for Outlook as a program: starts the Outlook stand-in, loads OutlookDialer beside it
' through the host's part, selects the items, opens the ダイヤル発信 menu of the contact window's or
' the main window's ribbon, prints its buttons and clicks each:
'   Outlook contact|explorer ITEM...   an ITEM is "business;home;mobile" (any may be empty) or mail
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Ribbon

Module Outlook
  Function Main(ByVal args As String()) As Integer
    If args.Length = 0 OrElse (args(0) <> "contact" AndAlso args(0) <> "explorer") Then
      Console.WriteLine("usage: Outlook contact|explorer ""business;home;mobile""|mail...")
      Return 2
    End If
    Dim app As New Application
    Dim host As New OfficeStandIn.AddInHost(Reflection.Assembly.Load("OutlookDialer"), app)
    app.ActiveExplorer.ClearSelection()
    For Each item As String In args.Skip(1)
      If item = "mail" Then
        app.ActiveExplorer.AddToSelection(New MailItem)
      Else
        Dim numbers As String() = (item & ";;").Split(";"c)
        app.ActiveExplorer.AddToSelection(New ContactItem With {.BusinessTelephoneNumber = numbers(0),
          .HomeTelephoneNumber = numbers(1), .MobileTelephoneNumber = numbers(2)})
      End If
    Next
    Dim menu As RibbonMenu = host.FindControl(If(args(0) = "contact", "TabContact", "TabContacts"), "電話", "ダイヤル発信")
    Dim buttons As RibbonControl() = menu.Open().ToArray()
    Console.WriteLine("ダイヤル発信: " & buttons.Length & " buttons")
    For Each button As RibbonButton In buttons
      Console.WriteLine("  click " & button.Label)
      button.PerformClick()
    Next
    host.Close()
    Return 0
  End Function
End Module
