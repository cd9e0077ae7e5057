Partial Module Changement_1_18

    Private Sub Changement_1_18_30()
        ' Ixmelix set runs first; if it throws, Zenmelia never runs.
        ChangementIxmelix_1_18_30()
        ChangementMaxime_1_18_30()
    End Sub

End Module
