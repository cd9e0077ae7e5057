Imports Libs.ServiceFinancierVellatix

''' <summary>
''' Runs the loopback stand-ins together for the program to use: Servers.exe [first port]
''' [user:password ...] [payments file]. Prints the settings that point the code at them, then each
''' SMS queued; Enter stops them. The payments file gives Vellatix's transactions, one a line:
''' PKTransaction;DateOperation;NoVellatix;NoReference;NomClient;PrenomClient;MontantTotalTransaction;PoliceID;TypePolice;Prime;Taxe;Frais
''' </summary>
Public Module Program
    Public Sub Main(ByVal Args As String())
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 8601)
        Dim Sms As New SmsGateway(Port), ESlip As New ESlipService(Port + 1), Phone As New TelephonyService(Port + 2), Vellatix As New VellatixService(Port + 3)
        For Each Account In Args.Skip(1).Where(Function(a) Not File.Exists(a)).Select(Function(a) a.Split(":"c))
            Sms.Accounts(Account(0)) = Account(1)
            ESlip.Accounts(Account(0)) = Account(1)
            Vellatix.Accounts(Account(0)) = Account(1)
            Phone.User = Account(0) : Phone.Password = Account(1)
        Next
        For Each f In Args.Skip(1).Where(AddressOf File.Exists).SelectMany(Function(a) File.ReadAllLines(a)).Select(Function(l) l.Split(";"c))
            Vellatix.Transactions.Add(New Transaction With {.PKTransaction = CInt(f(0)), .DateOperation = CDate(f(1)), .NoVellatix = f(2), .NoReference = f(3), .NomClient = f(4), .PrenomClient = f(5), .MontantTotalTransaction = CDec(Val(f(6))),
                .PoliceDetails = New List(Of PoliceDetail) From {New PoliceDetail With {.PoliceID = f(7), .TypePolice = f(8), .Prime = Val(f(9)), .Taxe = Val(f(10)), .Frais = Val(f(11))}}})
        Next
        Console.WriteLine("SmsGatewayUrl=" & Sms.Url & "/sms" & vbLf & "eDeliveryUrl=" & ESlip.Url & vbLf & "B2B2CUrl=" & Phone.Url & "/{0}" & vbLf & "FonecoUrl=" & Phone.Url & vbLf & "VellatixService=" & Vellatix.Url)
        Console.ReadLine()
    End Sub
End Module
