' Reads one message held as an XML document and exposes its header fields, its attachment nodes
' and its attachment contents. Each header property looks up the first element with a fixed tag
' name anywhere in the document. When that element is absent, it returns an empty string or
' Date.MinValue instead. AttachmentsFilesPath decodes the Base64 text of every Attachment element
' into a file under a target folder. It names each file from the filename attribute and, for EDI
' or XML content, adds a time prefix taken from the DateTime element, logging each step through
' Addlog. The document is set once by a constructor and is only read after that.
Imports System.Windows.Forms
Imports BelmeRen

Public Class CSIOEmail

    ReadOnly Property FromEmailAddress As String
        Get
            ' The search covers every depth in document order, and only the first match is used,
            ' so later duplicates are ignored; the same pattern holds for MessageType,
            ' MessageSubject and MessageGUID.
            If m_xmlData.GetElementsByTagName("FromEmailAddress").Count > 0 Then
                Return m_xmlData.GetElementsByTagName("FromEmailAddress").Item(0).InnerText.ToString()
            End If
            Return String.Empty
        End Get
    End Property
    ReadOnly Property MessageType As String
        Get
            If m_xmlData.GetElementsByTagName("MessageType").Count > 0 Then
                Return m_xmlData.GetElementsByTagName("MessageType").Item(0).InnerText.ToString()
            End If
            Return String.Empty
        End Get
    End Property

    ReadOnly Property MessageSubject As String
        Get
            If m_xmlData.GetElementsByTagName("MessageSubject").Count > 0 Then
                Return m_xmlData.GetElementsByTagName("MessageSubject").Item(0).InnerText.ToString()
            End If
            Return String.Empty
        End Get
    End Property
    ReadOnly Property MessageGUID As String
        Get
            If m_xmlData.GetElementsByTagName("MessageGUID").Count > 0 Then
                Return m_xmlData.GetElementsByTagName("MessageGUID").Item(0).InnerText.ToString()
            End If
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Each read builds a new list, so changing the list leaves the document alone, but the nodes
    ''' in it are the document's own nodes.
    ''' </summary>
    ReadOnly Property Attachments() As List(Of Xml.XmlNode)

        Get
            Dim val As Xml.XmlNode
            Dim l As List(Of Xml.XmlNode) = New List(Of Xml.XmlNode)
            For Each val In m_xmlData.GetElementsByTagName("Attachment")
                l.Add(val)
            Next val


            Return l
        End Get
    End Property
    ReadOnly Property DateTime As Date
        Get
            ' Only text that IsDate accepts reaches mEvroren.EvrorenCDate; anything else, or a
            ' missing element, gives Date.MinValue.
            If m_xmlData.GetElementsByTagName("DateTime").Count > 0 _
                AndAlso IsDate(m_xmlData.GetElementsByTagName("DateTime").Item(0).InnerText.ToString()) Then
                Return mEvroren.EvrorenCDate(m_xmlData.GetElementsByTagName("DateTime").Item(0).InnerText.ToString())
            Else
                Return Date.MinValue
            End If

        End Get
    End Property


    Public Sub New(ByVal xmlData As Xml.XmlDocument)
        m_xmlData = xmlData
    End Sub

    ''' <summary>
    ''' The file is parsed by XDocument and copied into an XmlDocument through its reader, so the
    ''' rest of the class can use GetElementsByTagName.
    ''' </summary>
    Public Sub New(ByVal fName As String)
        Dim xmlFeed As New Xml.XmlDocument()

        Dim xmlDoc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(fName)
        Dim xmlReadear As System.Xml.XmlReader = xmlDoc.CreateReader()
        xmlFeed.Load(xmlReadear)

        m_xmlData = xmlFeed
    End Sub

    ''' <summary>
    ''' Returns the written file paths in attachment order and creates Entrepot if it does not
    ''' exist. Each Attachment element needs a filename attribute and Base64 text.
    ''' </summary>
    Public Function AttachmentsFilesPath(ByVal Entrepot As String, ByVal LogFile As String, ByRef txtLog As TextBox) As List(Of String)
        Addlog("Extraction Attachement : " & MessageGUID & " de " & FromEmailAddress, LogFile, txtLog)

        If Not IO.Directory.Exists(Entrepot) Then IO.Directory.CreateDirectory(Entrepot)
        Dim l As List(Of String) = New List(Of String)

        For Each val As Xml.XmlNode In m_xmlData.GetElementsByTagName("Attachment")
            Addlog("    Attachement recu: " & val.Attributes("filename").Value, LogFile, txtLog)
            Dim ext As String = IO.Path.GetExtension(val.Attributes("filename").Value)
            Dim Name As String = IO.Path.GetFileNameWithoutExtension(val.Attributes("filename").Value)

            ' The EDI rule runs before the dot check, so EDI attachments always end in .dat. A
            ' filename with no extension gives an empty ext, which the next line turns into a lone
            ' dot.
            If (MessageType.ToUpper() = "EDI") Then ext = ".dat"
            If Not ext.StartsWith(".") Then ext = "." & ext
            Try

                ' The extension test ignores case, so .xml and .XML both get the prefix. The
                ' prefix is the message DateTime as 12 digits from year to minute, followed by an
                ' underscore. Any error in this block is swallowed and the name stays unprefixed.
                If MessageType.ToUpper() = "EDI" Or ext.ToUpper = ".XML" Then
                    If (m_xmlData.GetElementsByTagName("DateTime").Count > 0 _
                        AndAlso IsDate(m_xmlData.GetElementsByTagName("DateTime").Item(0).InnerText.ToString())) Then
                        Dim d As Date = mEvroren.EvrorenCDate(m_xmlData.GetElementsByTagName("DateTime").Item(0).InnerText.ToString())

                        Name = d.ToString("yyyyMMddHHmm") & "_" & Name

                    End If

                End If

            Catch ex As Exception

            End Try

            ' GetNextFileName gets the folder, the base name and the extension. WriteAllBytes then
            ' replaces any file already at the returned path.
            Dim filepath As String = GetNextFileName(Entrepot, Name, ext, True, True)

            IO.File.WriteAllBytes(filepath, System.Convert.FromBase64String(val.InnerText))

            l.Add(filepath)

            Addlog("    sauver : " & filepath, LogFile, txtLog)

        Next

        Return l
    End Function


    ''' <summary>
    ''' Expands runs encoded as the splitter, then two hex digits for a count, then the fill
    ''' character; text between markers is copied as is. For data "AB~03xCD" with splitter "~": pos
    ''' is 3, count is 3 and the fill is "x", giving "ABxxxCD". Positions are 1-based for InStr and
    ''' Mid, and start = pos + 4 assumes a one-character splitter.
    ''' </summary>
    Private Function RalnetroDecompressDownload(ByVal data As String, ByVal splitter As String) As String
        Dim count As Integer
        Dim pos As Integer
        Dim decoded As String = ""
        Dim start As Integer
        Dim fillChar As String
        count = 0
        fillChar = String.Empty


        pos = InStr(1, data, splitter, CompareMethod.Binary)
        start = 1
        Do While pos <> 0
            count = Convert.ToInt32(Mid(data, pos + 1, 2), 16)
            fillChar = Mid(data, pos + 3, 1)
            decoded = decoded & Mid(data, start, pos - start) & String.Empty.PadRight(count, CChar(fillChar))
            start = pos + 4
            pos = InStr(pos + 1, data, splitter, CompareMethod.Binary)
        Loop
        ' The text after the last marker is appended unchanged, or the whole input when no marker
        ' was found.
        decoded = decoded & Mid(data, start)
        Return decoded
    End Function

    ''' <summary>
    ''' A blank or whitespace log path skips the file. The text box gets each entry at position 0,
    ''' so the newest lines appear first.
    ''' </summary>
    Private Sub Addlog(ByVal tx As String, ByVal LogFile As String, ByRef txtLog As TextBox)
        If Not tx.EndsWith(ControlChars.CrLf) Then tx &= ControlChars.CrLf
        If Not LogFile.Trim() = String.Empty Then IO.File.AppendAllText(LogFile, tx)
        If Not txtLog Is Nothing Then
            txtLog.Text = txtLog.Text.Insert(0, tx)
        End If
    End Sub

    ''' <summary>
    ''' Each attachment is Base64-decoded and turned into text with Encoding.Default, so the result
    ''' depends on the runtime's default encoding.
    ''' </summary>
    Public Function AttachmentsAsListString() As List(Of String)
        Dim l As List(Of String) = New List(Of String)
        For Each val As Xml.XmlNode In m_xmlData.GetElementsByTagName("Attachment")
            Dim data() As Byte = System.Convert.FromBase64String(val.InnerText)
            Dim str As String = System.Text.Encoding.Default.GetString(data)
            l.Add(str)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Filenames are joined with ";" in document order; with no attachments the result is an empty
    ''' string.
    ''' </summary>
    ReadOnly Property AttachmentsAsString As String

        Get
            Dim l As List(Of String) = New List(Of String)
            For Each val As Xml.XmlNode In m_xmlData.GetElementsByTagName("Attachment")
                l.Add(val.Attributes("filename").Value)

            Next

            Return Join(l.ToArray(), ";")

        End Get

    End Property

    ''' <summary>
    ''' Set only by the constructors and read by every other member.
    ''' </summary>
    Private m_xmlData As Xml.XmlDocument
End Class
