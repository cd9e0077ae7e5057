' Stands in for ProcolWinManager.exe, the outside document manager that ucPILigne.OuvrirProcol
' launches with the client file, policy and screen of the line. It files each request it receives
' (its command line) in Demandes.txt beside itself, one request a line.
Module Program
    Sub Main()
        Dim Dossier = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        Dim Ligne = Environment.CommandLine.Substring(Environment.CommandLine.IndexOf(".exe", StringComparison.OrdinalIgnoreCase) + 4).Trim().TrimStart(""""c).Trim()
        IO.File.AppendAllText(IO.Path.Combine(Dossier, "Demandes.txt"), Ligne & Environment.NewLine)
    End Sub
End Module
