' Maps one row of the GLOperation table, a single accounting entry inside a GL transaction, onto a
' GLEntity subclass. Load builds an instance from a row, and GetListForDatabaseOperations turns an
' instance back into column-name to text pairs for writing. Reverse joins the two: it takes or
' loads an entry, inserts a negated copy under a given transaction, then marks the original with a
' separate column update. A new instance needs a nonzero transaction key and a nonzero employee
' key before it can be written, because building the column list throws otherwise.
Imports BelmeRen


Public Class GLOperation
    Inherits GLEntity

    Const _TableName As String = "GLOperation"
    Const _PrimaryKey As String = "PKGLOperation"

#Region "DB Fields"

    ''' <summary>
    ''' Set when the instance is created, so a new entry, reversals included, is stamped with its
    ''' construction time; Load overwrites it with the stored value.
    ''' </summary>
    Private _dateOperation As Date = Date.Now

    ''' <summary>
    ''' Reads the key held by the base class; an entry that has no key yet reports 0 rather than
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property PKGLOperation As Integer
        Get
            Return _ID.GetValueOrDefault(0)
        End Get
    End Property

    Private _FKGLTransaction As Integer
    Public Property FKGLTransaction As Integer
        Get
            Return _FKGLTransaction
        End Get
        Set(ByVal value As Integer)
            _FKGLTransaction = value
        End Set
    End Property

    Private _FKCodeSource As Integer?
    Public Property FKCodeSource As Integer?
        Get
            Return _FKCodeSource
        End Get
        Set(ByVal value As Integer?)
            _FKCodeSource = value
        End Set
    End Property

    Private _FKCodeDestination As Integer?
    Public Property FKCodeDestination As Integer?
        Get
            Return _FKCodeDestination
        End Get
        Set(ByVal value As Integer?)
            _FKCodeDestination = value
        End Set
    End Property

    Private _FKEmployerFait As Integer
    Public Property FKEmployerFait As Integer
        Get
            Return _FKEmployerFait
        End Get
        Set(ByVal value As Integer)
            _FKEmployerFait = value
        End Set
    End Property

    Private _FKPourEntity As Integer?
    Public Property FKPourEntity As Integer?
        Get
            Return _FKPourEntity
        End Get
        Set(ByVal value As Integer?)
            _FKPourEntity = value
        End Set
    End Property

    Private _PourEntityName As String
    Public Property PourEntityName As String
        Get
            Return _PourEntityName
        End Get
        Set(ByVal value As String)
            _PourEntityName = value
        End Set
    End Property

    Private _FKPourEntityType As String
    Public Property FKPourEntityType As String
        Get
            Return _FKPourEntityType
        End Get
        Set(ByVal value As String)
            _FKPourEntityType = value
        End Set
    End Property

    Private _FKPaiementMethod As PaiementMethodType?
    Public Property FKPaiementMethod As PaiementMethodType?
        Get
            Return _FKPaiementMethod
        End Get
        Set(ByVal value As PaiementMethodType?)
            _FKPaiementMethod = value
        End Set
    End Property

    Private _Amount As Decimal
    Public Property Amount As Decimal
        Get
            Return _Amount
        End Get
        Set(ByVal value As Decimal)
            _Amount = value
        End Set
    End Property

    Private _Tps As Boolean = False
    Public Property Tps As Boolean
        Get
            Return _Tps
        End Get
        Set(ByVal value As Boolean)
            _Tps = value
        End Set
    End Property

    Private _Tvq As Boolean = False
    Public Property Tvq As Boolean
        Get
            Return _Tvq
        End Get
        Set(ByVal value As Boolean)
            _Tvq = value
        End Set
    End Property

    Private _HisContreEcriture As Boolean = False
    Public Property HisContreEcriture As Boolean
        Get
            Return _HisContreEcriture
        End Get
        Set(ByVal value As Boolean)
            _HisContreEcriture = value
        End Set
    End Property

    Private _TauxTaxeUsed As Decimal
    Public Property TauxTaxeUsed As Decimal
        Get
            Return _TauxTaxeUsed
        End Get
        Set(ByVal value As Decimal)
            _TauxTaxeUsed = value
        End Set
    End Property

    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _FKGLConfigurationPayeTypeCompte As Integer?
    Public Property FKGLConfigurationPayeTypeCompte As Integer?
        Get
            Return _FKGLConfigurationPayeTypeCompte
        End Get
        Set(ByVal value As Integer?)
            _FKGLConfigurationPayeTypeCompte = value
        End Set
    End Property

    Private _EntreeJournal As String
    Public Property EntreeJournal As String
        Get
            Return _EntreeJournal
        End Get
        Set(ByVal value As String)
            _EntreeJournal = value
        End Set
    End Property

    Public Property DateOperation As Date
        Get
            Return _dateOperation
        End Get
        Set(ByVal value As Date)
            _dateOperation = value
        End Set
    End Property

    Private _DateEffective As Date
    Public Property DateEffective As Date
        Get
            Return _DateEffective
        End Get
        Set(ByVal value As Date)
            _DateEffective = value
        End Set
    End Property

    ''' <summary>
    ''' In general the date of the period is the effective date of the operation
    ''' So we reuse effective date as its date
    ''' </summary>
    Public ReadOnly Property DatePeriode As Date
        Get
            Return DateEffective
        End Get
    End Property



    Private _NoReference As String
    Public Property NoReference As String
        Get
            Return _NoReference
        End Get
        Set(ByVal value As String)
            _NoReference = value
        End Set
    End Property

    Private _NoCheque As Integer?
    Public Property NoCheque As Integer?
        Get
            Return _NoCheque
        End Get
        Set(ByVal value As Integer?)
            _NoCheque = value
        End Set
    End Property

    ''' <summary>
    ''' Not among the columns GetListForDatabaseOperations writes; it reaches the table only through
    ''' the separate update in Reverse, and Load reads it back so a second reversal can be refused.
    ''' </summary>
    Private _RenverseBy As Integer?
    Public Property RenverseBy As Integer?
        Get
            Return _RenverseBy
        End Get
        Set(ByVal value As Integer?)
            _RenverseBy = value
        End Set
    End Property

    Private _FKGLInvoicePay As Integer?
    Public Property FKGLInvoicePay As Integer?
        Get
            Return _FKGLInvoicePay
        End Get
        Set(ByVal value As Integer?)
            _FKGLInvoicePay = value
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Both keys are required here, but 0 is accepted; the zero check only happens when the column
    ''' list is built.
    ''' </summary>
    Public Sub New(ByVal fKGLTransaction As Integer, ByVal fKEmployerFait As Integer)

        Me.FKGLTransaction = fKGLTransaction
        Me.FKEmployerFait = fKEmployerFait

    End Sub

    Friend Overrides ReadOnly Property PrimaryKey As String
        Get
            Return _PrimaryKey
        End Get
    End Property

    Friend Overrides ReadOnly Property TableName As String
        Get
            Return _TableName
        End Get
    End Property

    ''' <summary>
    ''' Builds the column-name to text map for writing this entry; the primary key and RenverseBy
    ''' are never included, and most optional columns are left out rather than sent as empty text.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As Dictionary(Of String, String)

        Dim myList As New Dictionary(Of String, String)

        If FKCodeSource IsNot Nothing Then myList.Add("FKCodeSource", FKCodeSource.ToString)
        If FKCodeDestination IsNot Nothing Then myList.Add("FKCodeDestination", FKCodeDestination.ToString)
        ' Throws when the transaction or employee key is 0; the pairs already added are discarded
        ' along with the dictionary.
        If FKGLTransaction = 0 Then Throw New InvalidOperationException("Aucun no de transaction")
        myList.Add("FKGLTransaction", FKGLTransaction.ToString)
        If FKEmployerFait = 0 Then Throw New InvalidOperationException("Aucun no d'employer")
        myList.Add("FKEmployerFait", FKEmployerFait.ToString)
        ' Entity key and type are added together and only for a nonzero key, so a key of 0 counts
        ' the same as no entity.
        If FKPourEntity IsNot Nothing AndAlso FKPourEntity <> 0 Then
            myList.Add("FKPourEntity", FKPourEntity.ToString)
            myList.Add("FKPourEntityType", FKPourEntityType.ToString)
        End If
        ' The column name differs from the property name, and the enum is stored as its underlying
        ' integer.
        If FKPaiementMethod IsNot Nothing Then myList.Add("FKGLPaiementMethod", CInt(FKPaiementMethod).ToString)
        ' In Visual Basic, comparing a string with Nothing through <> also matches the empty
        ' string, so Nothing and empty names are skipped, whitespace-only names fail the trim
        ' test, and stored names lose their leading and trailing spaces.
        If PourEntityName <> Nothing AndAlso Not PourEntityName.Trim.IsNullOrEmpty Then
            myList.Add("PourEntityName", PourEntityName.Trim)
        End If
        If FKGLConfigurationPayeTypeCompte IsNot Nothing Then myList.Add("FKGLConfigurationPayeTypeCompte", FKGLConfigurationPayeTypeCompte.ToString)
        ' Invariant culture keeps a period as the decimal separator whatever the machine's
        ' culture, so 12.5 is sent as "12.5" and not "12,5".
        myList.Add("Amount", Amount.ToString(System.Globalization.CultureInfo.InvariantCulture))
        ' Booleans are written as the text 1 or 0, here and for Tvq and HisContreEcriture.
        myList.Add("Tps", IIf(Tps, "1", "0").ToString)
        myList.Add("Tvq", IIf(Tvq, "1", "0").ToString)
        If TauxTaxeUsed <> 0 Then
            myList.Add("TauxTaxeUsed", TauxTaxeUsed.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        myList.Add("HisContreEcriture", IIf(HisContreEcriture, "1", "0").ToString)
        myList.Add("Description", Description.ToString)
        ' The three dates use a 24-hour pattern, so 2:05 PM becomes 14:05:00 in the time part;
        ' DatePeriode repeats DateEffective.
        myList.Add("DateOperation", DateOperation.ToString("yyyy-MM-dd HH:mm:ss"))
        myList.Add("DateEffective", DateEffective.ToString("yyyy-MM-dd HH:mm:ss"))
        myList.Add("DatePeriode", DatePeriode.ToString("yyyy-MM-dd HH:mm:ss"))

        ' Added even when NoReference is Nothing, unlike the other optional text columns.
        myList.Add("NoReference", NoReference)
        ' Skipped for Nothing or empty text, by the same Visual Basic string comparison used for
        ' the name above.
        If EntreeJournal <> Nothing Then myList.Add("EntreeJournal", EntreeJournal.ToString)
        If NoCheque IsNot Nothing Then myList.Add("NoCheque", NoCheque.ToString)
        If FKGLInvoicePay IsNot Nothing Then myList.Add("FKGLInvoicePay", FKGLInvoicePay.ToString)

        Return myList
    End Function

    ''' <summary>
    ''' Loads the entry by key and hands it to the other overload; Load throws when the key matches
    ''' no row, so nothing is inserted in that case.
    ''' </summary>
    Public Shared Function Reverse(ByVal operationID As Integer, ByVal transactionID As Integer, ByRef connexion As cConnectDatabaseForComptabilite, ByRef user As cEmployee) As Nullable(Of Integer)
        Return Reverse(Load(operationID, connexion), transactionID, connexion, user)
    End Function

    ''' <summary>
    ''' Inserts a counter-entry into transactionID, made by user, then writes the new entry's
    ''' key into RenverseBy of the original row. It returns the new key, or Nothing without
    ''' writing anything when the original is already reversed (RenverseBy set). The insert and the update
    ''' are separate calls, so a failing update leaves the counter-entry saved without the link
    ''' back to it.
    ''' </summary>
    Public Shared Function Reverse(ByVal operation As GLOperation, ByVal transactionID As Integer, ByRef connexion As cConnectDatabaseForComptabilite, ByRef user As cEmployee) As Nullable(Of Integer)

        If operation.RenverseBy.GetValueOrDefault(0) <> 0 Then Return Nothing
        Dim oper As New GLOperation(transactionID, user.ID)
        ' With a Nothing FKPourEntity the comparison yields Nothing, which If treats as false.
        ' Because the entity key and type are copied again unconditionally below, the only
        ' distinct effect of this block is to copy the entity name and invoice payment key, and
        ' only when the original has a nonzero entity.
        If operation.FKPourEntity <> 0 Then
            oper.FKPourEntity = operation.FKPourEntity
            oper.FKPourEntityType = operation.FKPourEntityType
            oper.PourEntityName = operation.PourEntityName
            oper.FKGLInvoicePay = operation.FKGLInvoicePay
        End If
        oper.FKCodeSource = operation.FKCodeSource
        oper.FKCodeDestination = operation.FKCodeDestination

        oper.FKPourEntity = operation.FKPourEntity
        oper.FKPourEntityType = operation.FKPourEntityType
        oper.FKPaiementMethod = operation.FKPaiementMethod
        ' The counter-entry carries the opposite sign, so 150.00 becomes -150.00, while the tax
        ' flags and rate are copied unchanged.
        oper.Amount = operation.Amount * -1
        oper.Tps = operation.Tps
        oper.Tvq = operation.Tvq
        oper.TauxTaxeUsed = operation.TauxTaxeUsed
        oper.Description = "Reversement de " & operation.Description

        ' The effective date is the moment of reversal, not the original's date, and DateOperation
        ' keeps its construction-time default. EntreeJournal, FKGLConfigurationPayeTypeCompte and
        ' HisContreEcriture are not copied, so they stay at their defaults.
        oper.DateEffective = Now
        oper.NoReference = operation.NoReference
        oper.NoCheque = operation.NoCheque

        ' The new key is read from PKGLOperation after this call; if the insert leaves the key
        ' unset, 0 is written into RenverseBy and returned.
        connexion.Insert(oper)

        Dim myUpdates As New Dictionary(Of String, String)
        myUpdates.Add("RenverseBy", oper.PKGLOperation.ToString)
        ' Only RenverseBy is written, matched on the original's key, so the original amount and
        ' all other columns stay as they were.
        connexion.Update(_TableName, myUpdates, "PKGLOperation = " & operation.PKGLOperation.ToString, False)

        Return oper.PKGLOperation
    End Function

    ''' <summary>
    ''' Returns the keys of every entry in one transaction, in the order the query yields them, or
    ''' an empty list when there are none; the integer parameter is concatenated into the SQL text.
    ''' </summary>
    Public Shared Function GetIDsFromTransactionID(ByVal transactionID As Integer, ByVal connexion As cConnectDatabaseForComptabilite) As List(Of Integer)

        Dim dt As cEvrorenDataTable = connexion.GetDataTable("SELECT PKGLOperation FROM GLOperation WHERE FKGLTransaction = " & transactionID.ToString, False)
        Dim returnList As New List(Of Integer)
        For Each row As DataRow In dt.Rows

            returnList.Add(Integer.Parse(row(_PrimaryKey).ToString))

        Next
        Return returnList

    End Function

    ''' <summary>
    ''' Throws InvalidOperationException when no row has this key. Null FKCodeSource,
    ''' FKCodeDestination, FKGLPaiementMethod, NoCheque, RenverseBy, FKGLInvoicePay and
    ''' FKGLConfigurationPayeTypeCompte columns load as Nothing, so a reversal leaves them out of
    ''' its insert as Save does.
    ''' </summary>
    Public Shared Function Load(ByVal id As Integer, connexion As cConnectDatabaseForComptabilite) As GLOperation
        Dim dt As cEvrorenDataTable = connexion.GetDataTable("SELECT * FROM GLOperation WHERE PKGLOperation = " & id, False)
        If (dt.Rows.Count > 0) Then

            ' The constructor receives the transaction and employee keys, and the initializer then
            ' fills the base key and the other columns. The payment method text goes through
            ' Enum.Parse, which accepts a member name or its numeric text, and then CInt. Tps, Tvq
            ' and TauxTaxeUsed take the raw column values by implicit conversion, and the dates
            ' are parsed back from their text form in the current culture.
            Return New GLOperation(Integer.Parse(dt.Rows(0)("FKGLTransaction").ToString), Integer.Parse(dt.Rows(0)("FKEmployerFait").ToString)) With {
                ._ID = Integer.Parse(dt.Rows(0)(_PrimaryKey).ToString),
                .FKCodeSource = If(IsDBNull(dt.Rows(0)("FKCodeSource")), New Integer?, Integer.Parse(dt.Rows(0)("FKCodeSource").ToString)),
                .FKCodeDestination = If(IsDBNull(dt.Rows(0)("FKCodeDestination")), New Integer?, Integer.Parse(dt.Rows(0)("FKCodeDestination").ToString)),
                .FKPourEntity = Integer.Parse(dt.Rows(0)("FKPourEntity").ToString),
                .FKPourEntityType = dt.Rows(0)("FKPourEntityType").ToString,
                .PourEntityName = dt.Rows(0)("PourEntityName").ToString,
                .FKPaiementMethod = If(IsDBNull(dt.Rows(0)("FKGLPaiementMethod")), New Integer?, CInt([Enum].Parse(GetType(PaiementMethodType), dt.Rows(0)("FKGLPaiementMethod").ToString))),
                .Amount = Decimal.Parse(dt.Rows(0)("Amount").ToString),
                .Tps = dt.Rows(0)("Tps"),
                .Tvq = dt.Rows(0)("Tvq"),
                .TauxTaxeUsed = dt.Rows(0)("TauxTaxeUsed"),
                .Description = dt.Rows(0)("Description").ToString,
                .DateEffective = Date.Parse(dt.Rows(0)("DateEffective").ToString),
                .DateOperation = Date.Parse(dt.Rows(0)("DateOperation").ToString),
                .NoReference = dt.Rows(0)("NoReference").ToString,
                .EntreeJournal = dt.Rows(0)("EntreeJournal").ToString,
                .NoCheque = If(IsDBNull(dt.Rows(0)("NoCheque")), New Integer?, Integer.Parse(dt.Rows(0)("NoCheque").ToString)),
                .RenverseBy = If(IsDBNull(dt.Rows(0)("RenverseBy")), New Integer?, Integer.Parse(dt.Rows(0)("RenverseBy").ToString)),
                .FKGLInvoicePay = If(IsDBNull(dt.Rows(0)("FKGLInvoicePay")), New Integer?, Integer.Parse(dt.Rows(0)("FKGLInvoicePay").ToString)),
                .FKGLConfigurationPayeTypeCompte = If(IsDBNull(dt.Rows(0)("FKGLConfigurationPayeTypeCompte")), New Integer?, Integer.Parse(dt.Rows(0)("FKGLConfigurationPayeTypeCompte").ToString))
            }
        Else
            Throw New InvalidOperationException("No operation found using this ID")
        End If
    End Function


End Class
