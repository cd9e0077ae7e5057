Imports BelmeRen

''' <summary>
''' A transaction of the accounting: groups the GLOperation entries of one movement, in the
''' GLTransaction table. FKGLTransactionAncestor is set to its own key on first insert.
''' </summary>
Public Class GLTransaction
    Inherits GLEntity

    ''' <summary>
    ''' These constants are what the PrimaryKey and TableName overrides below return.
    ''' </summary>
    Const _PrimaryKey As String = "PKGLTransaction"
    Const _TableName As String = "GLTransaction"

    ''' <summary>
    ''' The key lives in the inherited _ID field, so this property and the base class read and write
    ''' one value.
    ''' </summary>
    Public Property PKGLTransaction() As Integer?
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer?)
            Me._ID = value
        End Set
    End Property
    Public Property Source As String
    Public Property Remarque As String
    Public Property FKGLGestion As Integer
    Public Property FKGLInvoice As Integer?
    Public Property FKGLTransactionRenverseBy As Integer?
    Public Property FKGLTransactionAncestor As Integer?
    Public Property FKGLTransactionType As Integer
    Public Property Montant As Decimal
    Public Property TPS As Decimal
    Public Property TVQ As Decimal

    ''' <summary>
    ''' Builds column-to-text pairs for this row. The three nullable foreign keys are left out
    ''' entirely when Nothing, instead of being added as empty. Source and Remarque are added even
    ''' when Nothing.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As Dictionary(Of String, String)
        Dim returnList As New Dictionary(Of String, String)
        returnList.Add("Source", Source)
        returnList.Add("Remarque", Remarque)
        ' The non-nullable keys are always included, so an unset one is written as "0".
        returnList.Add("FKGLGestion", FKGLGestion.ToString)
        If FKGLInvoice IsNot Nothing Then returnList.Add("FKGLInvoice", FKGLInvoice.Value.ToString)
        If FKGLTransactionRenverseBy IsNot Nothing Then returnList.Add("FKGLTransactionRenverseBy", FKGLTransactionRenverseBy.Value.ToString)
        If FKGLTransactionAncestor IsNot Nothing Then returnList.Add("FKGLTransactionAncestor", FKGLTransactionAncestor.Value.ToString)
        returnList.Add("FKGLTransactionType", FKGLTransactionType.ToString)
        ' The invariant culture keeps a period as the decimal separator. Example: 12.5 becomes
        ' "12.5" even under a French culture that would give "12,5".
        returnList.Add("Montant", Montant.ToString(System.Globalization.CultureInfo.InvariantCulture))
        returnList.Add("TPS", TPS.ToString(System.Globalization.CultureInfo.InvariantCulture))
        returnList.Add("TVQ", TVQ.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Return returnList
    End Function

    ''' <summary>
    ''' Overrides of GLEntity members. They return the constants above.
    ''' </summary>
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
End Class
