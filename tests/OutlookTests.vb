Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Ribbon
Imports OfficeStandIn
Imports Xunit

''' <summary>
''' O1, O2, O3 and the dial rules of RibbonContactTel's handler, through ThisAddIn as the host
''' stand-in loads it.
''' </summary>
Public Class OutlookTests
  Inherits KeepsSettings

  Private Shared ReadOnly host As New AddInHost(GetType(OutlookDialer.ThisAddIn).Assembly, New Microsoft.Office.Interop.Outlook.Application)

  Private Shared Function Contact(ByVal business As String, ByVal home As String, ByVal mobile As String) As ContactItem
    Return New ContactItem With {.BusinessTelephoneNumber = business, .HomeTelephoneNumber = home, .MobileTelephoneNumber = mobile}
  End Function

  ''' <summary>
  ''' Selects items in the main window and opens the ダイヤル発信 menu on the ribbon of tab.
  ''' </summary>
  Private Shared Function OpenMenu(ByVal tab As String, ByVal ParamArray items As Object()) As RibbonButton()
    Dim explorer As Explorer = New Microsoft.Office.Interop.Outlook.Application().ActiveExplorer
    explorer.ClearSelection()
    For Each item As Object In items
      explorer.AddToSelection(item)
    Next
    Return CType(host.FindControl(tab, "電話", "ダイヤル発信"), RibbonMenu).Open().Cast(Of RibbonButton)().ToArray()
  End Function

  <Fact>
  Sub ContactMenuListsEachNumberOfTheSelectedContactsOnEachOpening()
    Dim items As Object() = {Contact("03-1111-2222", "03-3333-4444", "090-5555-6666"), New MailItem, Contact("", "", "080-7777-8888")}
    OpenMenu("TabContact", items)
    Assert.Equal({"勤務先電話: 03-1111-2222", "自宅電話: 03-3333-4444", "携帯電話: 090-5555-6666", "携帯電話: 080-7777-8888"},
                 OpenMenu("TabContact", items).Select(Function(b) b.Label))
  End Sub

  <Fact>
  Sub ClickingANumberDialsItsDigits()
    Dim buttons As RibbonButton() = OpenMenu("TabContact", Contact("", "(03) 3333-4444", ""))
    Assert.Equal({"0333334444"}, Dialed(Sub() buttons(0).PerformClick()))
  End Sub

  <Fact>
  Sub MainWindowMenuListsAndDialsTheSame()
    Dim buttons As RibbonButton() = OpenMenu("TabContacts", Contact("03-1111-2222", "", ""), Contact("", "", "090-5555-6666"))
    Assert.Equal({"勤務先電話: 03-1111-2222", "携帯電話: 090-5555-6666"}, buttons.Select(Function(b) b.Label))
    Assert.Equal({"09055556666"}, Dialed(Sub() buttons(1).PerformClick()))
  End Sub

  <Fact>
  Sub DialogOneWithNoDialsNothing()
    OutlookDialer.Common.IniSetDialog("1")
    Dim buttons As RibbonButton() = OpenMenu("TabContact", Contact("03-1111-2222", "", ""))
    Dim shown As Integer
    Assert.Empty(Dialed(Sub() shown = Answering(DialogResult.No, Sub() buttons(0).PerformClick()), 0))
    Assert.Equal(1, shown)
  End Sub

  <Fact>
  Sub AMissingDialerIsReportedAndNothingIsDialed()
    OutlookDialer.Common.WritePrivateProfileString("global", "method", "Missing", ExeIni)
    Dim buttons As RibbonButton() = OpenMenu("TabContact", Contact("03-1111-2222", "", ""))
    Dim shown As Integer
    Assert.Empty(Dialed(Sub() shown = Answering(DialogResult.OK, Sub() buttons(0).PerformClick()), 0))
    Assert.Equal(1, shown)
  End Sub
End Class
