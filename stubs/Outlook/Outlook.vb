' Stand-in for Outlook as a program: starts the Outlook stand-in, loads OutlookDialer beside it
' through the host's part and selects the items in the main window. For contact, it opens each
' contact's window and the ダイヤル発信 menu of its ribbon; for explorer, the ダイヤル発信 menu of the
' main window's ribbon. It prints each menu's buttons and clicks each:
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
    Dim host As New OfficeStandIn.AddInHost(Reflection.Assembly.Load("OutlookDialer"), app, app.ActiveExplorer)
    app.ActiveExplorer.ClearSelection()
    For Each item As String In args.Skip(1)
      If item = "mail" Then
        app.ActiveExplorer.AddToSelection(New MailItem)
      Else
        Dim numbers As String() = (item & ";;").Split(";"c)
        Dim contact As New ContactItem With {.BusinessTelephoneNumber = numbers(0),
          .HomeTelephoneNumber = numbers(1), .MobileTelephoneNumber = numbers(2)}
        app.ActiveExplorer.AddToSelection(contact)
        If args(0) = "contact" Then
          Dim window As New Inspector(contact)
          host.OpenWindow(window)
          Dial(host.FindControl("TabContact", "電話", "ダイヤル発信", window))
        End If
      End If
    Next
    If args(0) = "explorer" Then Dial(host.FindControl("TabContacts", "電話", "ダイヤル発信", app.ActiveExplorer))
    host.Close()
    Return 0
  End Function

  Private Sub Dial(ByVal menu As RibbonMenu)
    Dim buttons As RibbonControl() = menu.Open().ToArray()
    Console.WriteLine("ダイヤル発信: " & buttons.Length & " buttons")
    For Each button As RibbonButton In buttons
      Console.WriteLine("  click " & button.Label)
      button.PerformClick()
    Next
  End Sub
End Module
