''' <summary>
''' Runs the loopback stand-ins together for the program to use: Servers.exe [first port]
''' [user:password ...]. Prints the settings that point the code at them; Enter stops them.
''' </summary>
Public Module Program
    Public Sub Main(ByVal Args As String())
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 8601)
        Dim Sms As New SmsGateway(Port), ESlip As New ESlipService(Port + 1), Phone As New TelephonyService(Port + 2), Vellatix As New VellatixService(Port + 3)
        For Each Account In Args.Skip(1).Select(Function(a) a.Split(":"c))
            Sms.Accounts(Account(0)) = Account(1)
            ESlip.Accounts(Account(0)) = Account(1)
            Vellatix.Accounts(Account(0)) = Account(1)
            Phone.User = Account(0) : Phone.Password = Account(1)
        Next
        Console.WriteLine("SmsGatewayUrl=" & Sms.Url & "/sms" & vbLf & "eDeliveryUrl=" & ESlip.Url & vbLf & "B2B2CUrl=" & Phone.Url & "/{0}" & vbLf & "FonecoUrl=" & Phone.Url & vbLf & "VellatixService=" & Vellatix.Url)
        Console.ReadLine()
    End Sub
End Module
