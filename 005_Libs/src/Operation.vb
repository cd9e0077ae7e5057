' Records a financed operation: FinancierCreate inserts one Operation row, spreads the
' miscellaneous-fees amount over the client's fee types for the policy, writes one Frais row per
' fee type linked to the new operation, then sets the operation's NumOperation to its own key. All
' database work goes through the shared mEvroren.G_DBConnection. The steps must run in this order,
' because the key returned by the Operation insert is needed both as FKOper in each Frais row and
' in the closing update.
Imports System.Data
Imports BelmeRen

Public Class Operation
    ''' <summary>
    ''' Returns the key given back by the Operation insert. Only the ID of user is read.
    ''' dateOperation only feeds DatePeriode; DateOp is stamped from the local clock at call time.
    ''' </summary>
    Public Shared Function FinancierCreate(ByRef user As BelmeRen.cEmployee,
                                           ByVal fkFinancementTransfertDetails As Integer,
                                           ByVal fkCabinet As Integer,
                                           ByVal fkSuccursale As Integer,
                                           ByVal fkFicheClient As Integer,
                                           ByVal fkPolice As Integer,
                                           ByVal fkModule As Integer,
                                           ByVal noContratAssureur As String,
                                           ByVal fkTypePolice As String,
                                           ByVal dateOperation As Date,
                                           ByVal dateEffective As Date,
                                           ByVal fkGenre As Integer,
                                           ByVal fkClasse As Integer,
                                           ByVal code As String,
                                           ByVal sousCode As String,
                                           ByVal fkProducteur As Integer,
                                           ByVal fkCie As Integer,
                                           ByVal montantBrut As Decimal,
                                           ByVal nontaxable As Decimal,
                                           ByVal montantTaxe As Decimal,
                                           ByVal honoraire As Decimal,
                                           ByVal fraisDivers As Decimal,
                                           ByVal reference As String) As Integer

        Dim result As Integer = 0
        ' addColums and addValue are parallel lists, so each column name must be added together
        ' with its value at the same index.
        Dim addColums As New List(Of String)
        Dim addValue As New List(Of String)

        addColums.Add("FKCabinet")
        addValue.Add((fkCabinet).ToString)
        addColums.Add("FKSuccursale")
        addValue.Add((fkSuccursale).ToString)
        addColums.Add("FKClient")
        addValue.Add((fkFicheClient).ToString)
        addColums.Add("FkPolice")
        addValue.Add((fkPolice).ToString)
        addColums.Add("FKModule")
        addValue.Add((fkModule).ToString)
        addColums.Add("NoIARD")
        addValue.Add(noContratAssureur)
        addColums.Add("TypePol")
        addValue.Add((fkTypePolice).ToString)
        addColums.Add("DateOp")
        addValue.Add((Date.Now).ToMysqlDateString)
        addColums.Add("DateEff")
        addValue.Add(dateEffective.ToMysqlDateString)
        addColums.Add("DatePeriode")
        ' DatePeriode is the later of the two dates: an effective date three days before the
        ' operation date yields the operation date.
        addValue.Add(DateExtension.Max(dateEffective, dateOperation).ToMysqlDateString)

        ' This same string writes zero for every commission rate and amount and for TauxTaxe.
        Dim nullNumber As String = "0"
        addColums.Add("FDMontant")
        addValue.Add(fraisDivers.ToString)
        addColums.Add("FKGenre")
        addValue.Add(fkGenre.ToString)
        addColums.Add("FKClasse")
        addValue.Add(fkClasse.ToString)
        addColums.Add("Code")
        addValue.Add(code)
        addColums.Add("SousCode")
        addValue.Add(sousCode)
        addColums.Add("FKCodesousCode")
        ' The key is looked up from the code and sousCode pair rather than passed in by the
        ' caller.
        addValue.Add((BelmeRen.CodeSousCode.GetCodeSousCodePK(code, sousCode).ToString))
        addColums.Add("PkProducteur")
        addValue.Add(fkProducteur.ToString)
        addColums.Add("PKUser")
        addValue.Add(user.ID.ToString)
        addColums.Add("FKCie")
        addValue.Add(fkCie.ToString)
        addColums.Add("Tax")
        ' Tax is not a parameter; it is read from the CieDetails row whose key equals fkCie, and
        ' the scalar's text is stored.
        addValue.Add((BelmeRen.mEvroren.G_DBConnection.GetDataScalar(String.Format("SELECT Tax FROM CieDetails WHERE PKCieDetail = {0};", fkCie.ToString), "Cabinet")).ToString)
        addColums.Add("MontantBrut")
        addValue.Add(montantBrut.ToString)
        addColums.Add("TauxComiUser")
        addValue.Add(nullNumber)
        addColums.Add("MontantComiUser")
        addValue.Add(nullNumber)
        addColums.Add("TauxComiProd")
        addValue.Add(nullNumber)
        addColums.Add("MontantComiProd")
        addValue.Add(nullNumber)
        addColums.Add("TauxComiComp")
        addValue.Add(nullNumber)
        addColums.Add("MontantComiComp")
        addValue.Add(nullNumber)
        addColums.Add("NonTaxable")
        addValue.Add(nontaxable.ToString)
        addColums.Add("MontantTaxe")
        addValue.Add(montantTaxe.ToString)
        addColums.Add("Honoraire")
        addValue.Add(honoraire.ToString)
        addColums.Add("TauxTaxe")
        addValue.Add(nullNumber)
        addColums.Add("Reference")
        addValue.Add(reference)
        addColums.Add("FKFinancementTransfertDetails")
        addValue.Add(fkFinancementTransfertDetails.ToString)

        'Division des frais divers 
        Dim dtFraisDivers = mEvroren.G_DBConnection.GetDataTable("SELECT P.FKFicheClient,P.PoliceNum,IFNULL(FDS.Montant,0)AS Montant, Cast(0.00 as Decimal(12,2)) as MontantPaye, FD.* FROM " _
                                                     & "(`Polices` P INNER JOIN `FraisDivers` FD ON " _
                                                     & " (P.`FKCabinet`=FD.`FKCabinet` AND `FKSuccursales`=FD.`FKSuccursale`)OR(FD.`FKCabinet`=0 AND FD.`FKSuccursale`=0) )" _
                                                     & "LEFT JOIN (SELECT `FKFicheClient`,`FKPolice`,`FKTypeFrais`,SUM(Montant)AS Montant FROM Frais WHERE `FKFicheClient` = " & fkFicheClient.ToString & " " _
                                                     & "GROUP BY  `FKCabinet`,`FKFicheClient`,`FKPolice`,`FKTypeFrais` ) AS FDS ON " _
                                                     & " (FD.`PKFraisDivers` = FDS.`FKTypeFrais` AND FDS.`FKPolice`=P.`PoliceNum` AND FDS.`FKFicheClient`=P.`FKFicheClient`) " _
                                                     & "WHERE P.`FKFicheClient` = " & fkFicheClient.ToString & " AND PoliceNum = " & fkPolice & ";", False)
        ' The query returns one row per FraisDivers type for this client and policy, with Montant
        ' holding the summed Frais (0 when there is none) and MontantPaye starting at 0. The
        ' row-count guard keeps Compute on an empty table from returning DBNull, which would make
        ' Decimal.Parse fail.
        Dim montantTotalPayer As Decimal = If(dtFraisDivers.Rows.Count = 0, 0D, Decimal.Parse(dtFraisDivers.Compute("SUM(MontantPaye)", String.Empty).ToString))
        Dim FraisDiversLeft As Decimal = fraisDivers
        ' Or evaluates both sides. Unless the summed MontantPaye already matches fraisDivers in
        ' absolute value, the amount is allocated row by row in view order.
        If montantTotalPayer = 0 Or Math.Abs(montantTotalPayer) <> Math.Abs(FraisDiversLeft) Then
            For Each row As DataRowView In dtFraisDivers.DefaultView

                Dim montant As Decimal = Decimal.Parse(row("Montant").ToString)
                ' With positive amounts, each row takes the smaller of its Montant and what is
                ' left. For example, fraisDivers 100 over rows 60, 30 and 0 gives 60, then 30,
                ' then 0, leaving 10.
                If montant > 0 And FraisDiversLeft > 0 Then
                    If FraisDiversLeft < montant Then
                        row("MontantPaye") = FraisDiversLeft
                        FraisDiversLeft = 0
                    Else
                        row("MontantPaye") = montant
                        FraisDiversLeft = FraisDiversLeft - montant
                    End If
                ElseIf montant < 0 And FraisDiversLeft < 0 Then
                    ' With negative amounts, the row takes whichever value is closer to zero. For
                    ' example, -50 over rows -20 and -40 gives -20, then -30, leaving 0.
                    If FraisDiversLeft > montant Then
                        row("MontantPaye") = FraisDiversLeft
                        FraisDiversLeft = 0
                    Else
                        row("MontantPaye") = montant
                        FraisDiversLeft = FraisDiversLeft - montant
                    End If
                Else
                    ' A row whose sign differs from the remainder, or whose Montant is zero, gets
                    ' nothing.
                    row("MontantPaye") = 0D
                End If
            Next

        ElseIf Math.Abs(montantTotalPayer) = Math.Abs(FraisDiversLeft) Then
            ' When the magnitudes already match, nothing is allocated and nothing is treated as
            ' left over.
            FraisDiversLeft = 0
        End If
        If FraisDiversLeft <> 0 Then
            If dtFraisDivers.Rows.Count > 0 Then
                ' Any remainder goes onto the first row in the view, so the 100 example ends with
                ' 70, 30 and 0. With no rows, the remainder is not recorded anywhere.
                dtFraisDivers.DefaultView(0)("MontantPaye") = Decimal.Parse(dtFraisDivers.DefaultView(0)("MontantPaye").ToString) + FraisDiversLeft
            End If
        End If
        ' This commits the MontantPaye edits in the in-memory table only; the Frais inserts below
        ' read them from the view.
        dtFraisDivers.AcceptChanges()
        ' The returned key becomes FKOper for the fee rows and the target of the final update.
        result = mEvroren.G_DBConnection.Insert("Operation", addColums, addValue)

        ' Every fee-type row is inserted, including rows whose MontantPaye is zero.
        For Each row As DataRowView In dtFraisDivers.DefaultView
            Dim valueColum As New Dictionary(Of String, String)

            valueColum.Add("FKCabinet", row("FKCabinet").ToString)
            valueColum.Add("FKFicheClient", row("FKFicheClient").ToString)
            valueColum.Add("FKPolice", row("PoliceNum").ToString)
            valueColum.Add("FKOper", result.ToString)
            valueColum.Add("FKFacture", "0")
            valueColum.Add("FKTypeFrais", row("PKFraisDivers").ToString)
            valueColum.Add("Montant", Decimal.Parse(row("MontantPaye").ToString).ToString)
            valueColum.Add("Pourcent", "0")
            valueColum.Add("Taxe", "0")
            ' The effective date comes from the database server's Now(), queried once for each
            ' row.
            valueColum.Add("DateEff", (mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))).ToMysqlDateTimeString)
            mEvroren.G_DBConnection.Insert("Frais", valueColum)

        Next


        ' The lists are reused for the update, so they are cleared first to avoid resending the
        ' insert columns.
        addColums.Clear()
        addValue.Clear()

        addColums.Add("NumOperation")
        addValue.Add((result).ToString)

        ' NumOperation is set equal to the new primary key, because it cannot be known until the
        ' insert has returned it.
        mEvroren.G_DBConnection.Update("Operation", addColums, addValue, "PKOperation = " & result.ToString, False)

        Return result
    End Function
End Class
