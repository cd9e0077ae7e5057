' Private routine Changements_1_9_141 only calls ChangementZenmelia_1_9_141, nothing else.
Imports ExcelLibrary.SpreadSheet

Partial Public Module Changement_1_09


    Private Sub Changements_1_9_141()
        ChangementZenmelia_1_9_141()
    End Sub

End Module
