''' <summary>
''' Ribbon for the main window: the same 電話 group and dynamic ダイヤル発信 menu as RibbonContactTel,
''' merged into Outlook's built-in contacts Home tab (TabContacts).
''' </summary>
Public Class RibbonExplorerTel
    Inherits RibbonContactTel

    Public Sub New()
        MyBase.New()
        Me.tabTel.ControlId.OfficeId = "TabContacts"
        Me.tabTel.Label = "TabContacts"
        Me.Name = "RibbonExplorerTel"
        Me.RibbonType = "Microsoft.Outlook.Explorer"
    End Sub
End Class
