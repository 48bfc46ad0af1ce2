Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports OfficeStandIn
Imports Xunit

''' <summary>
''' The cell menu item at start-up, dialing from it and from the Home tab, and the dial rules, through
''' ThisAddIn as the host stand-in loads it.
''' </summary>
Public Class ExcelTests
  Inherits KeepsSettings

  Private excel As Microsoft.Office.Interop.Excel.Application
  Private host As AddInHost

  ''' <summary>
  ''' Starts Excel with the add-in. Each test is a new Excel process, whose add-in starts with its
  ''' Globals empty.
  ''' </summary>
  Private Sub StartExcel()
    Dim addIn As Assembly = GetType(ExcelAddIn.ThisAddIn).Assembly
    ' Clears every non-public static field of the add-in's Globals type. The add-in assembly stays
    ' loaded for the whole run, so without this a previous test's state would carry over.
    For Each field As FieldInfo In addIn.GetType("ExcelAddIn.Globals").GetFields(BindingFlags.NonPublic Or BindingFlags.Static)
      field.SetValue(Nothing, Nothing)
    Next
    excel = New Microsoft.Office.Interop.Excel.Application
    host = New AddInHost(addIn, excel)
  End Sub

  Private Function Cell(ByVal value As Object) As Range
    ' Always writes B2 of the active sheet and returns that cell, so a second call overwrites the
    ' first call's value.
    Dim target As Range = CType(excel.ActiveSheet, Worksheet).Range("B2")
    target.Value = value
    Return target
  End Function

  Private Sub DialFromMenu(ByVal target As Range)
    Dim controls As CommandBarControls = excel.RightClick(target).Controls
    ' CommandBarControls counts from 1, hence Range(1, Count). Single fails the test if no
    ' control, or more than one, has the caption.
    Dim item As CommandBarButton = Enumerable.Range(1, controls.Count).Select(Function(i) controls(i)).Single(Function(c) c.Caption = "ダイヤル発信")
    item.Execute()
  End Sub

  Private Sub DialFromRibbon(ByVal target As Range)
    ' The Home tab button works on the active cell, so the target is activated first; the menu
    ' path right-clicks the target instead.
    target.Activate()
    CType(host.FindControl("TabHome", "電話", "ダイヤル発信"), RibbonButton).PerformClick()
  End Sub

  <Fact>
  Sub StartupAddsTheDialItemLastToTheCellMenu()
    StartExcel()
    Dim controls As CommandBarControls = excel.CommandBars("Cell").Controls
    ' Because indexes start at 1, index Count is the last control.
    Dim item As CommandBarButton = controls(controls.Count)
    Assert.Equal({"ダイヤル発信", "D", "568"}, {item.Caption, item.Tag, item.FaceId.ToString()})
    ' With the default position the item goes last, and the first control does not gain a group
    ' line.
    Assert.False(controls(1).BeginGroup)
  End Sub

  <Fact>
  Sub CellMenuDialsTheDigitsTheCellShows()
    StartExcel()
    ' Only the digits are dialed: "(03) 1234-5678" becomes "0312345678".
    Assert.Equal({"0312345678"}, Dialed(Sub() DialFromMenu(Cell("(03) 1234-5678"))))
  End Sub

  <Fact>
  Sub HomeTabButtonDialsTheActiveCellsDigits()
    StartExcel()
    Assert.Equal({"0451112222"}, Dialed(Sub() DialFromRibbon(Cell("045-111-2222"))))
  End Sub

  <Fact>
  Sub PositionZeroPutsTheItemFirstAndTheOldFirstStartsAGroup()
    ' The position is set before StartExcel, because the cell menu checked here is the one built
    ' when the add-in starts.
    ExcelAddIn.Common.IniSetPosition("0")
    StartExcel()
    Dim controls As CommandBarControls = excel.CommandBars("Cell").Controls
    Assert.Equal("ダイヤル発信", controls(1).Caption)
    Assert.True(controls(2).BeginGroup)
  End Sub

  <Fact>
  Sub DialogOneAsksFirstAndNoDialsNothing()
    ExcelAddIn.Common.IniSetDialog("1")
    StartExcel()
    Dim shown As Integer
    ' Passing 0 makes Dialed wait the full two seconds, so a late dial would still show up. The
    ' single question box is answered No.
    Assert.Empty(Dialed(Sub() shown = Answering(DialogResult.No, Sub() DialFromMenu(Cell("03-1234-5678"))), 0))
    Assert.Equal(1, shown)
    Assert.Equal({"0312345678"}, Dialed(Sub() shown = Answering(DialogResult.Yes, Sub() DialFromRibbon(Cell("03-1234-5678")))))
    Assert.Equal(1, shown)
  End Sub

  <Fact>
  Sub AMissingDialerIsReportedAndNothingIsDialed()
    ' "Missing" is written as the method into the ini beside the test program. Each dial attempt
    ' is then reported in a box, so both paths give two boxes.
    ExcelAddIn.Common.WritePrivateProfileString("global", "method", "Missing", ExeIni)
    StartExcel()
    Dim shown As Integer
    Assert.Empty(Dialed(Sub()
                          shown = Answering(DialogResult.OK, Sub()
                                                               DialFromMenu(Cell("03-1234-5678"))
                                                               DialFromRibbon(Cell("03-1234-5678"))
                                                             End Sub)
                        End Sub, 0))
    Assert.Equal(2, shown)
  End Sub

  <Fact>
  Sub ACellWithoutDigitsDialsNothing()
    StartExcel()
    Assert.Empty(Dialed(Sub()
                          DialFromMenu(Cell("なし"))
                          ' A cell with text but no digits, and an empty cell, must both dial
                          ' nothing.
                          DialFromRibbon(Cell(Nothing))
                        End Sub, 0))
  End Sub
End Class
