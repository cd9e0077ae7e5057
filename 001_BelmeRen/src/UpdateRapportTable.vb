' Writes new text into one column of the Rapports row found by Ident. It skips the database write
' when no such row exists or the stored text already matches.
Imports FonctionCSharp
Friend Module UpdateRapportTable

    Public Sub UpdateTable(ByRef Ident As String, _
                           ByRef NewTexte As String, _
                           ByRef ColumnToUpdate As UpdateRapportCol)

        Dim ColName As String = ColumnToUpdate.ToString("G")
        ' Doubles each backslash and each single quote so Ident fits inside the quoted literals
        ' below; for example, O'Neil\1 becomes O''Neil\\1.
        Dim SafeIdent As String = Replace(Replace(Ident, "\", "\\"), "'", "''")

        Dim sel = String.Format("SELECT COUNT(*) FROM Rapports WHERE Ident = '{0}'", SafeIdent)
        Dim NbIdent As Integer = G_DBConnection.GetDataScalar(sel)

        If NbIdent <= 0 Then
            Exit Sub
        End If


        sel = String.Format("SELECT `{1}` FROM Rapports WHERE Ident = '{0}'", SafeIdent, ColName)
        Dim result As String = G_DBConnection.GetDataScalar(sel).ToString

        If result = NewTexte Then
            Exit Sub
        End If

        Dim _dico As New System.Collections.Generic.Dictionary(Of String, String)
        _dico.Add(ColName, NewTexte)

        G_DBConnection.Update("Rapports", _dico, String.Format("Ident = '{0}'", SafeIdent), False)

    End Sub

End Module
