' Lets the user pick a date range and, on OK, asks B2B2CConnect to fetch missing days for one
' branch per distinct B2B2C address. Both date pickers' change handlers call CanCommit, which
' enables OK only for a valid, ordered range.
Imports BelmeRen
Imports BelmeRen.mEvroren

Public Class frmB2B2CGetMissingCall

    ''' <summary>
    ''' The employee is stored in m_user before the designer controls are built.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee)
        m_user = user

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        SetLogParameter()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.Cursor = Cursors.WaitCursor
        ' Grouping by address with MIN(ID) gives one branch per distinct non-blank address, so a
        ' shared address is queried once.
        Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT MIN(ID) AS ID, B2B2CAddressIP AS ID " &
                                                                   "FROM Succursales AS S " &
                                                                    "WHERE TRIM(IFNULL(B2B2CAddressIP,'')) <> '' " &
                                                                    "GROUP BY S.B2B2CAddressIP;", False)
        For Each oRowSuccursale As DataRow In dt.Rows
            ' The end passed is the day after the chosen end date, so 1 to 5 March sends 1 and 6
            ' March.
            B2B2CConnect.B2B2CGetMissingDay(EvrorenCInt(oRowSuccursale("ID"), 0), CDate(ddStartTime.Value.ToMysqlDateString), CDate(ddEndTime.Value.AddDays(1).ToMysqlDateString))
        Next
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub ddEndTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddEndTime.ValueChanged
        CanCommit()
    End Sub

    Private Sub ddStartTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddStartTime.ValueChanged
        CanCommit()
    End Sub

    Private Sub CanCommit()
        Dim CanClose As Boolean = True

        ' An end before the start, such as start 10 and end 9, disables OK.
        If ddEndTime.Value < ddStartTime.Value Then
            CanClose = False
        End If

        ' Either picker holding g_DateNull also disables OK.
        If ddEndTime.Value = g_DateNull Or ddStartTime.Value = g_DateNull Then
            CanClose = False
        End If

        btOK.Enabled = CanClose

    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub
End Class
