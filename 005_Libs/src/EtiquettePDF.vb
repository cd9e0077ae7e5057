' Lays out labels on PDF pages in two columns. chkLstBox2PDF loads a label model's field rows and
' its sheet geometry with one key. It keeps the geometry and the starting slot in module fields,
' then prints each data row as many times as its NbrOfCopy column asks, opening a new page when
' the slot counter passes the sheet's label count. RowAnalysis turns the current slot into a label
' origin, and RowPrint draws every model field inside that label with its own font, colour,
' alignment and truncation. Because the layout lives in module-level fields, two calls running at
' once would overwrite each other's state.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports System.Data
Imports BelmeRen
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout


Public Module EtiquettePDF
    ''' <summary>
    ''' One-based label slot on the current page: odd slots are the left column, even slots the
    ''' right, and each pair of slots shares one row.
    ''' </summary>
    Private m_plage As Integer
    Private m_NbrEtiPerPage As Integer
    ''' <summary>
    ''' Sheet geometry is stored in inches as read from EtiquetteEvroren and turned into points by
    ''' DeInch only when a position is computed.
    ''' </summary>
    Private m_MargeLeft As Decimal
    Private m_MargeRight As Decimal
    Private m_MargeTop As Decimal
    Private m_EtiquetteWidth As Decimal
    Private m_EtiquetteHeight As Decimal

    ''' <summary>
    ''' The current language of this user picks the captions that RowPrint puts before each value.
    ''' </summary>
    Private m_user As BelmeRen.cEmployee

    ''' <summary>
    ''' Appends pages to the caller's document and saves nothing. plage lets the first sheet start
    ''' at a later slot: plage 3 leaves the first row of two labels blank.
    ''' </summary>
    Public Sub chkLstBox2PDF(ByRef user As BelmeRen.cEmployee, ByRef table As BelmeRen.cEvrorenDataTable, ByVal PKEtiquetteModel As Integer, _
        ByRef document As PdfDocument, Optional ByVal plage As Integer = 1)
        Dim rowSchema As DataRow
        Dim gfx As XGraphics
        Dim model As cEvrorenDataTable

        ' The same key selects both the field rows (EtiquetteModel) and the sheet geometry
        ' (EtiquetteEvroren). If no geometry row exists, Rows(0) throws before any page is added.
        model = mEvroren.G_DBConnection.GetDataTable("Select * From EtiquetteModel Where Model = " & PKEtiquetteModel, False)
        rowSchema = mEvroren.G_DBConnection.GetDataTable("Select * from EtiquetteEvroren where PKEtiquetteEvroren = " & PKEtiquetteModel, False).Rows(0)
        ' A font resolver is installed only on Unix and only when none is set yet, so a resolver
        ' chosen elsewhere is kept.
        If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing AndAlso Environment.OSVersion.Platform = PlatformID.Unix Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New DebianFontResolver
        'Ajout de propriétés petites typo
        m_user = user
        m_plage = plage     'plage horizontale
        ' Label capacity of one sheet, used as the page-break threshold in the loop below.
        m_NbrEtiPerPage = rowSchema("NbrEtiquette")
        m_MargeLeft = rowSchema("LeftBorder")
        m_MargeRight = rowSchema("RightBorder")
        m_MargeTop = rowSchema("TopBorder")
        m_EtiquetteHeight = rowSchema("SizeHeight")
        m_EtiquetteWidth = rowSchema("SizeWidth")

        Dim page As New List(Of PdfPage)
        page.Add(AddPage(document))
        gfx = XGraphics.FromPdfPage(page.Item(page.Count - 1))
        Dim tf As New XTextFormatter(gfx)

        For Each row As DataRow In table.Rows
            ' A row whose NbrOfCopy is 0 or less prints nothing, because the loop body never runs.
            For n = 1 To row("NbrOfCopy")
                ' The check runs before drawing. With 10 labels per page, the eleventh copy opens
                ' a new page at slot 1 instead of being placed below the sheet.
                If m_plage > m_NbrEtiPerPage Then
                    'Nouvelle page'
                    page.Add(AddPage(document))
                    ' The old page's graphics is released before one is opened on the new page.
                    ' The formatter is rebuilt because it is bound to a graphics object.
                    gfx.Dispose()
                    gfx = Nothing
                    tf = Nothing
                    gfx = XGraphics.FromPdfPage(page.Item(page.Count - 1))
                    tf = New XTextFormatter(gfx)
                    m_plage = 1
                End If
                'Stylisation'
                RowAnalysis(row, model, tf, page, gfx)
                'Incrémentation'
                m_plage += 1
            Next
        Next
        ' Disposing the last graphics completes drawing on the final page, which stays in the
        ' document for the caller to save.
        gfx.Dispose()
    End Sub

    Private Sub RowAnalysis(ByRef rowDetail As DataRow, ByRef Model As cEvrorenDataTable, ByRef tf As XTextFormatter, _
                            ByRef page As List(Of PdfPage), ByRef gfx As XGraphics)
        ' Slots fill rows two at a time. Slot 5 gives row (5 − 1) \ 2 = 2, so top = TopBorder + 2
        ' × SizeHeight inches, converted to points at 72 per inch.
        Dim top As Decimal
        Dim left As Decimal
        'Vérification du plage pour savoir si c'est une somme toute paire'
        'Calcul du Y de début'
        top = DeInch(m_MargeTop) + DeInch(((m_plage - 1) \ 2) * m_EtiquetteHeight)

        'Calcul du X de début'
        If m_plage Mod 2 = 1 Then
            ' Odd slots sit against the left margin.
            left = DeInch(m_MargeLeft)
        Else
            ' Even slots are aligned to the right margin. On a Letter page 612 points wide,
            ' RightBorder 0.25 and SizeWidth 4 give 612 − 18 − 288 = 306 points.
            left = page.Item(page.Count - 1).Width - DeInch(m_MargeRight) - DeInch(m_EtiquetteWidth)
        End If

        ' Every field of the model is drawn from the same label origin, so one data row fills one
        ' label.
        For Each rowModel As DataRow In Model.Rows
            RowPrint(rowDetail, rowModel, tf, gfx, top, left)
        Next
    End Sub

    ''' <summary>
    ''' The model's Left, Top, Width and Height are added to the label origin as they stand, in
    ''' points, without the inch conversion used for the sheet geometry.
    ''' </summary>
    Private Sub RowPrint(ByVal rowDetail As DataRow, ByVal rowModel As DataRow, ByRef tf As XTextFormatter, ByRef gfx As XGraphics, ByVal topPos As Decimal, ByVal leftPos As Decimal)
        Dim font As XFont
        Dim fStyle As XFontStyleEx
        Dim brush As XBrush
        Dim rect As XRect
        Dim fSize As Decimal = rowModel("FontSize")
        Dim fName As String = rowModel("FontName")
        Dim colorArray() As String = Split(rowModel("FontColor").ToString, ",")
        Dim texte As String
        Dim hgtFont As Double
        Dim nbrLines As Integer

        ' A colour is used only when the string splits into four or more parts. The first four
        ' are read as alpha, red, green, blue. Anything else prints black.
        If colorArray.Length >= 4 Then
            ' Each part goes through CInt, so a non-numeric part makes the call throw.
            brush = New XSolidBrush(XColor.FromArgb(CInt(colorArray(0)), CInt(colorArray(1)), CInt(colorArray(2)), CInt(colorArray(3))))
        Else
            brush = New XSolidBrush(XColor.FromArgb(0, 0, 0))
        End If


        ' Each non-zero flag column ORs one more style bit into the font style, so bold and italic
        ' can combine.
        fStyle = 0
        If CInt(rowModel("FontBold")) <> 0 Then
            fStyle = XFontStyleEx.Bold Or fStyle
        End If
        If CInt(rowModel("FontUnderline")) <> 0 Then
            fStyle = XFontStyleEx.Underline Or fStyle
        End If
        If CInt(rowModel("FontStrikeout")) <> 0 Then
            fStyle = XFontStyleEx.Strikeout Or fStyle
        End If
        If CInt(rowModel("FontItalic")) <> 0 Then
            fStyle = XFontStyleEx.Italic Or fStyle
        End If

        font = New XFont(fName, fSize, fStyle)

        ' Only the horizontal part of TextAlign is applied: the top, middle and bottom variants of
        ' a column share one alignment, and unknown values fall back to left.
        Select Case CInt(rowModel("TextAlign"))
            Case enAlignment.TL, enAlignment.ML, enAlignment.BL
                tf.Alignment = XParagraphAlignment.Left

            Case enAlignment.TR, enAlignment.MR, enAlignment.BR
                tf.Alignment = XParagraphAlignment.Right

            Case enAlignment.TM, enAlignment.MC, enAlignment.BM
                tf.Alignment = XParagraphAlignment.Center
            Case Else
                tf.Alignment = XParagraphAlignment.Left
        End Select

        ' Known field names get a caption. Captions that depend on language give empty text for
        ' any language code other than FR or EN. Any other field name prints the raw column value.
        If rowModel("NomChamp").ToString = "FKFicheClient" Then
            'Insertion du # du client'
            texte = "N°: " & rowDetail(rowModel("NomChamp").ToString).ToString

        ElseIf rowModel("NomChamp").ToString = "DateNaisDlk" Then
            ' This field reads a per-language column whose name is the field name plus the
            ' language code, for example DateNaisDlkFR.
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "DN: " & rowDetail(rowModel("NomChamp").ToString & m_user.CodeLangueCourrante).ToString
                Case "EN"
                    texte = "BD: " & rowDetail(rowModel("NomChamp").ToString & m_user.CodeLangueCourrante).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "CodeModule" Then
            'Insertion du # du module'
            texte = "Mod: " & rowDetail(rowModel("NomChamp").ToString).ToString

        ElseIf rowModel("NomChamp").ToString = "NomProd" Then
            texte = "Prod: " & rowDetail(rowModel("NomChamp").ToString).ToString

        ElseIf rowModel("NomChamp").ToString = "Telephone" Then
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "Téléphone: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case "EN"
                    texte = "Phone: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "TelTrav" Then
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "Bureau: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case "EN"
                    texte = "Work number: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "TelCell" Then
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "Cellulaire: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case "EN"
                    texte = "Cell phone: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "DateNaissance" Then
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "DN: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case "EN"
                    texte = "BD: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "DateNaisDlk_" Then
            ' This field also reads a per-language column, for example DateNaisDlk_EN.
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "DN: " & rowDetail(rowModel("NomChamp").ToString & m_user.CodeLangueCourrante).ToString
                Case "EN"
                    texte = "BD: " & rowDetail(rowModel("NomChamp").ToString & m_user.CodeLangueCourrante).ToString
                Case Else
                    texte = ""
            End Select

        ElseIf rowModel("NomChamp").ToString = "Email" Then
            Select Case m_user.CodeLangueCourrante
                Case "FR"
                    texte = "Courriel: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case "EN"
                    texte = "Email: " & rowDetail(rowModel("NomChamp").ToString).ToString
                Case Else
                    texte = ""
            End Select
        Else
            ' A field name missing from the data row's table makes the row indexer throw.
            texte = rowDetail(rowModel("NomChamp").ToString).ToString
        End If

        'Vérification si le text est trop grand'
        '-Trouver la hauteur des lignes'
        hgtFont = gfx.MeasureString(texte & "...", font).Height
        ' Line height is measured on the text plus the ellipsis, and the field holds floor(Height
        ' / lineHeight) lines, at least one. Height 30 with a line height of 11.5 gives 2 lines.
        nbrLines = IIf(Math.Floor(CDbl(rowModel("Height")) / hgtFont) > 1, Math.Floor(CDbl(rowModel("Height")) / hgtFont), 1)

        ' The fit test compares the single-line width with Width × lines, so a 100-point field of
        ' 2 lines accepts up to 200 points of text.
        If gfx.MeasureString(texte, font).Width > CDbl(rowModel("Width")) * nbrLines Then
            ' Characters are dropped from the end until the text plus "..." fits or the text is
            ' empty, so a very narrow field prints only the ellipsis.
            While gfx.MeasureString(texte & "...", font).Width > CDbl(rowModel("Width")) * nbrLines And texte.ToString <> String.Empty
                texte = Left(texte, texte.Length - 1)
            End While
            texte = texte & "..."
        End If

        rect = New XRect(leftPos + CDbl(rowModel("Left")), topPos + CDbl(rowModel("Top")), CDbl(rowModel("Width")), CDbl(rowModel("Height")))
        ' XTextFormatter wraps the text inside the rectangle with the alignment chosen above.
        tf.DrawString(texte, font, brush, rect)
    End Sub

    ''' <summary>
    ''' The XUnit converts to Double as its value in points, so 1 inch returns 72.
    ''' </summary>
    Private Function DeInch(ByVal inch As Double) As Double
        Dim pou As New XUnit(inch, XGraphicsUnit.Inch)
        Return pou
    End Function

    ''' <summary>
    ''' Same conversion for millimetres: 25.4 mm returns 72 points.
    ''' </summary>
    Private Function DeMM(ByVal mm As Double) As Double
        Dim m As New XUnit(mm, XGraphicsUnit.Millimeter)
        Return m
    End Function

    ''' <summary>
    ''' Every page is Letter portrait. RowAnalysis reads the last page's width from here to place
    ''' the right column.
    ''' </summary>
    Private Function AddPage(ByVal document As PdfDocument) As PdfPage
        Dim page As PdfPage
        page = document.AddPage()
        page.Size = PageSize.Letter
        page.Orientation = PageOrientation.Portrait
        Return page
    End Function

End Module
