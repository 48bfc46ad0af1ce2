' Adds a large dial button to a group on Excel's built-in Home tab for workbooks. When the button
' is clicked, the digits of the active cell are sent to an external executable. The click handler
' builds the executable path from a settings value and shows a message and stops if the file is
' missing. It then strips every non-digit from the cell value and starts the program with those
' digits, asking first when the dialog setting is 1.
Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports ExcelAddIn.Common
Imports Microsoft.Office.Tools.Ribbon

Public Class RibbonHomeTab
  Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

  <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Public Sub New(ByVal container As System.ComponentModel.IContainer)
    MyClass.New()

    'Windows フォーム デザイナーでの作業をサポートするために必要です。
    If (container IsNot Nothing) Then
      container.Add(Me)
    End If

  End Sub

  <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Public Sub New()
    ' Uses the factory stored in Globals, so this constructor can run only after the add-in's
    ' constructor has set it.
    MyBase.New(Globals.Factory.GetRibbonFactory())

    'この呼び出しは、Windows フォーム デザイナーで必要です。
    InitializeComponent()

  End Sub

  'コンポーネント デザイナーで必要です。
  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.tabTel = Me.Factory.CreateRibbonTab
    Me.grpTel = Me.Factory.CreateRibbonGroup
    Me.btnDial = Me.Factory.CreateRibbonButton
    Me.tabTel.SuspendLayout()
    Me.grpTel.SuspendLayout()
    Me.SuspendLayout()
    '
    'tabTel
    '
    Me.tabTel.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
    Me.tabTel.ControlId.OfficeId = "TabHome"
    Me.tabTel.Groups.Add(Me.grpTel)
    Me.tabTel.Label = "TabHome"
    Me.tabTel.Name = "tabTel"
    '
    'grpTel
    '
    Me.grpTel.Items.Add(Me.btnDial)
    Me.grpTel.Label = "電話"
    Me.grpTel.Name = "grpTel"
    '
    'btnDial
    '
    Me.btnDial.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
    Me.btnDial.Label = "ダイヤル発信"
    Me.btnDial.Name = "btnDial"
    Me.btnDial.OfficeImageId = "ContactCardCallComputer"
    Me.btnDial.ScreenTip = "ダイヤル発信"
    Me.btnDial.ShowImage = True
    Me.btnDial.SuperTip = "指定したセル内の数字を電話番号とし、電話機からダイヤル発信を行います。"
    '
    'RibbonHomeTab
    '
    Me.Name = "RibbonHomeTab"
    Me.RibbonType = "Microsoft.Excel.Workbook"
    Me.Tabs.Add(Me.tabTel)
    Me.tabTel.ResumeLayout(False)
    Me.tabTel.PerformLayout()
    Me.grpTel.ResumeLayout(False)
    Me.grpTel.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents tabTel As Microsoft.Office.Tools.Ribbon.RibbonTab
  Friend WithEvents grpTel As Microsoft.Office.Tools.Ribbon.RibbonGroup
  Friend WithEvents btnDial As Microsoft.Office.Tools.Ribbon.RibbonButton

  Private Sub btnDial_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnDial.Click
    ' TryCast yields Nothing when the active sheet is not a worksheet, e.g. a chart sheet, and
    ' then nothing is dialed.
    Dim objSheet As Microsoft.Office.Interop.Excel.Worksheet = TryCast(Globals.ThisAddIn.Application.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)
    Dim objCell As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveWindow.ActiveCell

    Dim exefile As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Dim setNo As String = ""

    exefile = exefile & Common.IniGetMethod & "Dialer.exe"

    If System.IO.File.Exists(exefile) = False Then
      MsgBox("必要なアプリケーションが見つかりません。再インストールを行ってください。" & vbCrLf & exefile)
      Return
    End If

    If objSheet IsNot Nothing Then
      ' Uses the cell's raw Value, so "03-1234-5678" gives 0312345678, while a number that is only
      ' formatted with leading zeros loses them. An empty cell gives an empty string, and no call
      ' is made.
      setNo = Regex.Replace(Convert.ToString(objCell.Value), "[^0-9]", "")
      If setNo.Length > 0 Then
        If Common.IniGetDialog() = 1 Then
          If MsgBox("ダイヤル [" & setNo & "] に発信します。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Process.Start(exefile, setNo)
          Else
            Return
          End If
        Else
          Process.Start(exefile, setNo)
        End If
      End If
    End If

  End Sub
End Class
