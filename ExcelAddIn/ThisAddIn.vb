' Sets up the add-in's lifetime. At startup it adds a dial button to Excel's cell right-click
' menu. It remembers the range under each right-click, and when the button is clicked it dials the
' digits of that range's displayed text through the same external executable the ribbon uses. In
' the region at the end, the constructor stores the factory in Globals, Initialize fetches the
' Excel Application and registers this instance, and FinishInitialization raises Startup, which
' runs the menu setup.
Imports System
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.VisualBasic
Imports ExcelAddIn.Common
Imports Microsoft.Office.Tools

<StartupObject(0), _
 System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class ThisAddIn
  Inherits Microsoft.Office.Tools.AddInBase

  ''' <summary>
  ''' Declared WithEvents so that the button's Click is handled by ClickToDial_Click.
  ''' </summary>
  Private WithEvents ClickToDial As Microsoft.Office.Core.CommandBarButton
  ''' <summary>
  ''' The last right-clicked range, set by Application_SheetBeforeRightClick and read by the button
  ''' handler; it is Nothing until the first right-click.
  ''' </summary>
  Private SelectedCells As Microsoft.Office.Interop.Excel.Range = Nothing

  Private Sub ThisAddIn_Startup() Handles Me.Startup

    Dim clickToDialType As Microsoft.Office.Core.MsoControlType = Microsoft.Office.Core.MsoControlType.msoControlButton
    ' Position 0 puts the button first and marks the old first item as beginning a group, so a
    ' separator divides the two. Any other value appends the button at the end of the menu.
    If Common.IniGetPosition() = 0 Then
      Me.Application.CommandBars("Cell").Controls(1).BeginGroup = True
      ' Before:=1 inserts the button ahead of the current first item. Temporary:=True makes Excel
      ' drop the button when it closes, so it is added again at each startup.
      ClickToDial = Me.Application.CommandBars("Cell").Controls.Add(clickToDialType, , , 1, True)
    Else
      ClickToDial = Me.Application.CommandBars("Cell").Controls.Add(clickToDialType, , , , True)
    End If

    ClickToDial.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
    ClickToDial.FaceId = 568
    ClickToDial.Caption = "ダイヤル発信"
    ClickToDial.Tag = "D"

  End Sub

  Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown

  End Sub

  ''' <summary>
  ''' Fires before the context menu opens, so the button handler sees the range that was
  ''' right-clicked. Cancel is left False, so the menu still appears.
  ''' </summary>
  Private Sub Application_SheetBeforeRightClick(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean) Handles Application.SheetBeforeRightClick
    ' クリックしたセル情報を保存する
    SelectedCells = Target
  End Sub

  Private Sub ClickToDial_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles ClickToDial.Click
    Dim exefile As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Dim setNo As String = ""

    ' Same path rule as the ribbon: base folder, then the method setting, then "Dialer.exe", e.g.
    ' AMIDialer.exe with the default.
    exefile = exefile & Common.IniGetMethod & "Dialer.exe"

    If System.IO.File.Exists(exefile) = False Then
      MsgBox("必要なアプリケーションが見つかりません。再インストールを行ってください。" & vbCrLf & exefile)
      Return
    End If

    ' Uses Text, the displayed string, unlike the ribbon handler, so a number shown with leading
    ' zeros keeps them. For example, "(03) 1234-5678" becomes 0312345678.
    setNo = Regex.Replace(SelectedCells.Text.ToString, "[^0-9]", "")
    If setNo.Length > 0 Then
      ' Dialog setting 1 asks Yes/No before starting the program, and No returns without dialing.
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

  End Sub

#Region "起動時に VSTO が生成したコード"

  Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

  Friend WithEvents VstoSmartTags As Microsoft.Office.Tools.SmartTagCollection

  <System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")> _
  Friend WithEvents Application As Microsoft.Office.Interop.Excel.Application

  <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal serviceProvider As System.IServiceProvider)
    ' Stores the factory in Globals at once. Globals.Factory accepts only one assignment, so a
    ' second instance would throw.
    MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
    Globals.Factory = factory
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Protected Overrides Sub Initialize()
    MyBase.Initialize()
    ' Fetches the host Excel Application. Handlers declared with Handles Application attach when
    ' this WithEvents field is assigned.
    Me.Application = MyBase.GetHostItem(Of Global.Microsoft.Office.Interop.Excel.Application)(GetType(Global.Microsoft.Office.Interop.Excel.Application), "Application")
    ' Registers this instance in Globals, which the ribbon handler uses to reach Application.
    Globals.ThisAddIn = Me
    System.Windows.Forms.Application.EnableVisualStyles()
    ' Cached data is filled before the collections are created and the data is initialized.
    Me.InitializeCachedData()
    Me.InitializeControls()
    Me.InitializeComponents()
    Me.InitializeData()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Protected Overrides Sub FinishInitialization()
    ' OnStartup raises Startup, which runs ThisAddIn_Startup to add the menu button.
    Me.OnStartup()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Protected Overrides Sub InitializeDataBindings()
    ' The Begin and End calls bracket the binding step in nested order: EndInitialization closes
    ' the smart tags and task panes before the add-in itself.
    Me.BeginInitialization()
    Me.BindToData()
    Me.EndInitialization()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub InitializeCachedData()
    ' Cached data is filled only when a data host exists and its cache is initialized.
    If (Not (MyBase.DataHost) Is Nothing) AndAlso MyBase.DataHost.IsCacheInitialized Then
      MyBase.DataHost.FillCachedData(Me)
    End If
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub InitializeData()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub BindToData()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  Private Sub StartCaching(ByVal MemberName As String)
    MyBase.DataHost.StartCaching(Me, MemberName)
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  Private Sub StopCaching(ByVal MemberName As String)
    MyBase.DataHost.StopCaching(Me, MemberName)
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  Private Function IsCached(ByVal MemberName As String) As Boolean
    Return MyBase.DataHost.IsCached(Me, MemberName)
  End Function

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub BeginInitialization()
    Me.BeginInit()
    Me.CustomTaskPanes.BeginInit()
    Me.VstoSmartTags.BeginInit()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub EndInitialization()
    Me.VstoSmartTags.EndInit()
    Me.CustomTaskPanes.EndInit()
    Me.EndInit()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub InitializeControls()
    ' Both collections are created through the factory in Globals, which the constructor has
    ' already set.
    Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
    Me.VstoSmartTags = Globals.Factory.CreateSmartTagCollection(Nothing, Nothing, "VstoSmartTags", "VstoSmartTags", Me)
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Private Sub InitializeComponents()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  Private Function NeedsFill(ByVal MemberName As String) As Boolean
    Return MyBase.DataHost.NeedsFill(Me, MemberName)
  End Function

  <System.Diagnostics.DebuggerNonUserCode(), System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
  Protected Overrides Sub OnShutdown()
    ' Disposes the two collections in the reverse of their creation order, before the base
    ' shutdown runs.
    DirectCast(Me.VstoSmartTags, System.IDisposable).Dispose()
    DirectCast(Me.CustomTaskPanes, System.IDisposable).Dispose()
    MyBase.OnShutdown()
  End Sub

#End Region

End Class
