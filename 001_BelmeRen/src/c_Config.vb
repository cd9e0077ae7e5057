' Gathers one instance each of cLogType, cCommisionTypeTaux, cPoliceEtat, cCodes, cFaceStatus,
' cClasse and cMode as public fields, so code holding a c_Config reads and changes those values
' through it. It also keeps a SQL row prefix, two company keys set by write-only properties, and a
' change-log address builder.
Imports BelmeRen.FaceStatusNameSpace
Imports BelmeRen.ModeNameSpace
Imports BelmeRen.CodesNemaSpace
Imports BelmeRen.LogNameSpace
Imports BelmeRen.PoliceEtatNemaSpace
Imports BelmeRen.ClasseNameSpace
Imports BelmeRen.CommisionTypeTauxNemaSpace
Public Class c_Config
    Public LogType As New cLogType
    Public CommisionTauxType As New cCommisionTypeTaux
    Public PoliceStatus As New cPoliceEtat
    Public Codes As New cCodes
    Public FaceStatus As New cFaceStatus
    Public Classe As New cClasse
    Public Mode As New cMode


    ''' <summary>
    ''' Ends in UNION, so a caller must append a SELECT that returns the same number of columns, 19,
    ''' in matching order.
    ''' </summary>
    Public DefaultRowTypeHon As String = "SELECT 0 AS PKHon, 0 AS PKType, 0 AS FKCabinet, 0 AS FKSuccursale,' ' AS DescFR, ' ' AS DescEN, 0 as TauxTax, NOW() AS UpdateDate, 0 as PKHonoraireDefault, 0 AS FKProducteur, 0 AS FKUsager,0 as FKHon,0 as FKCie,0 as Code, 0 AS FKCodeCategorie,0 as Montant,0 as Pourcent,0 as ChargerDefault,0 as UpdateDate UNION "

    Public PKCieDiverAgence As Integer
    Public WriteOnly Property SetAgence As Integer
        Set(value As Integer)
            PKCieDiverAgence = value
        End Set
    End Property
    Public PKCieDiverDirect As Integer
    Public WriteOnly Property SetDirect As Integer
        Set(value As Integer)
            PKCieDiverDirect = Value
        End Set
    End Property
    ''' <summary>
    ''' New Uri throws UriFormatException if the formatted text is not a valid URI.
    ''' </summary>
    Private Shared _changeLogUrl As String = "http://updates.example/?CurrentVersion={0}"
    Public Shared Function ChangeLogUrl(version As String) As Uri
        Return New Uri(String.Format(_changeLogUrl, version))
    End Function
End Class
