' Holds the fields that suppliers and customers have in common; both kinds live in the single
' GLFournisseurClient table and are told apart by its IsClient column. A subclass fixes the role
' by setting the Friend _isClient flag in its constructor, and IsClient exposes that flag
' read-only. GetListForDatabaseOperations flattens the properties, the nested Adress included,
' into column-name/string pairs. GetAdresse reads those same address columns back for one key.
' Delete removes nothing; it only writes Actif = 0 through the connection's Update.
Imports BelmeRen

''' <summary>
''' MustInherit with a Protected constructor, so instances come only from subclasses such as
''' GLFournisseur, which sets _isClient in its own constructor.
''' </summary>
Public MustInherit Class GLFournisseurClient
    Inherits GLEntity
    Private Const _TableName As String = "GLFournisseurClient"
    Private Const _PrimaryKey As String = "PKGLFournisseurClient"

    Private _Name As String
    Private _NoTps As String
    Private _NoTVQ As String
    Private _Adress As Adress
    Private _NoTelephone As String
    Private _NoFax As String
    Private _Site As String
    Private _Courriel As String
    Private _PersonneRessource As String
    Private _IsPersonne As Boolean
    Private _FKGLGestion As Integer
    Private _FKGLCodeAsso As Integer

    ''' <summary>
    ''' A Friend field rather than a property setter, so only code in this assembly can set the
    ''' role; it is written out as the IsClient column.
    ''' </summary>
    Friend _isClient As Boolean

    Protected Sub New()

    End Sub

#Region "Property"
    Private _Actif As Boolean
    ''' <summary>
    ''' Read-write, unlike the key properties of the other entities here, so callers can assign _ID
    ''' directly.
    ''' </summary>
    Public Property PKGLFournisseurClient() As Nullable(Of Integer)
        Get
            Return _ID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _ID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property NoTps() As String
        Get
            Return _NoTps
        End Get
        Set(ByVal value As String)
            _NoTps = value
        End Set
    End Property

    Public Property NoTVQ() As String
        Get
            Return _NoTVQ
        End Get
        Set(ByVal value As String)
            _NoTVQ = value
        End Set
    End Property

    Public Property Adress() As Adress
        Get
            Return _Adress
        End Get
        Set(ByVal value As Adress)
            _Adress = value
        End Set
    End Property

    Public Property NoTelephone() As String
        Get
            Return _NoTelephone
        End Get
        Set(ByVal value As String)
            _NoTelephone = value
        End Set
    End Property

    Public Property NoFax() As String
        Get
            Return _NoFax
        End Get
        Set(ByVal value As String)
            _NoFax = value
        End Set
    End Property

    Public Property Site() As String
        Get
            Return _Site
        End Get
        Set(ByVal value As String)
            _Site = value
        End Set
    End Property

    Public Property Courriel() As String
        Get
            Return _Courriel
        End Get
        Set(ByVal value As String)
            _Courriel = value
        End Set
    End Property

    Public Property PersonneRessource() As String
        Get
            Return _PersonneRessource
        End Get
        Set(ByVal value As String)
            _PersonneRessource = value
        End Set
    End Property

    Public Property IsPersonne() As Boolean
        Get
            Return _IsPersonne
        End Get
        Set(ByVal value As Boolean)
            _IsPersonne = value
        End Set
    End Property

    Public Property FKGLGestion() As Integer
        Get
            Return _FKGLGestion
        End Get
        Set(ByVal value As Integer)
            _FKGLGestion = value
        End Set
    End Property

    Public Property FKGLCodeAsso() As Integer
        Get
            Return _FKGLCodeAsso
        End Get
        Set(ByVal value As Integer)
            _FKGLCodeAsso = value
        End Set
    End Property

    Public ReadOnly Property IsClient() As Boolean
        Get
            Return _isClient
        End Get
    End Property

    Public Property Actif() As Boolean
        Get
            Return _Actif
        End Get
        Set(ByVal value As Boolean)
            _Actif = value
        End Set
    End Property

#End Region

    Friend Overrides ReadOnly Property PrimaryKey() As String
        Get
            Return _PrimaryKey
        End Get
    End Property

    Friend Overrides ReadOnly Property TableName() As String
        Get
            Return _TableName
        End Get
    End Property

#Region "Return list of property (in string) to processInsert/Update/Delete"
    ''' <summary>
    ''' Reads the five address columns of the row with this key and copies each one, as text, into a
    ''' new Adress.
    ''' </summary>
    Public Shared Function GetAdresse(ByRef connexion As cConnectDatabase, ByVal id As Integer) As Adress
        Dim allAdress As New Adress
        ' ElementAtOrDefault(0) yields Nothing when no row matches, and the column reads below
        ' then throw; ToString turns a NULL column into an empty string.
        Dim row As DataRow = connexion.GetDataTable("SELECT Rue, App, Ville, Province, CodePostal FROM GLFournisseurClient WHERE PKGLFournisseurClient = " + id.ToString, False).AsEnumerable.ElementAtOrDefault(0)
        allAdress.Rue = row("Rue").ToString
        allAdress.App = row("App").ToString
        allAdress.Ville = row("Ville").ToString
        allAdress.Province = row("Province").ToString
        allAdress.CodePostal = row("CodePostal").ToString

        Return allAdress
    End Function


    ''' <summary>
    ''' Adress is dereferenced for five columns, so it must be set before this is called or it
    ''' throws.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As Generic.Dictionary(Of String, String)
        Dim lst As New Generic.Dictionary(Of String, String)

        lst.Add("Name", Name)
        lst.Add("NoTps", NoTps)
        lst.Add("NoTvq", NoTVQ)
        lst.Add("Rue", Adress.Rue)
        lst.Add("App", Adress.App)
        lst.Add("Ville", Adress.Ville)
        lst.Add("Province", Adress.Province)
        lst.Add("CodePostal", Adress.CodePostal)
        lst.Add("NoTelephone", NoTelephone)
        lst.Add("NoFax", NoFax)
        lst.Add("Site", Site)
        lst.Add("Courriel", Courriel)
        lst.Add("PersonneRessource", PersonneRessource)
        ' The flags become "1" or "0"; IIf returns Object, so ToString supplies the string.
        lst.Add("IsPersonne", IIf(IsPersonne, "1", "0").ToString)
        lst.Add("IsClient", IIf(IsClient, "1", "0").ToString)
        lst.Add("Actif", IIf(Actif, "1", "0").ToString)
        lst.Add("FKGLGestion", FKGLGestion.ToString)
        ' A value of 0 is treated as no association code: 0 leaves the column out of the pairs,
        ' while 5 writes "5".
        If FKGLCodeAsso <> 0 Then
            lst.Add("FKGLCodeAsso", FKGLCodeAsso.ToString)
        End If

        Return lst
    End Function

    ''' <summary>
    ''' The row stays in the table, so queries that filter on Actif = 1, such as
    ''' GetFournisseursList, stop returning it.
    ''' </summary>
    Public Shared Sub Delete(ByVal glfournisseurID As Integer, ByVal connexion As cConnectDatabase)
        Dim lst As New Generic.Dictionary(Of String, String)
        lst.Add("Actif", "0")
        ' Shared, so it names the table through the _TableName constant rather than the TableName
        ' instance property.
        connexion.Update(_TableName, lst, "PkGLFournisseurClient = " + glfournisseurID.ToString, False)
    End Sub
#End Region


End Class
