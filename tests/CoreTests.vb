''' <summary>Database access and settings, through the library's own calls.</summary>
Public Class CoreTests

    <Fact>
    Public Sub InsertReadUpdateScalar()
        Dim cn = TestDb.Connect(TestDb.Create("t_core"))
        cn.ExecuteNonQueryDistant("CREATE TABLE Essai (PKEssai INT AUTO_INCREMENT PRIMARY KEY, Nom VARCHAR(50), Montant DECIMAL(10,2))")
        ' Insert accepts string or object values and returns the new key. The apostrophe in O'Neil
        ' must survive quoting.
        Dim first = cn.Insert("Essai", New Dictionary(Of String, String) From {{"Nom", "Tremblay"}, {"Montant", "12.50"}})
        Dim second = cn.Insert("Essai", New Dictionary(Of String, Object) From {{"Nom", "O'Neil"}, {"Montant", 3D}})
        Assert.Equal(first + 1, second)

        ' The last argument is a raw SQL condition.
        cn.Update("Essai", New Dictionary(Of String, String) From {{"Montant", "20"}}, "PKEssai = " & first)
        Dim dt As cEvrorenDataTable = cn.GetDataTable("SELECT Nom, Montant FROM Essai ORDER BY PKEssai")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("O'Neil", dt(1)("Nom"))
        Assert.Equal(20D, CDec(dt(0)("Montant")))
        ' After the update, 20 + 3 gives 23.
        Assert.Equal(23D, CDec(cn.GetDataScalar("SELECT SUM(Montant) FROM Essai")))
    End Sub

    <Fact>
    Public Sub FailedQueryReturnsMinusTwo()
        Dim cn = TestDb.Connect(TestDb.Create("t_core_err"))
        ' A failed statement must return -2 rather than throw.
        Assert.Equal(-2, cn.ExecuteNonQueryDistant("UPDATE TableAbsente SET x = 1"))
    End Sub

    <Fact>
    Public Sub SettingsSavedAndLoadedBack()
        Dim Saved = mEvroren.g_SettingsFilePath
        ' The GUID folder does not exist yet, so the first load finds no file.
        mEvroren.g_SettingsFilePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString, "Settings.ini")
        Try
            mEvroren.g_Settings.Clear()
            mEvroren.g_LoadSettings(True, False)
            Assert.Empty(mEvroren.g_Settings)

            mEvroren.g_Settings("CurrentIP") = "127.0.0.1"
            ' The value contains = and ;, and it must come back unchanged.
            mEvroren.g_Settings("UserPass") = "a=b;c"
            mEvroren.g_Settings_Save()
            mEvroren.g_Settings.Clear()
            mEvroren.g_LoadSettings(True, False)
            Assert.Equal("127.0.0.1", mEvroren.g_Settings("CurrentIP"))
            Assert.Equal("a=b;c", mEvroren.g_Settings("UserPass"))
        Finally
            ' The global path is put back even if an assertion fails.
            mEvroren.g_SettingsFilePath = Saved
        End Try
    End Sub
End Class
