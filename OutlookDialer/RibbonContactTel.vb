'--------------------------------------------------------------------------------------------------
' 機能：Outlook連絡先ダイヤル発信
'-------------------------------------------------------------------------------------------------- 

Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Adds a dynamic dial menu to the built-in contact tab of the contact window ribbon, offering one
''' button per stored phone number and launching the external dialer with that number's digits.
''' </summary>
Public Class RibbonContactTel
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents tabTel As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents grpTel As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents mnuTel As Microsoft.Office.Tools.Ribbon.RibbonMenu

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first so the controls exist, then joins the container
        ' so that disposing the container also disposes this ribbon.
        MyClass.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tabTel = Me.Factory.CreateRibbonTab
        Me.grpTel = Me.Factory.CreateRibbonGroup
        Me.mnuTel = Me.Factory.CreateRibbonMenu
        Me.tabTel.SuspendLayout()
        Me.grpTel.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabTel
        '
        Me.tabTel.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.tabTel.ControlId.OfficeId = "TabContact"
        Me.tabTel.Groups.Add(Me.grpTel)
        Me.tabTel.Label = "TabContact"
        Me.tabTel.Name = "tabTel"
        '
        'grpTel
        '
        Me.grpTel.Items.Add(Me.mnuTel)
        Me.grpTel.Label = "電話"
        Me.grpTel.Name = "grpTel"
        '
        'mnuTel
        '
        Me.mnuTel.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.mnuTel.Dynamic = True
        Me.mnuTel.Label = "ダイヤル発信"
        Me.mnuTel.Name = "mnuTel"
        Me.mnuTel.OfficeImageId = "ContactCardCallComputer"
        Me.mnuTel.ScreenTip = "ダイヤル発信"
        Me.mnuTel.ShowImage = True
        Me.mnuTel.SuperTip = "この連絡先に対し、電話機からダイヤル発信を行います。"
        '
        'RibbonContactTel
        '
        Me.Name = "RibbonContactTel"
        Me.RibbonType = "Microsoft.Outlook.Contact"
        Me.Tabs.Add(Me.tabTel)
        Me.tabTel.ResumeLayout(False)
        Me.tabTel.PerformLayout()
        Me.grpTel.ResumeLayout(False)
        Me.grpTel.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The menu is dynamic, so it is rebuilt each time it opens. It reads this ribbon's own window:
    ''' the contact that a contact window shows, or the selection of a main window. An empty
    ''' selection leaves the menu empty.
    ''' </summary>
    Private Sub mnuTel_ItemsLoading(sender As Object, e As RibbonControlEventArgs) Handles mnuTel.ItemsLoading
        Dim sel As Object

        If TypeOf Me.Context Is Microsoft.Office.Interop.Outlook.Inspector Then
            ' An inspector shows a single item, so it is wrapped in a Collection to give the same
            ' 1-based Count and Item shape as an Explorer selection, letting one loop serve both
            ' cases.
            sel = New Collection From {Me.Context.CurrentItem}
        Else
            sel = Me.Context.Selection
        End If

        ' Clearing first keeps buttons from an earlier opening from piling up.
        Me.mnuTel.Items.Clear()     'ボタンクリア

        ' sel is typed Object, so Count, Item and the phone properties are resolved late, at run
        ' time.
        For i As Int32 = 1 To sel.Count

            ' Items that are not contacts add no buttons.
            If TypeOf sel.Item(i) Is Microsoft.Office.Interop.Outlook.ContactItem Then
                Dim btn As RibbonButton

                ' The label carries both a caption and the number, and btnTel_Click later takes
                ' the digits from this label.
                If sel.Item(i).BusinessTelephoneNumber.length > 0 Then
                    btn = CreateRibbonButton()
                    btn.ShowImage = True
                    btn.OfficeImageId = "ContactCardCallWork"
                    btn.Label = "勤務先電話: " & sel.Item(i).BusinessTelephoneNumber
                    Me.mnuTel.Items.Add(btn)
                End If

                If sel.Item(i).HomeTelephoneNumber.length > 0 Then
                    btn = CreateRibbonButton()
                    btn.ShowImage = True
                    btn.OfficeImageId = "ContactCardCallHome"
                    btn.Label = "自宅電話: " & sel.Item(i).HomeTelephoneNumber
                    Me.mnuTel.Items.Add(btn)
                End If

                If sel.Item(i).MobileTelephoneNumber.length > 0 Then
                    btn = CreateRibbonButton()
                    btn.ShowImage = True
                    btn.OfficeImageId = "ContactCardCallMobile"
                    btn.Label = "携帯電話: " & sel.Item(i).MobileTelephoneNumber
                    Me.mnuTel.Items.Add(btn)
                End If

            End If
        Next

    End Sub

    '共通処理
    Private Function CreateRibbonButton() As RibbonButton
        Dim btn As RibbonButton
        btn = Me.Factory.CreateRibbonButton
        ' Every button shares this one handler, which tells them apart only by their labels.
        AddHandler btn.Click, AddressOf btnTel_Click

        Return btn
    End Function

    'ダイヤル発信処理
    Private Sub btnTel_Click(sender As Object, e As RibbonControlEventArgs)
        ' Becomes the application base, then the method from IniGetMethod, then Dialer.exe, with
        ' no separator added.
        Dim exefile As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase
        Dim tel As String = ""

        'Dialer.exeファイル存在チェック
        exefile = exefile & Common.IniGetMethod() & "Dialer.exe"
        If Not File.Exists(exefile) Then
            MsgBox("必要なアプリケーションが見つかりません。再インストールを行ってください。" & vbCrLf & exefile)
            Exit Sub
        End If

        'ダイヤル先電話番号取得-ハイフンその他の記号を削除
        tel = Regex.Replace(sender.label.ToString, "[^0-9]", "")
        ' The regex keeps only the digits of the whole label; the captions contain none, so a
        ' label holding 12-345 dials 12345. A label with no digits dials nothing.
        If tel.Length > 0 Then
            ' Only a setting of exactly 1 asks first; in either case the digits are passed as the
            ' only command-line argument.
            If Common.IniGetDialog = 1 Then
                '確認する場合
                If MsgBox("ダイヤル [" & tel & "] に発信します。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Process.Start(exefile, tel)
                End If
            Else
                '確認しない場合
                Process.Start(exefile, tel)
            End If
        End If

    End Sub

    Private Sub RibbonContactTel_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load

    End Sub

End Class
