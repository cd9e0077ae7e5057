' Stands in for SupportDeltek.exe, the outside support program 003 starts from its own folder
' (frmTransfertSansPapier.btnSupport, choice 1): it notes the request, with the time and the
' user's name, in SupportDeltek.log beside itself, and ends.
Module SupportDeltek
    Sub Main()
        Dim Log As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SupportDeltek.log")
        IO.File.AppendAllText(Log, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " support demandé par " & Environment.UserName & Environment.NewLine)
    End Sub
End Module
