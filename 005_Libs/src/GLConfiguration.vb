Imports BelmeRen
Imports BelmeRen.mEvroren

''' <summary>
''' Payroll and sales-tax settings for one GLGestion. Most members hold GL account keys and the
''' Taux members hold rates. Some property names differ from their columns:
''' ComptePayeMontantBrut is stored in ComptePayeClientRegulier and ComptePayeMontantNet in
''' CodeSourcePaye.
''' </summary>
Public Class GLConfiguration
    Inherits GLEntity

    ''' <summary>
    ''' Key of the owning GLGestion. LoadFromGLGestion filters on the FKGLGestion column with this
    ''' kind of value, and GetListForDatabaseOperations writes it back under the same column name.
    ''' </summary>
    Private _FKGLGestion As Integer
    Private _ComptePayeMontantBrut As Integer
    ''' <summary>
    ''' Stays Nothing when the loaded row lacks the ComptePayeCommission column or holds DBNull
    ''' there, and also on a new object. While it is Nothing, GetListForDatabaseOperations leaves
    ''' the column out.
    ''' </summary>
    Private _ComptePayeCommission As Integer?
    Private _ComptePayeMontantNet As Integer
    ''' <summary>
    ''' The seven EmployeurCode fields pair one to one with the seven TotalCode fields below: AE,
    ''' ImpotFed, RRQ, ImpotProv, FSSQ, RQAP and CSST. Only five of those seven have a Taux field.
    ''' ImpotFed and ImpotProv have no rate here.
    ''' </summary>
    Private _AEEmployeurCode As Integer
    Private _ImpotFedEmployeurCode As Integer
    Private _RRQEmployeurCode As Integer
    Private _ImpotProvEmployeurCode As Integer
    Private _FSSQEmployeurCode As Integer
    Private _RQAPEmployeurCode As Integer
    Private _CSSTEmployeurCode As Integer
    Private _AETotalCode As Integer
    Private _ImpotFedTotalCode As Integer
    Private _ImpotProvTotalCode As Integer
    Private _RRQTotalCode As Integer
    Private _FSSQTotalCode As Integer
    Private _RQAPTotalCode As Integer
    Private _CSSTTotalCode As Integer
    ''' <summary>
    ''' Rates are kept as Decimal. GetListForDatabaseOperations formats them with the invariant
    ''' culture, so the decimal separator written is always a period, whatever the current culture.
    ''' </summary>
    Private _TauxAE As Decimal
    Private _TauxRRQ As Decimal
    Private _TauxFSSQ As Decimal
    Private _TauxRQAP As Decimal
    Private _TauxCSST As Decimal
    ''' <summary>
    ''' These four are nullable in the class but are always filled by LoadInformation. On a new
    ''' object they stay Nothing until set.
    ''' </summary>
    Private _TPSCharge As Integer?
    Private _TVQCharge As Integer?
    Private _TPSPaye As Integer?
    Private _TVQPaye As Integer?
    ''' <summary>
    ''' Tax registration numbers kept as free text. On a new object they are Nothing until set.
    ''' After a load they are never Nothing, because LoadInformation converts them with ToString.
    ''' </summary>
    Private _NoTPS As String
    Private _NoTVQ As String
    Private _TauxTPS As Decimal
    Private _TauxTVQ As Decimal
    ''' <summary>
    ''' CompteARecevoir is not nullable, so it reads 0 on a new object. It is always written on
    ''' save.
    ''' </summary>
    Private _CompteARecevoir As Integer
    Private _CompteFournisseurSource As Integer?
    Private _CompteDepotDefault As Integer?

    ''' <summary>
    ''' Must match the column name LoadInformation reads the ID from and the column LoadFromID
    ''' filters on. Changing one without the others breaks loading.
    ''' </summary>
    Friend Overrides ReadOnly Property PrimaryKey As String
        Get
            Return "PKGLConfiguration"
        End Get
    End Property

    ''' <summary>
    ''' Same table name as the literal SQL in LoadFromID and LoadFromGLGestion. Those queries do not
    ''' use this property, so a rename must be made in all three places.
    ''' </summary>
    Friend Overrides ReadOnly Property TableName As String
        Get
            Return "GLConfiguration"
        End Get
    End Property

    ''' <summary>
    ''' Reads 0 until the configuration has been inserted and given an ID.
    ''' </summary>
    Public ReadOnly Property PKGLConfiguration As Integer
        Get
            Return _ID.GetValueOrDefault(0)
        End Get
    End Property

    Public Property FKGLGestion As Integer
        Get
            Return _FKGLGestion
        End Get
        Set(ByVal value As Integer)
            _FKGLGestion = value
        End Set
    End Property

    Public Property ComptePayeMontantBrut As Integer
        Get
            Return _ComptePayeMontantBrut
        End Get
        Set(ByVal value As Integer)
            _ComptePayeMontantBrut = value
        End Set
    End Property

    Public Property ComptePayeCommission As Integer?
        Get
            Return _ComptePayeCommission
        End Get
        Set(ByVal value As Integer?)
            _ComptePayeCommission = value
        End Set
    End Property

    Public Property ComptePayeMontantNet As Integer
        Get
            Return _ComptePayeMontantNet
        End Get
        Set(ByVal value As Integer)
            _ComptePayeMontantNet = value
        End Set
    End Property

    Public Property AEEmployeurCode As Integer
        Get
            Return _AEEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _AEEmployeurCode = value
        End Set
    End Property

    Public Property ImpotFedEmployeurCode As Integer
        Get
            Return _ImpotFedEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _ImpotFedEmployeurCode = value
        End Set
    End Property

    Public Property RRQEmployeurCode As Integer
        Get
            Return _RRQEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _RRQEmployeurCode = value
        End Set
    End Property

    Public Property ImpotProvEmployeurCode As Integer
        Get
            Return _ImpotProvEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _ImpotProvEmployeurCode = value
        End Set
    End Property

    Public Property FSSQEmployeurCode As Integer
        Get
            Return _FSSQEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _FSSQEmployeurCode = value
        End Set
    End Property

    Public Property RQAPEmployeurCode As Integer
        Get
            Return _RQAPEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _RQAPEmployeurCode = value
        End Set
    End Property

    Public Property CSSTEmployeurCode As Integer
        Get
            Return _CSSTEmployeurCode
        End Get
        Set(ByVal value As Integer)
            _CSSTEmployeurCode = value
        End Set
    End Property

    Public Property AETotalCode As Integer
        Get
            Return _AETotalCode
        End Get
        Set(ByVal value As Integer)
            _AETotalCode = value
        End Set
    End Property

    Public Property ImpotFedTotalCode As Integer
        Get
            Return _ImpotFedTotalCode
        End Get
        Set(ByVal value As Integer)
            _ImpotFedTotalCode = value
        End Set
    End Property

    Public Property ImpotProvTotalCode As Integer
        Get
            Return _ImpotProvTotalCode
        End Get
        Set(ByVal value As Integer)
            _ImpotProvTotalCode = value
        End Set
    End Property

    Public Property RRQTotalCode As Integer
        Get
            Return _RRQTotalCode
        End Get
        Set(ByVal value As Integer)
            _RRQTotalCode = value
        End Set
    End Property

    Public Property FSSQTotalCode As Integer
        Get
            Return _FSSQTotalCode
        End Get
        Set(ByVal value As Integer)
            _FSSQTotalCode = value
        End Set
    End Property

    Public Property RQAPTotalCode As Integer
        Get
            Return _RQAPTotalCode
        End Get
        Set(ByVal value As Integer)
            _RQAPTotalCode = value
        End Set
    End Property

    Public Property CSSTTotalCode As Integer
        Get
            Return _CSSTTotalCode
        End Get
        Set(ByVal value As Integer)
            _CSSTTotalCode = value
        End Set
    End Property

    Public Property TauxAE As Decimal
        Get
            Return _TauxAE
        End Get
        Set(ByVal value As Decimal)
            _TauxAE = value
        End Set
    End Property

    Public Property TauxRRQ As Decimal
        Get
            Return _TauxRRQ
        End Get
        Set(ByVal value As Decimal)
            _TauxRRQ = value
        End Set
    End Property

    Public Property TauxFSSQ As Decimal
        Get
            Return _TauxFSSQ
        End Get
        Set(ByVal value As Decimal)
            _TauxFSSQ = value
        End Set
    End Property

    Public Property TauxRQAP As Decimal
        Get
            Return _TauxRQAP
        End Get
        Set(ByVal value As Decimal)
            _TauxRQAP = value
        End Set
    End Property

    Public Property TauxCSST As Decimal
        Get
            Return _TauxCSST
        End Get
        Set(ByVal value As Decimal)
            _TauxCSST = value
        End Set
    End Property

    Public Property TPSCharge As Integer?
        Get
            Return _TPSCharge
        End Get
        Set(ByVal value As Integer?)
            _TPSCharge = value
        End Set
    End Property

    Public Property TVQCharge As Integer?
        Get
            Return _TVQCharge
        End Get
        Set(ByVal value As Integer?)
            _TVQCharge = value
        End Set
    End Property

    Public Property TPSPaye As Integer?
        Get
            Return _TPSPaye
        End Get
        Set(ByVal value As Integer?)
            _TPSPaye = value
        End Set
    End Property

    Public Property TVQPaye As Integer?
        Get
            Return _TVQPaye
        End Get
        Set(ByVal value As Integer?)
            _TVQPaye = value
        End Set
    End Property

    Public Property NoTPS As String
        Get
            Return _NoTPS
        End Get
        Set(ByVal value As String)
            _NoTPS = value
        End Set
    End Property

    Public Property NoTVQ As String
        Get
            Return _NoTVQ
        End Get
        Set(ByVal value As String)
            _NoTVQ = value
        End Set
    End Property

    Public Property TauxTPS As Decimal
        Get
            Return _TauxTPS
        End Get
        Set(ByVal value As Decimal)
            _TauxTPS = value
        End Set
    End Property

    Public Property TauxTVQ As Decimal
        Get
            Return _TauxTVQ
        End Get
        Set(ByVal value As Decimal)
            _TauxTVQ = value
        End Set
    End Property

    Public Property CompteARecevoir As Integer
        Get
            Return _CompteARecevoir
        End Get
        Set(ByVal value As Integer)
            _CompteARecevoir = value
        End Set
    End Property

    Public Property CompteFournisseurSource As Integer?
        Get
            Return _CompteFournisseurSource
        End Get
        Set(ByVal value As Integer?)
            _CompteFournisseurSource = value
        End Set
    End Property

    Public Property CompteDepotDefault As Integer?
        Get
            Return _CompteDepotDefault
        End Get
        Set(ByVal value As Integer?)
            _CompteDepotDefault = value
        End Set
    End Property

    ''' <summary>
    ''' These five rates start at 1. TauxTPS and TauxTVQ stay at 0 until set or loaded.
    ''' </summary>
    Public Sub New()
        ' Set through the properties. LoadInformation overwrites all five from the row, so these
        ' defaults only matter for configurations built in code. Such a configuration, saved
        ' without setting rates, writes 1 for these five and 0 for TauxTPS and TauxTVQ.
        TauxAE = 1
        TauxCSST = 1
        TauxFSSQ = 1
        TauxRQAP = 1
        TauxRRQ = 1
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than throwing when no row has this key.
    ''' </summary>
    Public Shared Function LoadFromID(pkConfiguration As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As GLConfiguration
        ' The key is an Integer, so its ToString text holds only digits and an optional minus
        ' sign. Only dt.Rows(0) is read afterwards.
        Dim dt As DataTable = connexion.GetDataTable("SELECT * FROM GLConfiguration WHERE PKGLConfiguration = " & pkConfiguration.ToString, False)
        If dt.Rows.Count > 0 Then
            Dim configuration As New GLConfiguration
            ' LoadInformation is Private. Callers therefore obtain a loaded configuration only
            ' through this function or LoadFromGLGestion.
            configuration.LoadInformation(dt.Rows(0))
            Return configuration
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Returns Nothing when the GLGestion has no configuration. If several rows share it, only
    ''' the first row returned is loaded.
    ''' </summary>
    Public Shared Function LoadFromGLGestion(GLID As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As GLConfiguration
        ' The query has no ORDER BY. When several rows share the FKGLGestion value, which one
        ' comes first is left to the database.
        Dim dt As DataTable = connexion.GetDataTable("SELECT * FROM GLConfiguration WHERE FKGLGestion = " & GLID.ToString, False)
        If dt.Rows.Count > 0 Then
            Dim configuration As New GLConfiguration
            configuration.LoadInformation(dt.Rows(0))
            Return configuration
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Every column read here must exist in the row, except ComptePayeCommission, which is
    ''' checked first. Most values are assigned through implicit conversion from Object, so a
    ''' DBNull in those columns makes loading fail.
    ''' </summary>
    Private Sub LoadInformation(dataRow As DataRow)
        ' PKGLConfiguration is ReadOnly, so the key is stored straight into the inherited _ID.
        ' CInt throws if the column is DBNull.
        _ID = CInt(dataRow("PKGLConfiguration"))
        ' Assigning an Object straight to an Integer property relies on late-bound implicit
        ' conversion, as under Option Strict Off. A boxed 12 becomes 12, and a numeric string such
        ' as "12" also converts.
        FKGLGestion = dataRow("FKGLGestion")
        ComptePayeMontantBrut = dataRow("ComptePayeClientRegulier")
        If dataRow.Table.Columns.Contains("ComptePayeCommission") AndAlso Not IsDBNull(dataRow("ComptePayeCommission")) Then
            ' EvrorenCInt is given 0 as its fallback for this column.
            ComptePayeCommission = (mDeltek.EvrorenCInt(dataRow("ComptePayeCommission"), 0))
        End If

        ' Each EmployeurCode property is read from the matching ComptePaye...Employeur column.
        ' GetListForDatabaseOperations writes the same column names back.
        AEEmployeurCode = dataRow("ComptePayeAEEmployeur")
        ImpotFedEmployeurCode = dataRow("ComptePayeImpotFedEmployeur")
        RRQEmployeurCode = dataRow("ComptePayeRRQEmployeur")
        ImpotProvEmployeurCode = dataRow("ComptePayeImpotProvEmployeur")
        FSSQEmployeurCode = dataRow("ComptePayeFSSQEmployeur")
        RQAPEmployeurCode = dataRow("ComptePayeRQAPEmployeur")
        CSSTEmployeurCode = dataRow("ComptePayeCSSTEmployeur")

        ' Filled in a different order from the field declarations: ImpotProv comes before RRQ
        ' here. Order has no effect because each assignment is independent.
        AETotalCode = dataRow("ComptePayeAETotal")
        ImpotFedTotalCode = dataRow("ComptePayeImpotFedTotal")
        ImpotProvTotalCode = dataRow("ComptePayeImpotProvTotal")
        RRQTotalCode = dataRow("ComptePayeRRQTotal")
        FSSQTotalCode = dataRow("ComptePayeFSSQTotal")
        RQAPTotalCode = dataRow("ComptePayeRQAPTotal")
        CSSTTotalCode = dataRow("ComptePayeCSSTTotal")

        ' Optional accounts stay Nothing when the column is DBNull. That keeps them out of the
        ' dictionary on the next save.
        If Not IsDBNull(dataRow("CompteFournisseurSource")) Then
            ' CType from Object accepts a boxed integer or a numeric string. For example, a stored
            ' 4010 gives CompteFournisseurSource = 4010.
            CompteFournisseurSource = CType(dataRow("CompteFournisseurSource"), Integer)
        End If

        ComptePayeMontantNet = dataRow("CodeSourcePaye")

        ' These columns are cast without a DBNull check, so each must hold a value even though
        ' the properties are nullable.
        TPSCharge = CType(dataRow("CompteTPSCharge"), Integer)
        TVQCharge = CType(dataRow("CompteTVQCharge"), Integer)
        TPSPaye = CType(dataRow("CompteTPSPaye"), Integer)
        TVQPaye = CType(dataRow("CompteTVQPaye"), Integer)

        ' Each rate column value is converted from Object to Decimal. A stored 0.0163 becomes the
        ' Decimal 0.0163 and replaces the constructor's default of 1.
        TauxAE = dataRow("TauxAE")
        TauxRRQ = dataRow("TauxRRQ")
        TauxFSSQ = dataRow("TauxFSSQ")
        TauxRQAP = dataRow("TauxRQAP")
        TauxCSST = dataRow("TauxCSST")

        ' These replace the 0 that TauxTPS and TauxTVQ hold after construction.
        TauxTPS = dataRow("TauxTPS")
        TauxTVQ = dataRow("TauxTVQ")

        ' Unlike their neighbours, these two survive DBNull, because DBNull.ToString returns an
        ' empty string. A null NoTPS therefore comes back as "", and the next save writes ""
        ' rather than leaving the column null.
        NoTPS = dataRow("NoTPS").ToString
        NoTVQ = dataRow("NoTVQ").ToString

        CompteARecevoir = dataRow("CompteARecevoir")
        If Not IsDBNull(dataRow("CompteDepotDefault")) Then
            ' Goes through the value's text form. The column must therefore print as a whole
            ' number such as 42; text such as 42.5 makes Integer.Parse throw FormatException. A
            ' DBNull leaves CompteDepotDefault at whatever it held before this call.
            CompteDepotDefault = Integer.Parse(dataRow("CompteDepotDefault").ToString)
        End If
    End Sub

    ''' <summary>
    ''' Keys are database column names, not property names. The four TPS/TVQ accounts are always
    ''' included, even when unset. Only the three optional fields at the end are skipped when
    ''' empty.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As System.Collections.Generic.Dictionary(Of String, String)
        ' Dictionary.Add throws on a duplicate key, so every column name may appear only once in
        ' this list. A new column needs exactly one Add, paired with a read in LoadInformation.
        Dim dico As New Dictionary(Of String, String)
        ' Integers are written with plain ToString. They carry no decimal part, so the current
        ' culture does not change their text.
        dico.Add("FKGLGestion", FKGLGestion.ToString)
        dico.Add("ComptePayeClientRegulier", ComptePayeMontantBrut.ToString)
        dico.Add("ComptePayeAEEmployeur", AEEmployeurCode.ToString)
        dico.Add("ComptePayeImpotFedEmployeur", ImpotFedEmployeurCode.ToString)
        dico.Add("ComptePayeRRQEmployeur", RRQEmployeurCode.ToString)
        dico.Add("ComptePayeImpotProvEmployeur", ImpotProvEmployeurCode.ToString)
        dico.Add("ComptePayeFSSQEmployeur", FSSQEmployeurCode.ToString)
        dico.Add("ComptePayeRQAPEmployeur", RQAPEmployeurCode.ToString)
        dico.Add("ComptePayeCSSTEmployeur", CSSTEmployeurCode.ToString)
        dico.Add("ComptePayeAETotal", AETotalCode.ToString)
        dico.Add("ComptePayeImpotFedTotal", ImpotFedTotalCode.ToString)
        dico.Add("ComptePayeImpotProvTotal", ImpotProvTotalCode.ToString)
        dico.Add("ComptePayeRRQTotal", RRQTotalCode.ToString)
        dico.Add("ComptePayeFSSQTotal", FSSQTotalCode.ToString)
        dico.Add("ComptePayeRQAPTotal", RQAPTotalCode.ToString)
        dico.Add("ComptePayeCSSTTotal", CSSTTotalCode.ToString)
        ' Written under CodeSourcePaye, the column LoadInformation reads ComptePayeMontantNet
        ' from. The two must stay paired or the value will not round-trip.
        dico.Add("CodeSourcePaye", ComptePayeMontantNet.ToString)
        ' Nullable(Of Integer).ToString gives "" when there is no value. An unset TPSCharge is
        ' therefore sent as an empty string, and a value of 2310 is sent as "2310".
        dico.Add("CompteTPSCharge", TPSCharge.ToString)
        dico.Add("CompteTVQCharge", TVQCharge.ToString)
        dico.Add("CompteTPSPaye", TPSPaye.ToString)
        dico.Add("CompteTVQPaye", TVQPaye.ToString)
        ' With the invariant culture, a rate of 1.5 is written as "1.5" even when the current
        ' culture would format it as "1,5".
        dico.Add("TauxAE", TauxAE.ToString(System.Globalization.CultureInfo.InvariantCulture))
        dico.Add("TauxRRQ", TauxRRQ.ToString(System.Globalization.CultureInfo.InvariantCulture))
        dico.Add("TauxFSSQ", TauxFSSQ.ToString(System.Globalization.CultureInfo.InvariantCulture))
        dico.Add("TauxRQAP", TauxRQAP.ToString(System.Globalization.CultureInfo.InvariantCulture))
        dico.Add("TauxCSST", TauxCSST.ToString(System.Globalization.CultureInfo.InvariantCulture))
        ' Passed through unchanged. On a configuration built in code and never given a number, the
        ' dictionary value is Nothing; after a load it is at least "".
        dico.Add("NoTPS", NoTPS)
        dico.Add("NoTVQ", NoTVQ)
        dico.Add("TauxTPS", TauxTPS.ToString(System.Globalization.CultureInfo.InvariantCulture))
        dico.Add("TauxTVQ", TauxTVQ.ToString(System.Globalization.CultureInfo.InvariantCulture))
        ' CompteARecevoir is always written, so a new configuration that never sets it saves 0.
        dico.Add("CompteARecevoir", CompteARecevoir.ToString)
        ' These fields are added only when they hold a value, so an insert or update with them
        ' unset does not write those columns.
        If ComptePayeCommission.HasValue Then dico.Add("ComptePayeCommission", ComptePayeCommission.ToString)
        If CompteFournisseurSource.HasValue Then dico.Add("CompteFournisseurSource", CompteFournisseurSource.ToString)
        ' HasValue was checked just before, so Value cannot throw here. The resulting text is the
        ' same as CompteDepotDefault.ToString.
        If CompteDepotDefault.HasValue Then dico.Add("CompteDepotDefault", CompteDepotDefault.Value.ToString)
        Return dico
    End Function

End Class
