''' <summary>
''' Shares add-in state across the program: the add-in sets ThisAddIn and Factory at startup, and
''' Ribbons builds its collection once, on first read, from Factory's ribbon factory, so Factory
''' must be set before that.
''' </summary>
Friend NotInheritable Class Globals

    Private Sub New()
    End Sub

    Friend Shared Property ThisAddIn As ThisAddIn

    ''' <summary>
    ''' Set by the add-in constructor, before any ribbon is built.
    ''' </summary>
    Friend Shared Property Factory As Global.Microsoft.Office.Tools.Outlook.Factory

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If _ThisRibbonCollection Is Nothing Then
                ' Reading Ribbons while Factory is still Nothing throws here, and nothing is
                ' cached, so the next read tries again.
                _ThisRibbonCollection = New ThisRibbonCollection(Factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
