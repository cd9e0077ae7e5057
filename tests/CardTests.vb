Imports System.Windows.Forms

''' <summary>The 1.09 schema brought up by the upgrade once for the card tests, with the lists the card reads.</summary>
Public Class CardDb
    Public Const Name As String = "t_card"
    Public ReadOnly User As New cEmployee

    Public Sub New()
        SchemaDb.Create(Name)
        mEvroren.G_DBConnection = TestDb.Connect(Name)
        mEvroren.g_Licence.LoadLicence(1)
        ChangementBD.ChangementBDAll()
        ChangementBD.UpdateSMS()
        Dim cn = mEvroren.G_DBConnection
        cn.ExecuteNonQueryDistant("INSERT INTO Categories (PKCategorie, Active, DescFR, DescEN, CustomOrder) VALUES (1, 1, 'Client', 'Client', 1);" &
            "INSERT INTO LstRelationIndividu (PKRelIndividu, Active, DescFR, DescEN) VALUES (1, 1, 'Principal', 'Main'), (2, 1, 'Conjoint', 'Spouse'), (3, 1, 'Enfant', 'Child');" &
            "ALTER TABLE LstVille CHANGE PKLstVille PKVille INT NOT NULL AUTO_INCREMENT;" &
            "INSERT INTO eMailType (PKeMailType, DescFR, DescEN) VALUES (1, 'Maison', 'Home');" &
            "DELETE FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = 'Sexe'; INSERT INTO EvrorenPublic.CodeNonCSIO (Groupe, Code, DescFR, DescEN) VALUES ('Sexe', 'M', 'Homme', 'Male'), ('Sexe', 'F', 'Femme', 'Female');")
        User.LoadEmploye(2)
    End Sub

    ''' <summary>A client file with one client of the given type; returns the client's key and the file's.</summary>
    Public Function Client(TypeClient As String, ByRef Fiche As Integer) As Integer
        Dim cn = mEvroren.G_DBConnection
        Fiche = cn.Insert("FicheClient", New Dictionary(Of String, String) From {{"FKModule", "1"}, {"FKEmploye", "2"}, {"FKSucc", "1"}, {"FKCabinet", "1"}})
        Dim Pk = cn.Insert("Clients", New Dictionary(Of String, String) From {{"FKFicheClient", Fiche.ToString}, {"TypeClient", TypeClient}, {"Nom", "Tremblay"}, {"Prenom", "Luc"},
            {"FKRelIndividu", "1"}, {"FKCategorie", "1"}, {"CodeSalut", "-"}, {"CodeStatut", "-"}, {"Sexe", "M"}, {"FKClientCommunicationList", "1"}, {"Ville", "Québec"}})
        cn.Update("FicheClient", New Dictionary(Of String, String) From {{"FKClient", Pk.ToString}}, "PKFicheClient = " & Fiche)
        Return Pk
    End Function
End Class

''' <summary>B8-B12: the client card (person, company), its addresses, e-mails and phones, and sending an e-mail.</summary>
Public Class CardTests
    Implements IClassFixture(Of CardDb)

    Private ReadOnly Db As CardDb

    Public Sub New(ByVal Db As CardDb)
        Me.Db = Db
        mEvroren.g_Settings("CurrentDBName") = CardDb.Name
        mEvroren.G_DBConnection = TestDb.Connect(CardDb.Name)
    End Sub

    Private Shared Function Find(Of T As Control)(Parent As Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function Host(Card As Control) As EvrorenForm
        Dim frm As New EvrorenForm
        frm.Controls.Add(Card)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    <Fact>
    Public Sub B8_PersonCardLoadsChangesAndSavesWithLog()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Personnel", Fiche)
        Dim Card As New ucPersonne(Db.User, "frmClientPersonnel", "ucPersonne1")
        Using frm = Host(Card)
            Card.PKRelIndividus = 1
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Dim txtNom = Find(Of TextBox)(Card, "txtNom")
            Assert.Equal("Tremblay", txtNom.Text)
            Assert.Equal("Principal", Card.Title)
            txtNom.Text = "Gagnon"
            Assert.Equal(Pk, Card.SaveClient(Fiche))
            frm.Close()
        End Using
        Assert.Equal("Gagnon", G_DBConnection.GetDataScalar("SELECT Nom FROM Clients WHERE PKClient = " & Pk))
        Assert.Contains("Nom", G_DBConnection.GetDataScalar("SELECT Description FROM LogUsers WHERE FKType = 3 AND FKFiche = " & Fiche).ToString)
    End Sub
End Class
