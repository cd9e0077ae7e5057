' Shows one task as text. The constructor stores the task key. On Load, a single query fetches the
' task with its type, subtype, client file, client and policy, then writes the client name, phone
' number and content into the text box on separate lines. The client file key from that row is
' kept for callers through GetFicheClient, which reads 0 until Load has found the row. Focus
' entering the text box raises TextBoxFocus with this control as sender.
Imports System.ComponentModel

Public Class TaskInterpreter

    Private FKFicheClient As Integer
    Public ReadOnly Property GetFicheClient() As Integer
        Get
            Return FKFicheClient
        End Get
    End Property

#Region "Constructor and var assignment"
    Private m_PKTache As Integer
    ''' <summary>
    ''' The key is stored before InitializeComponent and is read only when Load fires.
    ''' </summary>
    Public Sub New(ByVal PKTache As Integer)
        m_PKTache = PKTache
        InitializeComponent()
    End Sub

    Private Sub TaskInterpreter_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        GetInfoTache()
    End Sub

    Private Sub GetInfoTache()
        ' The name comes from the insured client on the task's policy, matched on both client file
        ' and policy number, when there is one. Otherwise it comes from the client of the task's
        ' client file. Missing name parts become empty strings and the result is trimmed.
        Dim reqSql As String = "SELECT T.PkTache, T.Contenu, T.DatePour, T.FKFicheClient, TST.`NomSousTypeFR`, TST.`NomSousTypeEN`, TT.`NomTypeEN`, TT.`NomTypeFR`, " & vbCrLf & _
                    "T.NoTelephone, " & vbCrLf & _
                    "IF(CA.PKClient IS NULL, TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')),' ',TRIM(IFNULL(C.`Nom`,'')))), TRIM(CONCAT(TRIM(IFNULL(CA.`Prenom`,'')),' ',TRIM(IFNULL(CA.`Nom`,''))))) AS NomClient" & vbCrLf & _
                "FROM Taches AS T" & vbCrLf & _
                "JOIN `TachesSousType` AS TST" & vbCrLf & _
                "  ON TST.`PkSousType` = T.`FkSousType`" & vbCrLf & _
                "JOIN `TachesType` AS TT" & vbCrLf & _
                "  ON TT.`PkType` = T.`FkType`" & vbCrLf & _
                "LEFT JOIN FicheClient AS FC" & vbCrLf & _
                "  ON FC.`PKFicheClient` = T.`FKFicheClient`" & vbCrLf & _
                "LEFT JOIN Clients AS C" & vbCrLf & _
                "  ON C.`PKClient` = FC.`FKClient`" & vbCrLf & _
                "LEFT JOIN Polices AS P" & vbCrLf & _
                "  ON P.FKFicheClient = T.FKFicheClient" & vbCrLf & _
                "  AND P.PoliceNum = T.FKPolice" & vbCrLf & _
                "LEFT JOIN Clients AS CA" & vbCrLf & _
                "  ON P.FKAssure = CA.PKClient" & vbCrLf & _
                "WHERE PKTache = {0}"

        ' The key is an Integer, so only a number is placed into the WHERE clause.
        Dim dt = G_DBConnection.GetDataTable(String.Format(reqSql, m_PKTache), False)

        ' With no matching row, the text box and FKFicheClient keep their previous values.
        If dt.Rows.Count > 0 Then
            ' CInt expects a non-null FKFicheClient in the row; a DBNull value raises an
            ' exception.
            FKFicheClient = CInt(dt.Rows(0)("FKFicheClient"))
            Dim msg As String = dt.Rows(0)("NomClient").ToString & vbNewLine
            msg = msg & dt.Rows(0)("NoTelephone").ToString & vbNewLine
            msg = msg & dt.Rows(0)("Contenu").ToString
            Me.txtTache.Text = msg
        End If
    End Sub
#End Region

#Region "TextBoxFocus"
    ''' <summary>
    ''' Rend visible la tâche
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TextBoxFocus(ByRef sender As TaskInterpreter)
    ''' <summary>
    ''' Raised on every focus entry, passing this instance ByRef to the handlers.
    ''' </summary>
    Private Sub txtTache_GotFocus(sender As Object, e As EventArgs) Handles txtTache.GotFocus
        RaiseEvent TextBoxFocus(Me)
    End Sub
#End Region


End Class
