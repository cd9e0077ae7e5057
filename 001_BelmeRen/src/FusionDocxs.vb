Imports DocumentFormat.OpenXml.Packaging

''' <summary>
''' The .docx twin of FusionODT: merge fields in a Word document.
''' </summary>
Public Class FusionDocxs

    ''' <summary>The merge fields (EvrorenPublic.ColumnDisplayName names starting with '@') that the document's text holds, comma separated.</summary>
    Public Shared Function GetChampsFusionUsed(ByRef connexion As cConnectDatabase, ByVal fileStream As IO.Stream) As String
        Dim table As DataTable = connexion.GetDataTable(
"SELECT IF(INSTR(DC.ChampName,'#') > 0,REPLACE(CONVERT(DC.ChampName USING utf8),'#',CONVERT(TP.Nb USING utf8)),DC.ChampName) AS champ " &
"FROM EvrorenPublic.`ColumnDisplayName` AS DC " &
"LEFT JOIN (SELECT PKEmployer AS Nb FROM Employers ORDER BY PKEmployer LIMIT 8) AS TP ON DC.ChampName LIKE '%#@%' " &
"WHERE ChampName LIKE '@%';", False)
        Dim texte As New Text.StringBuilder
        Using document = WordprocessingDocument.Open(fileStream, False)
            Dim main = document.MainDocumentPart
            texte.Append(main.Document.InnerText)
            For Each part In main.HeaderParts
                texte.Append(part.Header.InnerText)
            Next
            For Each part In main.FooterParts
                texte.Append(part.Footer.InnerText)
            Next
        End Using
        Dim contenu As String = texte.ToString
        Return String.Join(",", table.Rows.Cast(Of DataRow).Select(Function(r) r("champ").ToString).Where(Function(c) c <> "" AndAlso contenu.Contains(c)).Distinct)
    End Function
End Class
