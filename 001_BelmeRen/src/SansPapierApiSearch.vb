''' <summary>
''' Values are Automatique 0, Boutton 1, Enter 2 and EnterEtBoutton 3.
''' </summary>
Public Enum SansPapierApiSearch
    Automatique = 0
    Boutton
    Enter
    EnterEtBoutton
    ' The names 003 (frmTransfertSansPapier) reads, for the same four values.
    Normal = Automatique
    Refresh_Button = Boutton
    Refresh_Button_On_search = Enter
    Refresh_Button_On_search_and_Focus_Lost = EnterEtBoutton
End Enum
