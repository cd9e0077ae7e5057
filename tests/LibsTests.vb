''' <summary>005_Libs joined to the build: the download import (L2) through the library's own calls.</summary>
Public Class LibsTests

    ''' <summary>A 240-character CSIO record: the tag and length, then text at 1-based columns.</summary>
    Private Shared Function Record(ByVal TagLength As String, ByVal ParamArray Fields() As Object) As String
        Dim r As Char() = TagLength.PadRight(240).ToCharArray
        For i = 0 To Fields.Length - 1 Step 2
            Dim Text As String = CStr(Fields(i + 1))
            Text.CopyTo(0, r, CInt(Fields(i)) - 1, Text.Length)
        Next
        Return New String(r)
    End Function

    Private Shared Function Message(ByVal Police As String, ByVal Nom As String) As String
        Return Record("1MHG161", 11, "IBM519ECMU01", 29, "IBM450MAURIC", 47, "AG01") &
               Record("2TRG240", 26, "APV", 31, "NBS", 168, "001") &
               Record("5BIS240", 32, Nom) &
               Record("5BPI240", 31, Police, 56, "BPI7") &
               Record("3MTG240")
    End Function

    <Fact>
    Public Sub L2_ImporterDossier_PlainAndPackedFilesGiveDownloadsRows()
        mEvroren.G_DBConnection = SchemaDb.Create("t_libs_dl")
        Dim Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Dim Cie = Directory.CreateDirectory(Path.Combine(Folder, "Cie")).FullName
        File.WriteAllText(Path.Combine(Cie, "a.dat"), Message("POL-1", "Tremblay Jean"))
        ' Run-length packed: 0x1D, two hex digits for the count, then the character.
        Dim Packed = Message("POL-2", "Roy Marie").Replace(New String(" "c, 40), Chr(&H1D) & "28 ")
        Assert.Contains(ChrW(&H1D).ToString, Packed)
        File.WriteAllText(Path.Combine(Cie, "b.dat"), Packed)

        Assert.True(Libs.DownloadImportFichier.ImporterDossier(Folder))

        Dim dt = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Downloads ORDER BY NoPolice")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("POL-1", dt(0)("NoPolice"))
        Assert.Equal("Tremblay Jean", dt(0)("NomClient"))
        Assert.Equal("POL-2", dt(1)("NoPolice"))
        Assert.Equal("Roy Marie", dt(1)("NomClient"))
        For Each Row As DataRow In dt.Rows
            Assert.Equal(1, CInt(Row("Statut")))
            Assert.Equal("A_Envoyer", Row("EnvoyerStatus"))
            Assert.Equal("IBM519ECMU01", Row("AddrOrigin"))
            Assert.Equal("APV", Row("LOBCode"))
            Assert.Equal("BPI7", Row("CodeAgentBPI"))
        Next
        Assert.Empty(Directory.GetFiles(Cie, "*.dat"))
        Assert.Equal(2, Directory.GetFiles(Path.Combine(Cie, "BACK"), "*.bak").Length)
    End Sub
End Class
