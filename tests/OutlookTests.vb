Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Ribbon
Imports OfficeStandIn
Imports Xunit

''' <summary>
''' The contact and main window menus, dialing from them, and the dial rules of RibbonContactTel's
''' handler, through ThisAddIn as the host stand-in loads it.
''' </summary>
Public Class OutlookTests
  Inherits KeepsSettings

  Private Shared ReadOnly outlook As New Microsoft.Office.Interop.Outlook.Application
  Private Shared ReadOnly host As New AddInHost(GetType(OutlookDialer.ThisAddIn).Assembly, outlook, outlook.ActiveExplorer)

  Private Shared Function Contact(ByVal business As String, ByVal home As String, ByVal mobile As String) As ContactItem
    Return New ContactItem With {.BusinessTelephoneNumber = business, .HomeTelephoneNumber = home, .MobileTelephoneNumber = mobile}
  End Function

  ''' <summary>
  ''' Selects items in the main window and opens the ダイヤル発信 menu on the ribbon of tab in window.
  ''' </summary>
  Private Shared Function OpenMenu(ByVal tab As String, ByVal window As Object, ByVal ParamArray items As Object()) As RibbonButton()
    ' Clearing first means only the items passed in are selected; a call with no items leaves
    ' nothing selected.
    outlook.ActiveExplorer.ClearSelection()
    For Each item As Object In items
      outlook.ActiveExplorer.AddToSelection(item)
    Next
    ' Cast throws if the opened menu holds anything other than buttons.
    Return CType(host.FindControl(tab, "電話", "ダイヤル発信", window), RibbonMenu).Open().Cast(Of RibbonButton)().ToArray()
  End Function

  ''' <summary>
  ''' Opens the window of contact and the ダイヤル発信 menu on its ribbon.
  ''' </summary>
  Private Shared Function OpenContactMenu(ByVal contact As ContactItem) As RibbonButton()
    Dim window As New Inspector(contact)
    host.OpenWindow(window)
    ' No items are passed, so the main window's selection is empty and the menu can only draw on
    ' the contact window.
    Return OpenMenu("TabContact", window)
  End Function

  <Fact>
  Sub ContactMenuListsEachNumberOfItsContactOnEachOpening()
    Dim window As New Inspector(Contact("03-1111-2222", "03-3333-4444", "090-5555-6666"))
    host.OpenWindow(window)
    ' The first opening selects a different contact in the main window. The second opening must
    ' still list only the window's own contact, so the menu is rebuilt from that contact each time
    ' it opens.
    OpenMenu("TabContact", window, Contact("03-9999-0000", "", ""))
    Assert.Equal({"勤務先電話: 03-1111-2222", "自宅電話: 03-3333-4444", "携帯電話: 090-5555-6666"},
                 OpenMenu("TabContact", window).Select(Function(b) b.Label))
  End Sub

  <Fact>
  Sub ClickingANumberDialsItsDigits()
    ' Only the home number is filled in, and empty numbers get no button, so buttons(0) is the
    ' home number.
    Dim buttons As RibbonButton() = OpenContactMenu(Contact("", "(03) 3333-4444", ""))
    Assert.Equal({"0333334444"}, Dialed(Sub() buttons(0).PerformClick()))
  End Sub

  <Fact>
  Sub MainWindowMenuListsAndDialsTheSelectedContactsNumbers()
    ' The MailItem and the empty numbers give no buttons, which leaves two; buttons(1) is the
    ' second contact's mobile number.
    Dim buttons As RibbonButton() = OpenMenu("TabContacts", outlook.ActiveExplorer, Contact("03-1111-2222", "", ""), New MailItem, Contact("", "", "090-5555-6666"))
    Assert.Equal({"勤務先電話: 03-1111-2222", "携帯電話: 090-5555-6666"}, buttons.Select(Function(b) b.Label))
    Assert.Equal({"09055556666"}, Dialed(Sub() buttons(1).PerformClick()))
  End Sub

  <Fact>
  Sub DialogOneWithNoDialsNothing()
    OutlookDialer.Common.IniSetDialog("1")
    Dim buttons As RibbonButton() = OpenContactMenu(Contact("03-1111-2222", "", ""))
    Dim shown As Integer
    ' With 0 expected numbers, Dialed waits two seconds, so a dial after No would still be caught.
    Assert.Empty(Dialed(Sub() shown = Answering(DialogResult.No, Sub() buttons(0).PerformClick()), 0))
    Assert.Equal(1, shown)
  End Sub

  <Fact>
  Sub AMissingDialerIsReportedAndNothingIsDialed()
    OutlookDialer.Common.WritePrivateProfileString("global", "method", "Missing", ExeIni)
    Dim buttons As RibbonButton() = OpenContactMenu(Contact("03-1111-2222", "", ""))
    Dim shown As Integer
    Assert.Empty(Dialed(Sub() shown = Answering(DialogResult.OK, Sub() buttons(0).PerformClick()), 0))
    Assert.Equal(1, shown)
  End Sub
End Class
