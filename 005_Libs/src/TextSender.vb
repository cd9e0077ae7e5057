''' <summary>
''' Posts an SMS as form fields sid, token, numFrom, numTo and body to the gateway URL from the
''' SmsGatewayUrl setting, or to a built-in default. Any exception during the upload makes the
''' result False; otherwise it is True.
''' </summary>
Public Class TextSender

    Public Shared Function Send(sID As String, Token As String, NumFrom As String, NumTo As String, msg As String) As Boolean
        Dim res As Boolean = True
        Dim coll As New Collections.Specialized.NameValueCollection()  'to hold the param and value of all
        coll.Add("sid", sID)
        coll.Add("token", Token)
        coll.Add("numFrom", NumFrom)
        coll.Add("numTo", NumTo)
        coll.Add("body", msg)
        Using client = New Net.WebClient
            Try
                client.UploadValues(mEvroren.g_Settings.ValueOr("SmsGatewayUrl", "http://sms-gateway.example/caution/sms/test.php"), coll)
            Catch ex As Exception
                res = False
            End Try
        End Using

        Return res
    End Function

End Class
