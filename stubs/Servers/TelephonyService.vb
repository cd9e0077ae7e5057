' Stands in for the telephony services B2B2CConnect talks to: the hosted B2B2C PBX
' (https://<branch>.vpbx.b2b2c.ca/ci/*.php with basic auth, setting B2B2CUrl), an MCJ PBX
' (<Succursales.B2B2CAddressIP>/clicktodial.php, clicktolisten.php with the secret) and Foneco
' (https://api.konexim.net/v2/*.php with the key, setting FonecoUrl). Click-to-call places a call
' under a new unique id and records it as a WAV; listen plays a recording (or an uploaded file)
' on the extension; download hands the recording over; sendCDR lists the calls of a period.
Public Class TelephonyService
    Inherits LoopbackHttp

    ''' <summary>The branch's B2B2CUser and B2B2CPwd (the password is also the MCJ secret and the Foneco key).</summary>
    Public User As String, Password As String
    Public ReadOnly Calls As New List(Of PhoneCall)
    ''' <summary>What was played, as "extension: unique id or uploaded file name".</summary>
    Public ReadOnly Played As New List(Of String)

    Public Class PhoneCall
        Public UniqueID As String, Number As String, Extension As String, Name As String, Start As Date, Recording As Byte()
    End Class

    Public Sub New(Optional ByVal Port As Integer = 0)
        MyBase.New(Port)
    End Sub

    Protected Overrides Function Answer(ByVal Path As String, ByVal Fields As NameValueCollection, ByVal Body As Byte(), ByVal Context As HttpListenerContext) As Byte()
        If Path.Contains("/ci/") Then
            If Not BasicAuth(Context, User, Password) Then Return Text("Unauthorized")
        ElseIf If(Fields("secret"), Fields("key")) <> Password Then
            Context.Response.StatusCode = 403
            Return Text("Acces refuse")
        End If
        If (Context.Request.ContentType & "").StartsWith("multipart/form-data") Then ReadMultipart(Body, Context.Request.ContentType, Fields)
        Dim Extension As String = If(Fields("Extension"), Fields("user"))
        Dim Found As PhoneCall
        SyncLock Calls
            Found = Calls.FirstOrDefault(Function(c) c.UniqueID = If(If(Fields("UniqueID"), Fields("uniqueid")), Fields("calluid")) OrElse c.UniqueID & ".wav" = Fields("RecordingFile"))
            Select Case Path.Substring(Path.LastIndexOf("/"c) + 1)
                Case "click2Call.php", "clicktodial.php", "click2dial.php"
                    Dim NewCall As New PhoneCall With {.UniqueID = (Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds.ToString("0") & "." & (Calls.Count + 1),
                        .Number = If(Fields("Number"), Fields("number")), .Extension = Extension, .Name = If(Fields("CName"), Fields("name")), .Start = Now}
                    If Not System.Text.RegularExpressions.Regex.IsMatch(NewCall.Number & "", "^[0-9]{7,15}$") Then Return Text("Error: invalid number")
                    NewCall.Recording = Wave(NewCall.Number)
                    Calls.Add(NewCall)
                    Return Text("Success: call placed, UniqueID=" & NewCall.UniqueID)
                Case "click2Listen.php", "clicktolisten.php", "playrecording.php"
                    If Fields("UploadedFile") IsNot Nothing Then
                        Played.Add(Extension & ": " & Fields("UploadedFile"))
                        Return Text("Success: " & Fields("UploadedFile") & " playing on " & Extension)
                    End If
                    If Found Is Nothing Then Return Text("Fichier d'enregistrement introuvable")
                    Played.Add(Extension & ": " & Found.UniqueID)
                    Return Text("Success: " & Found.UniqueID & " playing on " & Extension)
                Case "click2Download.php", "getrecording.php"
                    If Found Is Nothing Then Return Text("Fichier d'enregistrement introuvable")
                    Return Found.Recording
                Case "sendCDR.php"
                    Return Text(String.Join(vbCrLf, Calls.Where(Function(c) c.Start >= CDate(Fields("Debut")) AndAlso c.Start < CDate(Fields("Fin"))).
                                            Select(Function(c) String.Join(";", c.UniqueID, c.Start.ToString("yyyy-MM-dd HH:mm:ss"), c.Number, c.Extension, c.Name))))
            End Select
        End SyncLock
        Context.Response.StatusCode = 404
        Return Text("Not found")
    End Function

    ''' <summary>The call's recording: 8 kHz 8-bit mono, one 100 ms tone per dialled digit.</summary>
    Private Shared Function Wave(ByVal Number As String) As Byte()
        Dim Samples As New List(Of Byte)
        For Each Digit As Char In Number
            For i = 0 To 799
                Samples.Add(CByte(128 + 100 * Math.Sin(2 * Math.PI * (400 + 100 * Val(Digit)) * i / 8000)))
            Next
        Next
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + Samples.Count) : w.Write(Encoding.ASCII.GetBytes("WAVEfmt "))
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write(Encoding.ASCII.GetBytes("data")) : w.Write(Samples.Count) : w.Write(Samples.ToArray)
            w.Flush()
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>Adds the text parts of a multipart body to Fields, and the file part's name as UploadedFile.</summary>
    Private Shared Sub ReadMultipart(ByVal Body As Byte(), ByVal ContentType As String, ByVal Fields As NameValueCollection)
        Dim Latin1 = Encoding.GetEncoding(28591)
        Dim Boundary = "--" & ContentType.Substring(ContentType.IndexOf("boundary=") + 9)
        For Each Part In Latin1.GetString(Body).Split({Boundary}, StringSplitOptions.RemoveEmptyEntries)
            Dim HeaderEnd = Part.IndexOf(vbCrLf & vbCrLf)
            If HeaderEnd < 0 Then Continue For
            Dim Header = Part.Substring(0, HeaderEnd)
            Dim Name = System.Text.RegularExpressions.Regex.Match(Header, "name=""([^""]*)""").Groups(1).Value
            Dim FileName = System.Text.RegularExpressions.Regex.Match(Header, "filename=""([^""]*)""")
            Dim Value = Part.Substring(HeaderEnd + 4).TrimEnd(vbCr, vbLf)
            If FileName.Success Then Fields("UploadedFile") = FileName.Groups(1).Value & " (" & Value.Length & " bytes)" Else Fields(Name) = Value
        Next
    End Sub
End Class
