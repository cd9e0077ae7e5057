''' <summary>
''' Maps one row of the GLConfigurationPayeTypeCompte table: French and English descriptions, a
''' GLSectionPaye value and an active flag, keyed by the inherited _ID. GetListForDatabaseOperations
''' turns all four into column-name/string pairs. SectionPaye and Active are private, and nothing in
''' this class assigns them, so what they write is whatever their fields hold by default.
''' </summary>
Public Class GLConfigurationPayeTypeCompte
    Inherits GLEntity


    Private Const _PrimaryKey As String = "PKGLConfigurationPayeTypeCompte"
    Private Const _TableName As String = "GLConfigurationPayeTypeCompte"

    Public Sub New()

    End Sub

    Public ReadOnly Property PKGLConfigurationPayeTypeCompte() As Nullable(Of Integer)
        Get
            Return Me._ID
        End Get
    End Property


    Private _DescFR As String
    Public Property DescFR() As String
        Get
            Return _DescFR
        End Get
        Set(ByVal Value As String)
            _DescFR = Value
        End Set
    End Property
    Private _DescEN As String
    Public Property DescEN() As String
        Get
            Return _DescEN
        End Get
        Set(ByVal Value As String)
            _DescEN = Value
        End Set
    End Property
    Private _SectionPaye As GLSectionPaye
    Private Property SectionPaye() As GLSectionPaye
        Get
            Return _SectionPaye
        End Get
        Set(ByVal Value As GLSectionPaye)
            _SectionPaye = Value
        End Set
    End Property
    Private _Active As Boolean
    Private Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal Value As Boolean)
            _Active = Value
        End Set
    End Property
#Region "Return list of property (in string) to processInsert/Update/Delete"

    Friend Overrides Function GetListForDatabaseOperations() As Generic.Dictionary(Of String, String)
        Dim lst As New Generic.Dictionary(Of String, String)
        ' Descriptions are passed as they are, Nothing included.
        lst.Add("DescFR", DescFR)
        lst.Add("DescEN", DescEN)
        ' The column receives whatever text GLSectionPaye's ToString produces.
        lst.Add("SectionPaye", SectionPaye.ToString)
        ' Booleans are stored as "1" or "0"; IIf returns Object, hence the trailing ToString.
        lst.Add("Active", IIf(Active, "1", "0").ToString)
        Return lst
    End Function
#End Region

#Region "Mandatory subs/functions of all cEntity"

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


#End Region


End Class
