' Maps one row of the GLInvoice table and holds queries that read invoices through their
' GLTransaction and GLOperation rows. An invoice's fields leave the object as column-name/string
' pairs from GetListForDatabaseOperations, with the shipping Adress spread over address columns.
' The shared functions take a cConnectDatabaseForComptabilite and build SQL around an integer ID.
' GetNextNoFacture picks the next number per GLGestion. GetInvoiceEncaissement and
' GetInvoicePaiement mirror each other for clients and suppliers, returning per-invoice totals
' whose summed operation amounts do not net to zero.
Imports BelmeRen

Public Class GLInvoice
    Inherits GLEntity
    Private _Numero As String
    Private _InHouse As Boolean
    Private _FKGLEmployerVendeur As Nullable(Of Integer)
    ''' <summary>
    ''' The shipping address has no table of its own; it is written into the invoice's Rue, App,
    ''' Ville, Province and CodePostal columns.
    ''' </summary>
    Private _ShippingAdress As Adress
    Private _Message As String
    Private _FKGLGestion As Integer
    Private _FKInvoiceType As Nullable(Of e_InvoiceType)

    Private Const _TableName As String = "GLInvoice"

    Public Sub New()

    End Sub

#Region "Property Property"
    ''' <summary>
    ''' Returns 0 instead of Nothing while no key is set.
    ''' </summary>
    Public ReadOnly Property PKGLInvoice() As Integer
        Get
            Return _ID.GetValueOrDefault(0)
        End Get
    End Property

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property InHouse() As Boolean
        Get
            Return _InHouse
        End Get
        Set(ByVal Value As Boolean)
            _InHouse = Value
        End Set
    End Property

    Public Property FKGLEmployerVendeur() As Nullable(Of Integer)
        Get
            Return _FKGLEmployerVendeur
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            _FKGLEmployerVendeur = Value
        End Set
    End Property

    Public Property ShippingAdress() As Adress
        Get
            Return _ShippingAdress
        End Get
        Set(ByVal Value As Adress)
            _ShippingAdress = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal Value As String)
            _Message = Value
        End Set
    End Property

    Public Property FKGLGestion() As Integer
        Get
            Return _FKGLGestion
        End Get
        Set(ByVal Value As Integer)
            _FKGLGestion = Value
        End Set
    End Property

    Public Property FKInvoiceType() As Nullable(Of e_InvoiceType)
        Get
            Return _FKInvoiceType
        End Get
        Set(ByVal Value As Nullable(Of e_InvoiceType))
            _FKInvoiceType = Value
        End Set
    End Property

#End Region


    Friend Overrides ReadOnly Property PrimaryKey() As String
        Get
            ' Given as a literal; it names the same PKGLInvoice column that the joins in the
            ' queries below use.
            Return "PKGLInvoice"
        End Get
    End Property

    Friend Overrides ReadOnly Property TableName() As String
        Get
            Return _TableName
        End Get
    End Property

#Region "Return list of property (in string) to processInsert/Update/Delete"
    ''' <summary>
    ''' Numero and Message are called with ToString and ShippingAdress is dereferenced five times,
    ''' so all three must be set before calling or this throws.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As Generic.Dictionary(Of String, String)
        Dim lst As New Generic.Dictionary(Of String, String)

        lst.Add("Numero", Numero.ToString)
        lst.Add("InHouse", If(InHouse = True, "1", "0"))
        ' Optional keys are left out when Nothing; the invoice type is sent as its underlying
        ' integer through CInt, so a member with value 2 gives "2".
        If FKGLEmployerVendeur IsNot Nothing Then
            lst.Add("FKGLEmployerVendeur", FKGLEmployerVendeur.Value.ToString)
        End If
        If FKInvoiceType IsNot Nothing Then
            lst.Add("FKInvoiceType", CInt(Me.FKInvoiceType.Value).ToString)
        End If
        lst.Add("FKGLGestion", FKGLGestion.ToString)
        lst.Add("Rue", ShippingAdress.Rue)
        lst.Add("App", ShippingAdress.App)
        lst.Add("Ville", ShippingAdress.Ville)
        lst.Add("Province", ShippingAdress.Province)
        lst.Add("CodePostal", ShippingAdress.CodePostal)
        lst.Add("Message", Message.ToString)

        Return lst
    End Function
#End Region

#Region "Function"

    ''' <summary>
    ''' Computes the next invoice number for one GLGestion, looking only at invoices reached through
    ''' operations whose FKPourEntityType is 'Client'.
    ''' </summary>
    Public Shared Function GetNextNoFacture(ByVal GLID As Integer, ByVal connexion As cConnectDatabaseForComptabilite) As Integer
        ' MAX over no rows is NULL, so the COUNT runs first and an empty set returns 1 directly.
        If Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM GLInvoice AS GI JOIN GLTransaction  AS GT ON GT.FKGLInvoice = GI.PKGLInvoice JOIN GLOperation AS GO ON GO.`FKGLTransaction` = GT.`PKGLTransaction` WHERE GT.FKGLGestion = " & GLID & " AND GO.`FKPourEntityType` = 'Client';").ToString) = 0 Then
            Return 1
        Else
            ' A NULL number counts as 0, and each number is raised by 1 before MAX is taken.
            ' Existing numbers 7 and 12 give 13, and when every number is NULL the result is 1.
            Return Integer.Parse(connexion.GetDataScalar("SELECT MAX(IFNULL(Numero, 0) + 1)  FROM GLInvoice AS GI JOIN GLTransaction  AS GT ON GT.FKGLInvoice = GI.PKGLInvoice JOIN GLOperation AS GO ON GO.`FKGLTransaction` = GT.`PKGLTransaction` WHERE GT.FKGLGestion = " & GLID & " AND GO.`FKPourEntityType` = 'Client';").ToString)
        End If
    End Function

    ''' <summary>
    ''' Get Invoice à crédits (Client) encore ouverte a ce jour
    ''' </summary>
    ''' <param name="clientID">ID du client</param>
    ''' <param name="connexion">Connexion Db</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInvoiceEncaissement(ByVal clientID As Integer, ByVal connexion As cConnectDatabaseForComptabilite) As cEvrorenDataTable
        ' The inner UNION sums amounts per invoice for this client in two branches. Rows without
        ' FKGLInvoicePay (with FKCodeDestination = 0) keep their sign, and rows with
        ' FKGLInvoicePay (with FKCodeSource = 0) are negated. Both branches skip transactions that
        ' have a FKGLTransactionRenverseBy. The outer query splits the results into OriginalTotal
        ' (positive parts) and ActualPaiement (negative parts, sign flipped) and keeps only
        ' invoices whose Balance is nonzero. For example, 100 and -40 give OriginalTotal 100,
        ' ActualPaiement 40 and Balance 60, so the invoice is kept; 100 and -100 give Balance 0,
        ' so it drops out.
        Dim requete As String = String.Format("SELECT PKGLTransaction, PKGLInvoice, MAX(DateEffective) AS DateEffective, Numero, Remarque, " +
        "SUM(IF(Amount > 0, Amount, 0)) AS OriginalTotal, SUM(IF(Amount < 0, Amount, 0)) * - 1 AS ActualPaiement, SUM(Amount) AS Balance, " +
        "FKPourEntity, PourEntityName, FKPourEntityType, EntreeJournal " + vbCrLf +
        "FROM (SELECT PKGLTransaction, GI.PKGLInvoice, MAX(GO.DateEffective) AS DateEffective, Numero, Remarque, SUM(GO.Amount) AS Amount, " +
        "GO.FKPourEntity, GO.PourEntityName, GO.FKPourEntityType, GO.EntreeJournal " +
        "FROM GLInvoice AS GI " +
        "JOIN GLTransaction AS GT ON GT.FKGLInvoice = GI.PKGLInvoice " +
        "JOIN GLOperation AS GO ON GO.FKGLTransaction = GT.PKGLTransaction " +
        "WHERE GO.FKPourEntity = {0} AND GO.FKPourEntityType = 'Client' AND GO.FKCodeDestination = 0 AND GT.FKGLTransactionRenverseBy IS NULL AND FKGLInvoicePay IS NULL " +
        "GROUP BY GI.PKGLInvoice " +
        "UNION " +
        "SELECT PKGLTransaction, GI.PKGLInvoice, MAX(GO.DateEffective) AS DateEffective, Numero, Remarque, SUM(GO.Amount) * - 1 AS Amount, GO.FKPourEntity, GO.PourEntityName, GO.FKPourEntityType, GO.EntreeJournal " +
        "FROM GLInvoice AS GI " +
        "JOIN GLTransaction AS GT ON GT.FKGLInvoice = GI.PKGLInvoice " +
        "JOIN GLOperation AS GO ON GO.FKGLTransaction = GT.PKGLTransaction " +
        "WHERE GO.FKPourEntity = {0} AND GO.FKPourEntityType = 'Client' AND GO.FKCodeSource = 0 AND GT.FKGLTransactionRenverseBy IS NULL AND FKGLInvoicePay IS NOT NULL " +
        "GROUP BY GI.PKGLInvoice) AS AllOperation " +
        "GROUP BY PKGLInvoice HAVING Balance <> 0;", clientID.ToString)
        ' An empty table means no client invoice still has a nonzero balance.
        Return connexion.GetDataTable(requete, False)
    End Function

    ''' <summary>
    ''' Get Invoice à crédits (Fournisseur) encore ouverte a ce jour
    ''' </summary>
    ''' <param name="clientID">ID du Fournisseur</param>
    ''' <param name="connexion">Connexion Db</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInvoicePaiement(ByVal clientID As Integer, ByVal connexion As cConnectDatabaseForComptabilite) As cEvrorenDataTable
        ' Same shape as GetInvoiceEncaissement but for 'Fournisseur' rows, with FKCodeSource and
        ' FKCodeDestination swapped between the two branches. The signs are unchanged, so rows
        ' without FKGLInvoicePay still count as positive and Balance keeps its meaning.
        Dim requete As String = String.Format("SELECT PKGLTransaction, PKGLInvoice, MAX(DateEffective) AS DateEffective, Numero, Remarque, " +
        "SUM(IF(Amount > 0, Amount, 0)) AS OriginalTotal, SUM(IF(Amount < 0, Amount, 0)) * - 1 AS ActualPaiement, SUM(Amount) AS Balance, " +
        "FKPourEntity, PourEntityName, FKPourEntityType, EntreeJournal " + vbCrLf +
        "FROM (SELECT PKGLTransaction, GI.PKGLInvoice, MAX(GO.DateEffective) AS DateEffective, Numero, Remarque, SUM(GO.Amount) AS Amount, " +
        "GO.FKPourEntity, GO.PourEntityName, GO.FKPourEntityType, GO.EntreeJournal " +
        "FROM GLInvoice AS GI " +
        "JOIN GLTransaction AS GT ON GT.FKGLInvoice = GI.PKGLInvoice " +
        "JOIN GLOperation AS GO ON GO.FKGLTransaction = GT.PKGLTransaction " +
        "WHERE GO.FKPourEntity = {0} AND GO.FKPourEntityType = 'Fournisseur' AND GO.FKCodeSource = 0 AND GT.FKGLTransactionRenverseBy IS NULL AND FKGLInvoicePay IS NULL " +
        "GROUP BY GI.PKGLInvoice " +
        "UNION " +
        "SELECT PKGLTransaction, GI.PKGLInvoice, MAX(GO.DateEffective) AS DateEffective, Numero, Remarque, SUM(GO.Amount) * - 1 AS Amount, GO.FKPourEntity, GO.PourEntityName, GO.FKPourEntityType, GO.EntreeJournal " +
        "FROM GLInvoice AS GI " +
        "JOIN GLTransaction AS GT ON GT.FKGLInvoice = GI.PKGLInvoice " +
        "JOIN GLOperation AS GO ON GO.FKGLTransaction = GT.PKGLTransaction " +
        "WHERE GO.FKPourEntity = {0} AND GO.FKPourEntityType = 'Fournisseur' AND GO.FKCodeDestination = 0 AND GT.FKGLTransactionRenverseBy IS NULL AND FKGLInvoicePay IS NOT NULL " +
        "GROUP BY GI.PKGLInvoice) AS AllOperation " +
        "GROUP BY PKGLInvoice HAVING Balance <> 0;", clientID.ToString)
        ' An empty table means no supplier invoice still has a nonzero balance.
        Return connexion.GetDataTable(requete, False)
    End Function

#End Region

End Class
