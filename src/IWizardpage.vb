''' <summary>
''' Contract for a wizard page: advancing, preparing for display, and raising events that enable or
''' disable the navigation buttons.
''' </summary>
Public Interface IWizardpage
    Function DoNextPage() As Boolean

    Sub PreparePage()

    Event EnableNextButton(ByVal buttontext As String, ByVal mode As Boolean)

    Event EnablePrevButton(ByVal buttontext As String, ByVal mode As Boolean)
End Interface
