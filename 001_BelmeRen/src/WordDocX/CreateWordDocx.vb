' Writes tables into Word documents through the Xceed DocX library. AddDataTableToDocX and
' AddDataGridViewToDocX each build a table with a column-name header and append it to an open
' DocX; the public CreateDocXFrom routines create the document, call one of them and save.
' CreateDocX instead fills a template table. It and the parameterless overload use
' GetFakeDatatable's sample rows and fixed file names.
Imports Xceed.Words.NET

Namespace WordDocX
Public Module CreateWordDocx
    ''' <summary>
    ''' Builds 26 rows: item runs from 1 to 26, Valeur is item times the current hour, Prix is a
    ''' random share of item, and SuperBob holds the letters A to Z from code 64 + item.
    ''' </summary>
    Private Function GetFakeDatatable() As DataTable
        Dim dt As DataTable = New DataTable("Table Name Test")
        dt.Columns.Add("item", GetType(String))
        dt.Columns.Add("Valeur", GetType(String))
        dt.Columns.Add("Prix", GetType(String))
        dt.Columns.Add("SuperBob", GetType(String))
        Dim i As Integer
        For i = 1 To 26
            dt.Rows.Add(i, (i * Now.Hour), (Rnd() * i), Char.ConvertFromUtf32(64 + i))
        Next
        Return dt
    End Function

    Private Sub AddDataTableToDocX(ByRef document As DocX, ByRef dt As DataTable)
        Dim table As Table
        ' The title takes its own paragraph, followed by a blank line, before the table.
        If dt.TableName <> String.Empty Then
            Dim para As Xceed.Words.NET.Paragraph = document.InsertParagraph()
            para.AppendLine(dt.TableName).FontSize(15).Bold().Color(Color.BlueViolet)
            para.AppendLine()
        End If
        ' One extra row holds the column names in row 0, so data row i goes to table row i + 1.
        table = document.AddTable((dt.Rows.Count + 1), dt.Columns.Count)
        table.AutoFit = AutoFit.ColumnWidth
        ' TableHeader makes Word repeat this row on each page the table spans.
        table.Rows(0).TableHeader = True
        Dim i, j As Integer
        For i = 0 To dt.Columns.Count - 1
            table.Rows(0).Cells(i).InsertParagraph(dt.Columns(i).ColumnName.ToString)
        Next

        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                table.Rows(i + 1).Cells(j).InsertParagraph(dt.Rows(i).Item(j).ToString)
            Next
        Next
        document.InsertTable(table)
    End Sub

    ''' <summary>
    ''' Unlike AddDataTableToDocX, this writes FormattedValue, so cells show the grid's displayed
    ''' text, and a title becomes a merged first row.
    ''' </summary>
    Private Sub AddDataGridViewToDocX(ByRef document As DocX, ByRef dgv As DataGridView, Optional Titre As String = "")
        Dim table As Table = document.AddTable(dgv.Rows.Count + 1, dgv.Columns.Count)
        table.SetBorder(TableBorderType.Top, New Border(Xceed.Words.NET.BorderStyle.Tcbs_thick, BorderSize.six, 0, Color.Black))
        table.SetBorder(TableBorderType.Bottom, New Border(Xceed.Words.NET.BorderStyle.Tcbs_thick, BorderSize.six, 0, Color.Black))
        table.SetBorder(TableBorderType.Left, New Border(Xceed.Words.NET.BorderStyle.Tcbs_thick, BorderSize.six, 0, Color.Black))
        table.SetBorder(TableBorderType.Right, New Border(Xceed.Words.NET.BorderStyle.Tcbs_thick, BorderSize.six, 0, Color.Black))
        table.AutoFit = AutoFit.ColumnWidth
        table.Rows(0).TableHeader = True

        Dim i, j As Integer
        For i = 0 To dgv.Columns.Count - 1
            table.Rows(0).Cells(i).InsertParagraph(dgv.Columns(i).HeaderText.ToString).Bold.Alignment = Alignment.center
            table.Rows(0).Cells(i).VerticalAlignment = VerticalAlignment.Center
        Next

        For i = 0 To dgv.Rows.Count - 1
            For j = 0 To dgv.Columns.Count - 1
                table.Rows(i + 1).Cells(j).InsertParagraph(dgv.Rows(i).Cells(j).FormattedValue.ToString)
                ' Odd i shades the second, fourth and later data rows.
                If i Mod 2 = 1 Then
                    table.Rows(i + 1).Cells(j).FillColor = Color.LightGray
                End If
            Next
        Next

        ' The title row is added after filling, so the i + 1 offsets hold. With three columns,
        ' MergeCells(0, 2) spans the full width, and rows 0 and 1 both repeat on each page.
        If Titre <> String.Empty Then
            table.InsertRow(0)
            table.Rows(0).MergeCells(0, dgv.Columns.Count - 1)
            table.Rows(0).Cells(0).InsertParagraph(Titre).FontSize(15).Bold.Color(Color.BlueViolet).Alignment = Alignment.center
            table.Rows(0).Cells(0).VerticalAlignment = VerticalAlignment.Center
            table.Rows(0).TableHeader = True
            table.Rows(1).TableHeader = True
        End If
        document.InsertTable(table)
    End Sub

    Public Sub CreateDocX()
        Using document As DocX = DocX.Load("testSource.docx")
            Dim table As Table = document.Tables(0)
            Dim dt As DataTable = GetFakeDatatable()
            ' Row 1 is the template holding the @column@ markers; tables with fewer than two rows
            ' are saved unchanged.
            If table.RowCount >= 2 Then
                Dim dr As Row
                Dim row As DataRow
                For Each row In dt.Rows
                    ' Each data row gets a copy of the template row, whose @item@, @Valeur@ and
                    ' other markers take that row's values; the template itself is removed
                    ' afterwards.
                    dr = table.InsertRow(table.Rows(1), False)
                    Dim i As Integer
                    For i = 0 To dt.Columns.Count - 1
                        dr.ReplaceText("@" & dt.Columns(i).ColumnName.ToString & "@",
                                       row(i).ToString)
                    Next
                Next
                table.RemoveRow(1)
            End If
            document.SaveAs("TestDestination.docx")
        End Using
        System.Diagnostics.Process.Start("TestDestination.docx")
    End Sub

    Public Sub CreateDocXFromTable()
        ' Created as TestTable.docx but saved and opened as TestTableName.docx.
        Using document As DocX = DocX.Create("TestTable.docx")
            Dim dt As DataTable = GetFakeDatatable
            AddDataTableToDocX(document, dt)
            document.SaveAs("TestTableName.docx")
        End Using
        System.Diagnostics.Process.Start("TestTableName.docx")
    End Sub

    Public Sub CreateDocXFromTable(ByRef dt As DataTable, fn As String)
        Using document As DocX = DocX.Create(fn)
            AddDataTableToDocX(document, dt)
            document.SaveAs(fn)
        End Using
    End Sub

    Public Sub CreateDocXFromTable(ByRef dt As DataTable, ByRef ms As IO.Stream)
        Using document As DocX = DocX.Create(ms)
            AddDataTableToDocX(document, dt)
            document.SaveAs(ms)
        End Using
    End Sub

    ''' <summary>
    ''' The title goes in a paragraph above, so the grid's table gets no merged title row.
    ''' </summary>
    Private Sub Add_Title_DataGridView_To_DocX(ByRef dgv As DataGridView, ByRef TestDoc As DocX, Titre As String)
        If Titre <> String.Empty Then
            Dim para As Xceed.Words.NET.Paragraph = TestDoc.InsertParagraph()
            para.AppendLine(Titre).FontSize(15).Bold().Color(Color.BlueViolet)
            para.AppendLine()
        End If
        AddDataGridViewToDocX(TestDoc, dgv)
    End Sub

    Public Sub CreateDocXFromLstDataGridView(ByRef lstdgv As Dictionary(Of String, DataGridView), fn As String)
        Using TestDoc As DocX = DocX.Create(fn)
            TestDoc.MarginLeft = 36
            TestDoc.MarginRight = 36

            ' Keys and values share an index, so each grid is titled with its own key; a blank
            ' paragraph separates the tables.
            For i As Integer = 0 To lstdgv.Count - 1
                AddDataGridViewToDocX(TestDoc, lstdgv.Values(i), lstdgv.Keys(i))
                TestDoc.InsertParagraph.AppendLine()
            Next
            TestDoc.SaveAs(fn)
        End Using
    End Sub

    Public Sub CreateDocXFromDataGridView(ByRef dgv As DataGridView, fn As String, Titre As String)
        Using doc As DocX = DocX.Create(fn)
            doc.MarginLeft = 36
            doc.MarginRight = 36
            Add_Title_DataGridView_To_DocX(dgv, doc, Titre)
            doc.SaveAs(fn)
        End Using
    End Sub

End Module
End Namespace
