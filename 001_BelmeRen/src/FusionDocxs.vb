Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' The .docx twin of FusionODT: merge fields in a Word document.
''' </summary>
Public Class FusionDocxs

    ''' <summary>The merge fields (EvrorenPublic.ColumnDisplayName names starting with '@') that the document's text holds, comma separated.</summary>
    Public Shared Function GetChampsFusionUsed(ByRef connexion As cConnectDatabase, ByVal fileStream As IO.Stream) As String
        ' Builds the candidate field names. A name containing "#@" is joined to the first eight
        ' employer keys and yields one name per key, with '#' replaced by that key: '@Emp#@' with
        ' key 3 gives '@Emp3@'. A name with '#' not directly followed by '@' matches no employer
        ' row, so its champ is NULL. It becomes "" through ToString and is dropped by the filter
        ' below.
        Dim table As DataTable = connexion.GetDataTable(
"SELECT IF(INSTR(DC.ChampName,'#') > 0,REPLACE(CONVERT(DC.ChampName USING utf8),'#',CONVERT(TP.Nb USING utf8)),DC.ChampName) AS champ " &
"FROM EvrorenPublic.`ColumnDisplayName` AS DC " &
"LEFT JOIN (SELECT PKEmployer AS Nb FROM Employers ORDER BY PKEmployer LIMIT 8) AS TP ON DC.ChampName LIKE '%#@%' " &
"WHERE ChampName LIKE '@%';", False)
        Dim texte As New System.Text.StringBuilder
        ' The document is opened read-only. InnerText joins the run texts with no separator, so a
        ' field split across several runs in the body, a header or a footer is still found.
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
        ' A field counts as used when its exact text occurs anywhere in the gathered text.
        ' Distinct removes repeats produced by the join, and the result is a comma list with no
        ' spaces or quotes.
        Return String.Join(",", table.Rows.Cast(Of DataRow).Select(Function(r) r("champ").ToString).Where(Function(c) c <> "" AndAlso contenu.Contains(c)).Distinct)
    End Function

    ''' <summary>Replaces each key by its value in the document's body, headers and footers; a key split across runs is joined into the paragraph's first text.</summary>
    Public Shared Sub Replace(ByRef docStream As IO.Stream, FusionedData As Dictionary(Of String, String), CalledFunction As g_FunctionStocker, ByRef i As Integer, NumberOfElement As Integer)
        ' The stream is opened for writing, and the edits are saved back into it when the Using
        ' block disposes the document.
        Using document = WordprocessingDocument.Open(docStream, True)
            Dim main = document.MainDocumentPart
            Dim racines As New List(Of OpenXmlElement) From {main.Document}
            racines.AddRange(main.HeaderParts.Select(Function(p) CType(p.Header, OpenXmlElement)))
            racines.AddRange(main.FooterParts.Select(Function(p) CType(p.Footer, OpenXmlElement)))
            ' The texts of each paragraph, without those of paragraphs nested in it (text boxes).
            Dim paragraphes = racines.SelectMany(Function(r) r.Descendants(Of Paragraph)()).
                Select(Function(p) p.Descendants(Of Text)().Where(Function(t) t.Ancestors(Of Paragraph)().First() Is p).ToList).
                Where(Function(l) l.Count > 0).ToList
            ' Keys are applied one at a time in the dictionary's enumeration order. A value that
            ' itself contains a later key is therefore replaced again when that key's turn comes.
            For Each item As KeyValuePair(Of String, String) In FusionedData
                For Each textes In paragraphes
                    ' Paragraphs whose joined text lacks the key are skipped, so their runs and
                    ' spacing stay as they were.
                    If Not String.Concat(textes.Select(Function(t) t.Text)).Contains(item.Key) Then Continue For
                    For Each t In textes
                        ' The first pass replaces the key inside single text elements, which keeps
                        ' the formatting of the run each one sits in.
                        t.Text = t.Text.Replace(item.Key, item.Value)
                    Next
                    ' If the key is still present, it spans several elements. The whole paragraph
                    ' text, with the key replaced, goes into the first element and the other
                    ' elements are emptied, so the paragraph takes the first run's formatting. For
                    ' example, "@Nom" + "@" with key "@Nom@" becomes the value in the first
                    ' element and "" in the second.
                    If String.Concat(textes.Select(Function(t) t.Text)).Contains(item.Key) Then
                        textes(0).Text = String.Concat(textes.Select(Function(t) t.Text)).Replace(item.Key, item.Value)
                        For Each t In textes.Skip(1)
                            t.Text = String.Empty
                        Next
                    End If
                    ' Preserve keeps leading and trailing spaces in the first element's text,
                    ' which may now hold merged or substituted text.
                    textes(0).Space = SpaceProcessingModeValues.Preserve
                Next
                ' Progress advances once per key, however many paragraphs matched. Because i is
                ' ByRef, the count carries on across the Replace and image calls that report
                ' through the same CalledFunction.
                i += 1
                CalledFunction(New ArrayList From {i, NumberOfElement})
                ' DoEvents lets the form repaint the progress during a long merge.
                Application.DoEvents()
            Next
        End Using
    End Sub

    Public Shared Sub ReplaceImageSignature(ByRef docStream As IO.Stream, pathToImage As String, CalledFunction As g_FunctionStocker, ByRef i As Integer, NumberOfElement As Integer)
        ' The signature and logo variants differ only in which placeholder from cFusion they look
        ' for.
        ReplaceImage(docStream, cFusion._SignaturePng, pathToImage, CalledFunction, i, NumberOfElement)
    End Sub

    Public Shared Sub ReplaceImageLogo(ByRef docStream As IO.Stream, pathToImage As String, CalledFunction As g_FunctionStocker, ByRef i As Integer, NumberOfElement As Integer)
        ReplaceImage(docStream, cFusion._LogoPng, pathToImage, CalledFunction, i, NumberOfElement)
    End Sub

    ''' <summary>Swaps the data of every image part equal to the placeholder image for the file's bytes; an empty or missing path leaves the placeholder.</summary>
    Private Shared Sub ReplaceImage(docStream As IO.Stream, placeholderPng As String, pathToImage As String, CalledFunction As g_FunctionStocker, ByRef i As Integer, NumberOfElement As Integer)
        ' An empty or missing path returns before the document is opened, so nothing changes and
        ' the counter does not advance.
        If pathToImage.IsNullOrEmpty OrElse Not IO.File.Exists(pathToImage) Then Return
        Dim image As Byte() = IO.File.ReadAllBytes(pathToImage)
        Using document = WordprocessingDocument.Open(docStream, True)
            Dim main = document.MainDocumentPart
            ' Collects the image parts of the main part and of each header and footer part.
            Dim parts = main.ImageParts.Concat(main.HeaderParts.SelectMany(Function(p) p.ImageParts)).Concat(main.FooterParts.SelectMany(Function(p) p.ImageParts)).ToList
            Dim replaced As Boolean = False
            For Each part In parts
                Dim data As String
                Using s = part.GetStream(), m As New IO.MemoryStream
                    s.CopyTo(m)
                    ' Each part is compared by its whole content as base64 text. Only a
                    ' byte-for-byte copy of the placeholder image is swapped, whatever size it is
                    ' shown at.
                    data = Convert.ToBase64String(m.ToArray)
                End Using
                If data = placeholderPng Then
                    Using m As New IO.MemoryStream(image)
                        ' FeedData replaces the part's bytes in place. The drawing that refers to
                        ' the part keeps its size and position, so the new image appears in the
                        ' placeholder's frame.
                        part.FeedData(m)
                    End Using
                    replaced = True
                End If
            Next
            ' The counter advances once per call, and only when at least one part matched.
            If replaced Then
                i += 1
                CalledFunction(New ArrayList From {i, NumberOfElement})
                Application.DoEvents()
            End If
        End Using
    End Sub
End Class
