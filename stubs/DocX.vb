' Stands in for Xceed.Words.NET (Xceed DocX): builds and edits Word .docx documents (paragraphs,
' tables, borders, shading, margins) through the Open XML SDK.
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Xceed.Words.NET

    Public Enum Alignment
        center
    End Enum

    Public Enum VerticalAlignment
        Center
    End Enum

    Public Enum AutoFit
        ColumnWidth
    End Enum

    Public Enum TableBorderType
        Top
        Bottom
        Left
        Right
    End Enum

    Public Enum BorderStyle
        Tcbs_thick
    End Enum

    ''' <summary>Border widths in eighths of a point (w:sz); six is Word's sixth width, 2 1/4 pt.</summary>
    Public Enum BorderSize
        six = 18
    End Enum

    Public Class Border
        Public Property Tcbs As BorderStyle
        Public Property Size As BorderSize
        Public Property Space As Integer
        Public Property Color As Global.System.Drawing.Color

        Public Sub New(style As BorderStyle, size As BorderSize, space As Integer, color As Global.System.Drawing.Color)
            Tcbs = style
            Me.Size = size
            Me.Space = space
            Me.Color = color
        End Sub
    End Class

    Friend Module OpenXmlHelper
        Friend Function Hex(color As Global.System.Drawing.Color) As String
            Return String.Format("{0:X2}{1:X2}{2:X2}", color.R, color.G, color.B)
        End Function

        Friend Function NewCell() As W.TableCell
            ' Word wants a paragraph in every cell.
            Return New W.TableCell(New W.Paragraph())
        End Function

        Friend Function NewRow(columns As Integer) As W.TableRow
            Return New W.TableRow(Enumerable.Range(0, columns).Select(Function(i) NewCell()))
        End Function

        Friend Function CellProperties(cell As W.TableCell) As W.TableCellProperties
            If cell.TableCellProperties Is Nothing Then cell.TableCellProperties = New W.TableCellProperties()
            Return cell.TableCellProperties
        End Function
    End Module

    ''' <summary>Formatting calls apply to the text appended last.</summary>
    Public Class Paragraph
        Friend ReadOnly Xml As W.Paragraph
        Private m_LastRun As W.Run

        Friend Sub New(xml As W.Paragraph)
            Me.Xml = xml
            m_LastRun = xml.Elements(Of W.Run)().LastOrDefault()
        End Sub

        Friend Function Append(text As String) As Paragraph
            m_LastRun = Xml.AppendChild(New W.Run(New W.Text(text) With {.Space = SpaceProcessingModeValues.Preserve}))
            Return Me
        End Function

        Public Function AppendLine() As Paragraph
            Return AppendLine("")
        End Function

        Public Function AppendLine(text As String) As Paragraph
            Append(text)
            m_LastRun.AppendChild(New W.Break())
            Return Me
        End Function

        Private Function RunProperties() As W.RunProperties
            If m_LastRun Is Nothing Then Append("")
            If m_LastRun.RunProperties Is Nothing Then m_LastRun.RunProperties = New W.RunProperties()
            Return m_LastRun.RunProperties
        End Function

        ''' <summary>Size in points.</summary>
        Public Function FontSize(size As Double) As Paragraph
            RunProperties().FontSize = New W.FontSize With {.Val = CInt(size * 2).ToString()}
            Return Me
        End Function

        Public Function Bold() As Paragraph
            RunProperties().Bold = New W.Bold()
            Return Me
        End Function

        Public Function Color(c As Global.System.Drawing.Color) As Paragraph
            RunProperties().Color = New W.Color With {.Val = Hex(c)}
            Return Me
        End Function

        Public WriteOnly Property Alignment As Alignment
            Set(value As Alignment)
                If Xml.ParagraphProperties Is Nothing Then Xml.ParagraphProperties = New W.ParagraphProperties()
                ' The value is ignored and the paragraph is always centered, whereas Xceed DocX
                ' applies whichever alignment is given.
                Xml.ParagraphProperties.Justification = New W.Justification With {.Val = W.JustificationValues.Center}
            End Set
        End Property
    End Class

    Public Class Cell
        Friend ReadOnly Xml As W.TableCell

        Friend Sub New(xml As W.TableCell)
            Me.Xml = xml
        End Sub

        ''' <summary>The text goes into the cell's empty paragraph if it has one, else into a new one.</summary>
        Public Function InsertParagraph(text As String) As Paragraph
            Dim target = Xml.Elements(Of W.Paragraph)().LastOrDefault()
            If target Is Nothing OrElse target.Elements(Of W.Run)().Any() Then target = Xml.AppendChild(New W.Paragraph())
            Return New Paragraph(target).Append(text)
        End Function

        Public WriteOnly Property VerticalAlignment As VerticalAlignment
            Set(value As VerticalAlignment)
                ' The value is ignored and the cell is always centered vertically, whereas Xceed
                ' DocX writes the vertical alignment passed in.
                CellProperties(Xml).TableCellVerticalAlignment = New W.TableCellVerticalAlignment With {.Val = W.TableVerticalAlignmentValues.Center}
            End Set
        End Property

        Public WriteOnly Property FillColor As Global.System.Drawing.Color
            Set(value As Global.System.Drawing.Color)
                CellProperties(Xml).Shading = New W.Shading With {.Val = W.ShadingPatternValues.Clear, .Color = "auto", .Fill = Hex(value)}
            End Set
        End Property
    End Class

    Public Class Row
        Friend ReadOnly Xml As W.TableRow

        Friend Sub New(xml As W.TableRow)
            Me.Xml = xml
        End Sub

        Public ReadOnly Property Cells As List(Of Cell)
            Get
                Return Xml.Elements(Of W.TableCell)().Select(Function(c) New Cell(c)).ToList()
            End Get
        End Property

        ''' <summary>A header row repeats at the top of each page.</summary>
        Public Property TableHeader As Boolean
            Get
                Return Xml.TableRowProperties IsNot Nothing AndAlso Xml.TableRowProperties.Elements(Of W.TableHeader)().Any()
            End Get
            Set(value As Boolean)
                If Xml.TableRowProperties Is Nothing Then Xml.TableRowProperties = New W.TableRowProperties()
                Xml.TableRowProperties.RemoveAllChildren(Of W.TableHeader)()
                If value Then Xml.TableRowProperties.AppendChild(New W.TableHeader())
            End Set
        End Property

        ''' <summary>One cell spans startIndex to endIndex; the text of the others moves into it.</summary>
        Public Sub MergeCells(startIndex As Integer, endIndex As Integer)
            Dim rowCells = Xml.Elements(Of W.TableCell)().ToList()
            Dim first = rowCells(startIndex)
            For i = startIndex + 1 To endIndex
                For Each p In rowCells(i).Elements(Of W.Paragraph)().Where(Function(x) x.Elements(Of W.Run)().Any()).ToList()
                    first.AppendChild(p.CloneNode(True))
                Next
                rowCells(i).Remove()
            Next
            CellProperties(first).GridSpan = New W.GridSpan With {.Val = endIndex - startIndex + 1}
        End Sub

        Public Sub ReplaceText(searchValue As String, newValue As String)
            For Each p In Xml.Descendants(Of W.Paragraph)()
                If Not p.InnerText.Contains(searchValue) Then Continue For
                Dim texts = p.Descendants(Of W.Text)().ToList()
                For Each t In texts
                    t.Text = t.Text.Replace(searchValue, newValue)
                Next
                ' A value split over several runs is joined into the paragraph's first text.
                If p.InnerText.Contains(searchValue) Then
                    texts(0).Text = String.Concat(texts.Select(Function(t) t.Text)).Replace(searchValue, newValue)
                    texts(0).Space = SpaceProcessingModeValues.Preserve
                    For Each t In texts.Skip(1)
                        t.Text = ""
                    Next
                End If
            Next
        End Sub
    End Class

    Public Class Table
        Friend ReadOnly Xml As W.Table

        Friend Sub New(xml As W.Table)
            Me.Xml = xml
        End Sub

        ''' <summary>A table of empty cells with single borders, not yet placed in the document.</summary>
        Friend Shared Function Create(rowCount As Integer, columnCount As Integer) As Table
            Dim borders As New W.TableBorders(
                New W.TopBorder With {.Val = W.BorderValues.Single, .Size = 4},
                New W.LeftBorder With {.Val = W.BorderValues.Single, .Size = 4},
                New W.BottomBorder With {.Val = W.BorderValues.Single, .Size = 4},
                New W.RightBorder With {.Val = W.BorderValues.Single, .Size = 4},
                New W.InsideHorizontalBorder With {.Val = W.BorderValues.Single, .Size = 4},
                New W.InsideVerticalBorder With {.Val = W.BorderValues.Single, .Size = 4})
            Dim xml As New W.Table(New W.TableProperties(borders),
                                   New W.TableGrid(Enumerable.Range(0, columnCount).Select(Function(i) New W.GridColumn With {.Width = (9000 \ columnCount).ToString()})))
            For i = 1 To rowCount
                xml.AppendChild(NewRow(columnCount))
            Next
            Return New Table(xml)
        End Function

        Public ReadOnly Property Rows As List(Of Row)
            Get
                Return Xml.Elements(Of W.TableRow)().Select(Function(r) New Row(r)).ToList()
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Xml.Elements(Of W.TableRow)().Count()
            End Get
        End Property

        Private Function Properties() As W.TableProperties
            Dim props = Xml.GetFirstChild(Of W.TableProperties)()
            If props Is Nothing Then props = Xml.PrependChild(New W.TableProperties())
            Return props
        End Function

        ''' <summary>Columns take the width of their content.</summary>
        Public WriteOnly Property AutoFit As AutoFit
            Set(value As AutoFit)
                Properties().TableWidth = New W.TableWidth With {.Type = W.TableWidthUnitValues.Auto, .Width = "0"}
                Properties().TableLayout = New W.TableLayout With {.Type = W.TableLayoutValues.Autofit}
            End Set
        End Property

        Public Sub SetBorder(borderType As TableBorderType, border As Border)
            Dim props = Properties()
            If props.TableBorders Is Nothing Then props.TableBorders = New W.TableBorders()
            Select Case borderType
                Case TableBorderType.Top
                    props.TableBorders.TopBorder = ToXml(New W.TopBorder, border)
                Case TableBorderType.Bottom
                    props.TableBorders.BottomBorder = ToXml(New W.BottomBorder, border)
                Case TableBorderType.Left
                    props.TableBorders.LeftBorder = ToXml(New W.LeftBorder, border)
                Case TableBorderType.Right
                    props.TableBorders.RightBorder = ToXml(New W.RightBorder, border)
            End Select
        End Sub

        Private Shared Function ToXml(Of T As W.BorderType)(target As T, border As Border) As T
            ' The border's Tcbs style is ignored and every border set here is written as thick,
            ' whereas Xceed DocX writes the style the Border carries.
            target.Val = W.BorderValues.Thick
            target.Size = CUInt(border.Size)
            target.Space = CUInt(border.Space)
            target.Color = Hex(border.Color)
            Return target
        End Function

        ''' <summary>Inserts an empty row at index, with as many cells as the table has columns.</summary>
        Public Function InsertRow(index As Integer) As Row
            Dim newRow = OpenXmlHelper.NewRow(Xml.GetFirstChild(Of W.TableGrid)().Elements(Of W.GridColumn)().Count())
            Dim existing = Xml.Elements(Of W.TableRow)().ToList()
            If index < existing.Count Then existing(index).InsertBeforeSelf(newRow) Else Xml.AppendChild(newRow)
            Return New Row(newRow)
        End Function

        ''' <summary>Adds a copy of row at the end of the table; without keepFormatting its text loses its run formatting.</summary>
        Public Function InsertRow(row As Row, keepFormatting As Boolean) As Row
            Dim copy = CType(row.Xml.CloneNode(True), W.TableRow)
            If Not keepFormatting Then
                For Each props In copy.Descendants(Of W.RunProperties)().ToList()
                    props.Remove()
                Next
            End If
            Xml.AppendChild(copy)
            Return New Row(copy)
        End Function

        Public Sub RemoveRow(index As Integer)
            Xml.Elements(Of W.TableRow)().ElementAt(index).Remove()
        End Sub
    End Class

    ''' <summary>The document is held in memory; SaveAs writes it out.</summary>
    Public Class DocX
        Implements IDisposable

        Private ReadOnly m_Stream As New MemoryStream()
        Private ReadOnly m_Package As WordprocessingDocument
        Private ReadOnly m_Body As W.Body

        Private Sub New(content As Byte())
            If content Is Nothing Then
                m_Package = WordprocessingDocument.Create(m_Stream, WordprocessingDocumentType.Document)
                m_Package.AddMainDocumentPart().Document = New W.Document(New W.Body())
            Else
                m_Stream.Write(content, 0, content.Length)
                m_Package = WordprocessingDocument.Open(m_Stream, True)
            End If
            m_Body = m_Package.MainDocumentPart.Document.Body
        End Sub

        Public Shared Function Create(fileName As String) As DocX
            ' fileName is ignored and nothing reaches disk until SaveAs, whereas Xceed DocX keeps
            ' the name so that a later Save writes the document there.
            Return New DocX(Nothing)
        End Function

        Public Shared Function Create(stream As Stream) As DocX
            ' The stream is ignored too and the document stays in its own memory stream until
            ' SaveAs copies it out, whereas Xceed DocX saves into the stream it was created with.
            Return New DocX(Nothing)
        End Function

        Public Shared Function Load(fileName As String) As DocX
            Return New DocX(File.ReadAllBytes(fileName))
        End Function

        Public ReadOnly Property Tables As List(Of Table)
            Get
                Return m_Body.Elements(Of W.Table)().Select(Function(t) New Table(t)).ToList()
            End Get
        End Property

        ' The section properties stay the body's last element.
        Private Function AppendToBody(Of T As OpenXmlElement)(element As T) As T
            Dim section = m_Body.GetFirstChild(Of W.SectionProperties)()
            If section Is Nothing Then Return m_Body.AppendChild(element)
            Return m_Body.InsertBefore(element, section)
        End Function

        Public Function InsertParagraph() As Paragraph
            Return New Paragraph(AppendToBody(New W.Paragraph()))
        End Function

        Public Function AddTable(rowCount As Integer, columnCount As Integer) As Table
            Return Table.Create(rowCount, columnCount)
        End Function

        Public Sub InsertTable(table As Table)
            AppendToBody(table.Xml)
        End Sub

        Private Function PageMargin() As W.PageMargin
            Dim section = m_Body.GetFirstChild(Of W.SectionProperties)()
            If section Is Nothing Then section = m_Body.AppendChild(New W.SectionProperties())
            Dim margin = section.GetFirstChild(Of W.PageMargin)()
            If margin Is Nothing Then
                margin = section.AppendChild(New W.PageMargin With {.Top = 1440, .Bottom = 1440, .Left = 1440UI, .Right = 1440UI, .Header = 720UI, .Footer = 720UI, .Gutter = 0UI})
            End If
            Return margin
        End Function

        ''' <summary>In points.</summary>
        Public Property MarginLeft As Single
            Get
                Return PageMargin().Left.Value / 20.0F
            End Get
            Set(value As Single)
                PageMargin().Left = CUInt(value * 20)
            End Set
        End Property

        ''' <summary>In points.</summary>
        Public Property MarginRight As Single
            Get
                Return PageMargin().Right.Value / 20.0F
            End Get
            Set(value As Single)
                PageMargin().Right = CUInt(value * 20)
            End Set
        End Property

        Public Sub SaveAs(fileName As String)
            Using output = File.Create(fileName)
                SaveAs(output)
            End Using
        End Sub

        Public Sub SaveAs(stream As Stream)
            m_Package.Save()
            m_Package.Clone(stream).Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Package.Dispose()
            m_Stream.Dispose()
        End Sub
    End Class

End Namespace
