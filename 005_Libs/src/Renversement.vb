' Reverses accounting operations. The entry point bp loads the unreversed rows of one operation
' group, or of a whole versement, into shared module state. CanWeReverse then checks and claims
' client-file locks. If it passes, Save writes a negated mirror row for each original, with its
' fee rows, moves policy balances and dates, and flags the group as reversed;
' CreeArchiveDeRenversement then logs one task per loaded row. ReleaseLock runs last on every
' path. All of these read m_data, m_user, m_PKFicheClient and m_RaisonOperation as set by bp, so
' each bp call replaces the previous call's state and only one reversal can run at a time.
Option Explicit On
Imports System.Windows.Forms
Imports BelmeRen

Public Module Renversement
    ''' <summary>
    ''' Result returned by bp; reset to False at the start of each call and set to True only after
    ''' Save and the archive step have both run.
    ''' </summary>
    Private worked As Boolean = False
    Private CanBeSaved As Boolean = True
    Private FicheClientToUnlock As New List(Of Integer)
    ''' <summary>
    ''' Operation rows being reversed, loaded by bp; every private step iterates this table, so bp
    ''' must fill it before calling them.
    ''' </summary>
    Private m_data As cEvrorenDataTable
    ''' <summary>
    ''' Client file whose lock is claimed and kept. Only the five-argument bp sets it; the
    ''' three-argument overload reuses whatever value an earlier call left, or 0.
    ''' </summary>
    Private m_PKFicheClient As Integer = 0
    ''' <summary>
    ''' Nothing when no file is blocked; otherwise the conflict text that CanWeReverse accumulates,
    ''' one entry per blocked client file.
    ''' </summary>
    Private m_inConflictWith As String
    Private m_user As cEmployee
    Private m_RaisonOperation As String = String.Empty
    ''' <summary>
    ''' True once the user has chosen to reverse a whole versement; Save then flags every
    ''' NumOperation group found in m_data instead of only the last processed row's group.
    ''' </summary>
    Private IsVersement As Boolean = False

    ''' <summary>
    ''' Loads every row of group NumOperation whose Renverse is not 1, oldest DateEff first, and
    ''' reverses them only when no client file is held by another employee. On a conflict no message
    ''' is shown and False is returned.
    ''' </summary>
    Public Function bp(ByRef user As cEmployee, NumOperation As Integer, raisonOperation As String) As Boolean
        worked = False
        m_user = user
        m_data = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Operation WHERE `NumOperation` = " & NumOperation & " AND `Renverse` <> 1 ORDER BY DateEff;")
        m_RaisonOperation = raisonOperation
        If CanWeReverse() Then
            Save()
            CreeArchiveDeRenversement()
            worked = True
        End If
        ReleaseLock()
        bp = worked
    End Function

    ''' <summary>
    ''' Same flow as the other overload, but it keeps the lock on PKFicheClient, can widen the
    ''' selection to a versement, and shows the conflict text when the check fails.
    ''' </summary>
    Public Function bp(ByRef user As cEmployee, NumOperation As Integer, PKFicheClient As Integer, raisonOperation As String, FKVersement As String) As Boolean
        Dim queryGetOperation As String
        worked = False
        m_user = user
        m_PKFicheClient = PKFicheClient
        queryGetOperation = "SELECT * FROM Operation WHERE `NumOperation` = " & NumOperation & " AND NOT Renverse ORDER BY DateEff;"
        ' Without a versement key, or when the user answers No, the reversal stays limited to the
        ' single NumOperation group.
        If Not String.IsNullOrEmpty(FKVersement) Then
            If cMessageBox.Show("Voulez-vous renverser tous les operations associé au versement?", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' Here NumOperation is used as a PkOperation value, to read the DateOp of the
                ' operation the user picked.
                Dim currOperDate As String = DateExtension.ToMysqlDateTimeString(CDate(mDeltek.G_DBConnection.GetDataScalar("SELECT DateOp FROM Operation WHERE PkOperation = " & NumOperation)))
                ' Selects sibling rows that share that exact DateOp and versement key, have no
                ' FKTAF, are not yet reversed and have a PkOperation at or above the picked one.
                ' For example, a pick of 120 matches 120, 121 and 122 from the same versement but
                ' not 119.
                queryGetOperation = String.Format("SELECT * FROM Operation WHERE DateOp = '{0}' AND FKTAF IS NULL AND NOT Renverse AND FKVersement = '{1}' AND PkOperation >= {2};", currOperDate, MySql.Data.MySqlClient.MySqlHelper.EscapeString(FKVersement), NumOperation)
                IsVersement = True
            End If
        End If
        m_data = BelmeRen.mEvroren.G_DBConnection.GetDataTable(queryGetOperation)
        m_RaisonOperation = raisonOperation
        If CanWeReverse() Then
            Save()
            CreeArchiveDeRenversement()
            worked = True
        Else
            ' Shows the list of blocked client files so the user knows who holds them.
            MsgBox(m_inConflictWith)
        End If
        ReleaseLock()
        bp = worked
    End Function

    ''' <summary>
    ''' Returns False when any client file touched by m_data is held by another employee. The
    ''' caller's own file is claimed by an update; other files are only counted, never claimed.
    ''' Every blocked file is appended to m_inConflictWith, and the loop does not stop at the first
    ''' one.
    ''' </summary>
    Private Function CanWeReverse() As Boolean
        ' Distinct clients only, so rows for clients 12, 12 and 15 give two checks.
        Dim dt As DataTable = m_data.DefaultView.ToTable(True, "FKClient")
        Dim Result As Integer
        Dim PKEmployerOuvertPar As Integer
        Dim row As DataRow
        Dim IDOuvertPar As String

        CanBeSaved = True
        m_inConflictWith = Nothing
        For Each row In dt.Rows
            ' For the caller's own file, the update takes the lock only when it is free (0) or
            ' already held by this user. Other files are tested by a count under the same
            ' condition.
            If row.Item("FKClient") = m_PKFicheClient Then
                Result = mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKEmployerOuvertPar = " _
                                                                & m_user.ID & " WHERE  PKFicheClient = " & row.Item("FKClient").ToString() _
                                                                & " AND (FKEmployerOuvertPar = 0 OR FKEmployerOuvertPar = " & m_user.ID & ")")
            Else
                Result = CInt(mDeltek.G_DBConnection.GetDataScalar("SELECT COUNT(PKFicheClient) FROM FicheClient WHERE  PKFicheClient = " _
                                                                    & row.Item("FKClient").ToString() & " AND (FKEmployerOuvertPar = 0 OR FKEmployerOuvertPar = " & m_user.ID & ");", 0))
            End If

            ' A zero result marks this file as blocked; the holder's name is then read from
            ' Employers so it can go into the message.
            If Result = 0 Then
                CanBeSaved = False 'la requéte ne peut pas etre sauvegardé
                PKEmployerOuvertPar = CInt(mDeltek.G_DBConnection.GetDataScalar("Select FKEmployerOuvertPar From FicheClient Where PKFicheClient = " & row.Item("FKClient").ToString()))
                IDOuvertPar = CStr(mDeltek.G_DBConnection.GetDataScalar("Select CONCAT(Prenom,' ', Nom)As NomComplet From Employers Where PKEmployer = " & PKEmployerOuvertPar))

                ' The first conflict starts the text; later ones are added after a new line and a
                ' comma, e.g. "...ouverte par: A" then ", La fiche cliente 15 ...".
                If (m_inConflictWith Is Nothing) Then
                    m_inConflictWith = "La fiche cliente " & row.Item("FKClient").ToString() & " est déjà ouverte par: " & IDOuvertPar
                Else
                    m_inConflictWith &= vbNewLine & ", La fiche cliente " & row.Item("FKClient").ToString() & " est déjà ouverte par: " & IDOuvertPar
                End If
            End If
        Next

        CanWeReverse = CanBeSaved
    End Function

    ''' <summary>
    ''' This runs whether or not the reversal went through. The caller's own file keeps its lock,
    ''' and every other client file in the rows held by this user has FKEmployerOuvertPar set back to 0.
    ''' </summary>
    Private Sub ReleaseLock()
        For Each row As DataRow In m_data.DefaultView.ToTable(True, "FKClient").Rows
            If row.Item("FKClient") <> m_PKFicheClient Then
                mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKEmployerOuvertPar = 0 WHERE PKFicheClient = " & row.Item("FKClient").ToString() & " AND FKEmployerOuvertPar = " & m_user.ID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks m_data in DateEff order. For each non-NSF row it inserts a negated copy through
    ''' SaveOperationAndFrais, then recomputes the policy balances from the row's amounts and writes
    ''' them through UpdatePolice. After the loop it flags the affected groups as reversed and
    ''' regroups any surviving NSF row.
    ''' </summary>
    Private Sub Save()
        Dim TotalPrime As Decimal = 0
        Dim TotalFD As Decimal = 0
        Dim TotalHon As Decimal = 0
        Dim TotalHon1 As Decimal = 0
        Dim TotalHon2 As Decimal = 0
        Dim TotalBrut As Decimal = 0
        Dim TotalTax As Decimal = 0
        Dim TotalNonTax As Decimal = 0
        Dim Signe As Integer = -1
        Dim OperationRow As DataRow
        Dim PoliceRow As DataRow
        Dim Codes As New List(Of String)
        Dim SoldeTotal As Decimal = 0
        Dim MontantBrut As Decimal = 0
        Dim MontantTax As Decimal = 0
        Dim NonTaxable As Decimal = 0
        Dim Honoraire As Decimal = 0
        Dim Hon1 As Decimal = 0
        Dim Hon2 As Decimal = 0
        Dim FraisDivers As Decimal = 0
        Dim LastPKOperation As Integer = 0
        Dim IsLast As Boolean
        Dim NSF As Integer
        Dim CurrentOperationRow As DataRow = Nothing

        For Each OperationRow In m_data.Rows
            Codes.Clear()
            ' Rows with NSF = 1 get no mirror row and no policy change here; the block after the
            ' loop resets them instead.
            If OperationRow("NSF") <> 1 Then
                ' Compares against the table's last index. If that last row is an NSF row, no
                ' processed row is flagged last, and UpdatePoliceAvenant then leaves PrimeAnnuel
                ' alone.
                If m_data.Rows.IndexOf(OperationRow) = m_data.Rows.Count - 1 Then
                    IsLast = True
                Else
                    IsLast = False
                End If

                ' Re-read for each row, so a second row on the same policy starts from the
                ' balances written for the first. Rows(0) expects a matching policy row to exist.
                PoliceRow = mDeltek.G_DBConnection.GetDataTable("Select * From Polices Where PoliceNum = " & OperationRow("FKPolice") & " And FKFicheClient = " & OperationRow("FKClient")).Rows(0)
                Dim CommentaireBase As String = ""
                Codes.Add(OperationRow("Code").ToString())
                ' Codes(0) keeps the original code and Codes(1) becomes the reversal subcode: T/E
                ' turns into T/M, any other T subcode into T/E, and any other code into subcode Y
                ' (R/N gives R/Y).
                Select Case Codes(0)
                    Case "T"
                        If OperationRow("SousCode").ToString = "E" Then
                            Codes.Add("M")
                        Else
                            Codes.Add("E")
                        End If
                    Case Else
                        Codes.Add("Y")
                End Select

                ' Uses the code's description in the user's language. A row whose subcode is
                ' already Y reuses its own Reference text instead.
                If OperationRow("SousCode").ToString <> "Y" Then
                    CommentaireBase = CStr(mDeltek.G_DBConnection.GetDataScalar("Select Desc" & m_user.CodeLangueCourrante & " From `LstCodeSousCodes` Where Code = '" & OperationRow("Code").ToString & "' And SousCode = '" & OperationRow("SousCode").ToString & "';"))
                Else
                    CommentaireBase = OperationRow("Reference").ToString
                End If

                ' Adds the prefix only once, so reversing a row whose text already starts with "Rv
                ' - " does not give "Rv - Rv - ".
                If Left(CommentaireBase, 5) <> "Rv - " Then
                    CommentaireBase = "Rv - " & CommentaireBase
                End If
                If Not String.IsNullOrEmpty(m_RaisonOperation) Then
                    CommentaireBase &= " \ Commentaire: " & m_RaisonOperation
                End If

                NSF = CInt(OperationRow("NSF"))

                SoldeTotal = 0
                MontantBrut = 0
                MontantTax = 0
                NonTaxable = 0
                Honoraire = 0
                Hon1 = 0
                Hon2 = 0
                FraisDivers = 0

                CurrentOperationRow = OperationRow

                Honoraire = CDec(OperationRow("Honoraire") * Signe)

                If Honoraire = 0 Then
                    Honoraire = CDec(OperationRow("Honoraire") * Signe)
                End If

                ' Signe is -1, so every amount flips: MontantBrut 100 and MontantTaxe 9 become
                ' -100 and -9, which makes SoldeTotal -109.
                Hon1 = CDec(OperationRow("Hon1Montant") * Signe)
                Hon2 = CDec(OperationRow("Hon2Montant") * Signe)
                MontantBrut = mDeltek.EvrorenCDec(OperationRow("MontantBrut")) * Signe
                MontantTax = mDeltek.EvrorenCDec(OperationRow("MontantTaxe")) * Signe
                NonTaxable = mDeltek.EvrorenCDec(OperationRow("NonTaxable")) * Signe
                FraisDivers = mDeltek.EvrorenCDec(OperationRow("FDMontant")) * Signe

                SoldeTotal = MontantBrut + MontantTax

                If SoldeTotal <> 0 Or Honoraire <> 0 Or FraisDivers <> 0 Or NonTaxable <> 0 Or MontantTax <> 0 Or MontantBrut <> 0 Or True Then
                    ' The first saved row's new PkOperation is kept and passed to later rows, so
                    ' every mirror row of one run shares the same RenversementNumOper.
                    If LastPKOperation = 0 Then
                        LastPKOperation = SaveOperationAndFrais(OperationRow("FkPolice"), MontantBrut, MontantTax, NonTaxable, Honoraire, Codes, OperationRow("NoIARD").ToString(), OperationRow("TypePol").ToString(), OperationRow("PkProducteur"), OperationRow("FKCie"), OperationRow("FKClasse"), OperationRow("FKGenre"), FraisDivers, LastPKOperation, OperationRow("DateEff"), CommentaireBase, CurrentOperationRow, Signe, NSF, OperationRow("HonPayedByCie"))
                    Else
                        SaveOperationAndFrais(OperationRow("FkPolice"), MontantBrut, MontantTax, NonTaxable, Honoraire, Codes, OperationRow("NoIARD").ToString(), OperationRow("TypePol").ToString(), OperationRow("PkProducteur"), OperationRow("FKCie"), OperationRow("FKClasse"), OperationRow("FKGenre"), FraisDivers, LastPKOperation, OperationRow("DateEff"), CommentaireBase, CurrentOperationRow, Signe, NSF, OperationRow("HonPayedByCie"))
                    End If

                    ' For code A, the new term ends on the next anniversary of the policy's
                    ' DateEffective after the operation date. With a policy date of 2023-06-15, an
                    ' operation on 2024-03-01 gives 2024-06-15, while one on 2024-08-01, or
                    ' exactly on 2024-06-15, gives 2025-06-15.
                    If Codes(0) = "A" Then
                        Dim EndDate As Date = CType(PoliceRow("DateEffective"), Date)
                        Dim EffectiveDate As Date = CType(OperationRow("DateEff"), Date)
                        Dim NewEndDate As Date
                        If EffectiveDate < AnniversaryDate(EffectiveDate.Year, EndDate) Then
                            NewEndDate = AnniversaryDate(EffectiveDate.Year, EndDate)
                        Else
                            NewEndDate = AnniversaryDate(EffectiveDate.AddYears(1).Year, EndDate)
                        End If

                        UpdatePoliceAvenant(EffectiveDate, NewEndDate, PoliceRow, OperationRow, IsLast)
                    End If
                    Dim lst As List(Of String) = New List(Of String)
                    With lst
                        .Add("A")
                        .Add("DEP")
                        .Add("N")
                        .Add("R")
                        .Add("X")
                    End With

                    ' The names cross over: local SoldePrime holds the Solde column and
                    ' SoldePoliceTot holds the SoldePrime column. UpdatePolice writes each back to
                    ' its own column.
                    Dim SoldePrime As Decimal = CDec(PoliceRow("Solde"))
                    Dim SoldeAcompte As Decimal = CDec(PoliceRow("SoldeAcompte"))
                    Dim SoldePoliceTot As Decimal = CDec(PoliceRow("SoldePrime"))
                    Dim Soldetax As Decimal = CDec(PoliceRow("SoldeTax"))
                    Dim SoldeNonTax As Decimal = CDec(PoliceRow("SoldeNonTax"))
                    Dim SoldeHon As Decimal = CDec(PoliceRow("SoldeHon"))
                    Dim SoldeHon1 As Decimal = CDec(PoliceRow("SoldeHon1"))
                    Dim SoldeHon2 As Decimal = CDec(PoliceRow("SoldeHon2"))
                    Dim SoldeFraisDivers As Decimal = CDec(PoliceRow("SoldeFraisDivers"))
                    ' For direct policies with codes A, DEP, N, R or X, only honoraria (when the
                    ' company did not pay them) and miscellaneous fees move the balances; the
                    ' premium, tax and non-taxable balances stay as they are.
                    If OperationRow("TypePol").ToString() = mDeltek.g_CodeDirect And lst.Contains(Codes(0)) Then
                        If (CBool(Not OperationRow("HonPayedByCie"))) Then
                            SoldeHon = SoldeHon + Honoraire
                            SoldeHon1 = SoldeHon1 + Hon1
                            SoldeHon2 = SoldeHon2 + Hon2
                            SoldePrime = SoldePrime + Honoraire
                        End If
                        SoldeFraisDivers = SoldeFraisDivers + FraisDivers
                        SoldePrime = SoldePrime + FraisDivers
                    Else
                        Select Case Codes.Item(0)
                            ' A deposit reversal lowers only the deposit balance, by the negated
                            ' MontantBrut.
                            Case "ACP"
                                SoldeAcompte = SoldeAcompte + MontantBrut
                            Case Else
                                ' Example: Solde 500, with MontantBrut -100, tax -9, honoraria -20
                                ' and fees 0, gives Solde 371; the SoldePrime column drops by 100
                                ' and SoldeTax by 9.
                                SoldePrime = SoldePrime + MontantBrut + MontantTax + Honoraire + FraisDivers
                                SoldePoliceTot = SoldePoliceTot + MontantBrut
                                Soldetax = Soldetax + MontantTax
                                SoldeNonTax = SoldeNonTax + NonTaxable
                                SoldeHon = SoldeHon + Honoraire
                                SoldeHon1 = SoldeHon1 + Hon1
                                SoldeHon2 = SoldeHon2 + Hon2
                                SoldeFraisDivers = SoldeFraisDivers + FraisDivers
                        End Select
                    End If

                    ' PRE rows get a mirror operation but no policy balance or date change.
                    If Codes(0) <> "PRE" Then
                        lst = New List(Of String)

                        With lst
                            .Add("R")
                        End With
                        Dim lstReversementSolde As List(Of String) = lst

                        UpdatePolice(OperationRow("FkPolice"), OperationRow("FKClient"), SoldePoliceTot, SoldeNonTax, SoldeHon, SoldeHon1, SoldeHon2, Soldetax, SoldePrime, SoldeFraisDivers, SoldeAcompte)
                        ' Reversing an R row whose DateEff falls on the policy's current
                        ' DateEffective rolls the policy's term back by one period.
                        If lstReversementSolde.Contains(Codes(0)) Then
                            If CDate(PoliceRow("DateEffective")).ToMysqlDateString = CDate(OperationRow("DateEff")).ToMysqlDateString Then ' S'assurer que c'est la derniere operation
                                UpdatePoliceDate(OperationRow("FkPolice"), OperationRow("FKClient"))
                            End If
                        End If

                        ' A DEP row with subcode R triggers the same term rollback under the same
                        ' same-day condition.
                        If OperationRow("Code").ToString() = "DEP" And lstReversementSolde.Contains(OperationRow("SousCode").ToString()) Then
                            If CDate(PoliceRow("DateEffective")).ToMysqlDateString = CDate(OperationRow("DateEff")).ToMysqlDateString Then ' S'assurer que c'est la derniere operation
                                UpdatePoliceDate(OperationRow("FkPolice"), OperationRow("FKClient"))
                            End If
                        End If
                    End If
                End If

            End If

        Next

        ' CurrentOperationRow is the last non-NSF row processed. When every row was NSF, or m_data
        ' was empty, nothing is flagged.
        If CurrentOperationRow IsNot Nothing AndAlso CurrentOperationRow.Table.Columns.Contains("NumOperation") Then
            Dim operListStr As String = CurrentOperationRow("NumOperation")
            ' For a versement the IN list covers every distinct group in m_data, e.g.
            ' "120,121,122"; otherwise it holds only the last row's group.
            If IsVersement Then
                Dim dv = New DataView(m_data)
                Dim operList As New List(Of String)
                For Each row In dv.ToTable(True, "NumOperation").Rows
                    operList.Add(row("NumOperation"))
                Next
                operListStr = Join(operList.ToArray(), ",")
            End If
            ' Looks for an NSF row in those groups; 0 when there is none.
            Dim LastOperation As Integer = CInt(mDeltek.G_DBConnection.GetDataScalar($"SELECT PkOperation FROM Operation WHERE NumOperation IN ({operListStr}) AND NSF = 1", "0"))

            ' Mirror rows copy their original's NumOperation and non-1 NSF, so this flags the
            ' originals and their new reversal rows together. NSF rows are instead reset to 0 and
            ' stay unreversed.
            mDeltek.G_DBConnection.ExecuteNonQueryDistant($"UPDATE Operation SET Renverse = 1 WHERE NSF <> 1 AND NumOperation IN ({operListStr});
UPDATE Operation SET NSF = 0 WHERE NSF = 1 AND NumOperation IN ({operListStr})")

            ' Check if we stil have second payment operation, if yes we need to set NumOperation to the lowest PKOperation dduring the reversing process
            If LastOperation <> 0 Then
                ' Example: group 50 holding reversed rows plus NSF row 57 ends with row 57 alone
                ' under NumOperation 57.
                Dim getMinPKOperation As String = "SELECT MIN(PkOperation) FROM Operation WHERE NumOperation IN ({0}) AND NOT Renverse;"
                Dim res As Integer = CInt(mDeltek.G_DBConnection.GetDataScalar(String.Format(getMinPKOperation, operListStr, LastOperation)))

                Dim query As String = "UPDATE Operation
SET NumOperation = {0}
WHERE NumOperation IN ({1})
  AND NOT Renverse;"
                mDeltek.G_DBConnection.ExecuteNonQueryDistant(String.Format(query, res, operListStr))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Inserts one Operation row that mirrors OldRowOperation with negated amounts, builds its
    ''' billing schedule for balance-moving codes, and copies its Frais rows with negated amounts.
    ''' It returns the new PkOperation. A NumOperation of 0 marks the first row of a run.
    ''' </summary>
    Private Function SaveOperationAndFrais(FKPolice As Integer, MontantBrut As Decimal, MontantTaxe As Decimal, NonTaxable As Decimal,
        Honoraire As Decimal, Codes As List(Of String), NoPol As String, TypePol As String, PkProducteur As Integer, FKCie As Integer, FKClasse As Integer,
        FKGenre As Integer, FraisDivers As Decimal, NumOperation As Integer, DateEff As Date, Reference As String, ByRef OldRowOperation As DataRow,
        Signe As Integer, ByRef NSF As Integer, ByRef PaidByCies As Boolean) As Integer
        Dim PKCodeSousCode As Integer

        ' Falls back to -1 when no LstCodeSousCodes row matches the reversal code pair.
        PKCodeSousCode = CInt(mDeltek.G_DBConnection.GetDataScalar("SELECT PKCodeSousCode FROM LstCodeSousCodes WHERE `Code` = '" &
                                                                    Codes(0) & "' AND SousCode = '" & Codes(1) & "';", -1))
        Dim ColVal As Dictionary(Of String, Object)
        Dim MyNewData As Integer
        Dim DateOp As Date
        Dim DateFactMin As Date
        Dim DfactOperConc As cEvrorenDataTable
        Dim NewValues As Dictionary(Of String, String)
        Dim pk As Object

        ColVal = New Dictionary(Of String, Object)
        ' Uses the database server's clock, not the workstation's, for the operation date.
        DateOp = mDeltek.EvrorenCDate(mDeltek.G_DBConnection.GetDataScalar("Select Now()"))
        ColVal.Add("FKCabinet", OldRowOperation("FKCabinet"))
        ColVal.Add("FKSuccursale", OldRowOperation("FKSuccursale"))
        ColVal.Add("FKClient", OldRowOperation("FKClient"))
        ColVal.Add("FkPolice", FKPolice)
        ColVal.Add("FKModule", OldRowOperation("FKModule"))
        ColVal.Add("FKFinancier", OldRowOperation("FKFinancier"))
        ColVal.Add("NoIARD", NoPol)
        ColVal.Add("TypePol", TypePol)
        ColVal.Add("DateOp", DateOp.ToMysqlDateTimeString())
        ColVal.Add("DateEff", DateEff.ToMysqlDateTimeString())
        ' DatePeriode is the later of the two dates: a reversal done on 2024-05-02 for DateEff
        ' 2024-04-01 uses 2024-05-02.
        If (DateOp > DateEff) Then
            ColVal.Add("DatePeriode", DateOp.ToMysqlDateTimeString())
        Else
            ColVal.Add("DatePeriode", DateEff.ToMysqlDateTimeString())
        End If
        ' An empty source value is stored as 1900-01-01 00:00:00 instead of being left blank.
        If (String.IsNullOrEmpty(OldRowOperation("DateComHistCreer").ToString)) Then
            ColVal.Add("DateComHistCreer", "1900-01-01 00:00:00")
        Else
            ColVal.Add("DateComHistCreer", CDate(OldRowOperation("DateComHistCreer").ToString).ToMysqlDateTimeString())
        End If
        ColVal.Add("HonPayedByCie", PaidByCies)
        ColVal.Add("FDMontant", FraisDivers) 'Fait avec le signe dans la requete précedente
        ColVal.Add("FDMontantTaxe", mDeltek.EvrorenCDec(OldRowOperation("FDMontantTaxe")) * Signe)
        ColVal.Add("FKGenre", FKGenre)
        ColVal.Add("FKClasse", FKClasse)
        ColVal.Add("FKCodeSousCode", PKCodeSousCode)
        ColVal.Add("Code", Codes(0))
        ColVal.Add("SousCode", Codes(1))
        ColVal.Add("PkProducteur", PkProducteur)
        ColVal.Add("PKUser", m_user.ID)
        ColVal.Add("FKCie", FKCie)
        ColVal.Add("Tax", OldRowOperation("Tax").ToString())
        ColVal.Add("MontantBrut", MontantBrut)
        ColVal.Add("TauxComiUser", mDeltek.EvrorenCDec(OldRowOperation("TauxComiUser")))
        ColVal.Add("MontantComiUser", mDeltek.EvrorenCDec(OldRowOperation("MontantComiUser")) * Signe)
        ColVal.Add("TauxComiProd", mDeltek.EvrorenCDec(OldRowOperation("TauxComiProd")))
        ColVal.Add("MontantComiProd", mDeltek.EvrorenCDec(OldRowOperation("MontantComiProd")) * Signe)
        ColVal.Add("TauxComiComp", mDeltek.EvrorenCDec(OldRowOperation("TauxComiComp")))
        ' With a new company rate, the commission is recomputed from the original gross: 200 at
        ' 12.5 gives 25.00, stored as -25.00. Without a new rate, the stored amount is simply
        ' negated.
        If (IsDBNull(OldRowOperation("NewTauxComiComp"))) Then
            ColVal.Add("MontantComiComp", mDeltek.EvrorenCDec((OldRowOperation("MontantComiComp") * Signe)))
        Else
            ColVal.Add("MontantComiComp", mDeltek.EvrorenCDec((Math.Round((OldRowOperation("MontantBrut") * OldRowOperation("NewTauxComiComp")) / 100, 2)) * Signe))
            ColVal.Add("NewTauxComiComp", OldRowOperation("NewTauxComiComp"))
        End If
        ColVal.Add("NonTaxable", NonTaxable)
        ColVal.Add("MontantTaxe", MontantTaxe)
        ' Honoraria are re-read from the original row rather than taken from the Honoraire
        ' argument.
        ColVal.Add("Honoraire", mDeltek.EvrorenCDec(OldRowOperation("Honoraire")) * Signe)
        ColVal.Add("Hon1Montant", mDeltek.EvrorenCDec(OldRowOperation("Hon1Montant")) * Signe)
        ColVal.Add("Hon2Montant", mDeltek.EvrorenCDec(OldRowOperation("Hon2Montant")) * Signe)
        ColVal.Add("TauxTaxe", mDeltek.EvrorenCDec(OldRowOperation("TauxTaxe")))
        ColVal.Add("Reference", Reference)

        ' Keeps the original group number so that the Renverse update at the end of Save catches
        ' this row too.
        ColVal.Add("NumOperation", OldRowOperation("NumOperation"))
        ColVal.Add("Periode", OldRowOperation("Periode"))
        ColVal.Add("NoFacture", "")
        ColVal.Add("NSF", NSF)
        ' Later rows point at the first mirror row; the first row is pointed at itself by the
        ' update below.
        If NumOperation <> 0 Then ColVal.Add("RenversementNumOper", NumOperation)
        MyNewData = mDeltek.G_DBConnection.Insert("Operation", ColVal)


        'DfactMontant
        Dim lst As List(Of String) = New List(Of String)
        With lst
            .Add("A")
            .Add("DEP")
            .Add("N")
            .Add("R")
            .Add("X")
        End With
        Dim lstSolde As List(Of String) = lst
        ' Only codes A, DEP, N, R and X get a per-day billing schedule, built from the already
        ' negated values in ColVal.
        If (lstSolde.Contains(Codes(0))) Then
            DfactOperConc = mDeltek.G_DBConnection.GetDataTable("SELECT DateEcheance FROM OperFactureMontantParJour WHERE FKOperation = " & OldRowOperation("PkOperation"))
            If (DfactOperConc.Rows.Count > 0) Then
                DateFactMin = CDate((DfactOperConc.Rows(0))("DateEcheance"))
            Else
                ' With no schedule on the original, the due date is DateEff plus the period in
                ' months, capped at 12: 2024-01-10 with Periode 3 gives 2024-04-10, and with
                ' Periode 24 gives 2025-01-10.
                DateFactMin = CType(OldRowOperation("DateEff"), Date).AddMonths(Math.Min(OldRowOperation("Periode"), 12))
            End If
            cFunctions.InsertOperFactureMontantParJour(CDate(ColVal("DateEff")), DateFactMin, CDate(ColVal("DatePeriode")), mDeltek.EvrorenCDec(ColVal("MontantComiComp")), mDeltek.EvrorenCDec(ColVal("Honoraire")),
                                                            mDeltek.EvrorenCDec(ColVal("FDMontant")), MyNewData, mDeltek.EvrorenCInt(ColVal("FKClient")), mDeltek.EvrorenCInt(ColVal("FkPolice")),
                                                            mDeltek.EvrorenCInt(ColVal("PkProducteur")))
        End If

        'Le NumOperation est le meme que celui pas defaut donc pas besoin de modifier car le trigger le change si il est vide à la premiere ccreation, (un update envoie aussi le trigger)
        If (NumOperation = 0) Then
            ' RenversementNumOper can only be set to the row's own key once Insert has returned
            ' that key.
            mDeltek.G_DBConnection.Update("Operation", New List(Of String) From {"RenversementNumOper"}, New List(Of String) From {MyNewData.ToString()}, "PkOperation =" & MyNewData.ToString())
        End If

        'DFrais
        Dim dt As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM Frais WHERE FKOper = " & OldRowOperation("PKOperation").ToString())
        ' Each fee row of the original is copied onto the new operation with Montant and Taxe
        ' negated and the reversal's DateEff.
        For Each Row In dt.Rows
            NewValues = New Dictionary(Of String, String)
            NewValues.Add("FKCabinet", Row("FKCabinet").ToString())
            NewValues.Add("FKFicheClient", Row("FKFicheClient").ToString())
            NewValues.Add("FKOper", MyNewData)
            NewValues.Add("FKFacture", Row("FKFacture").ToString())
            NewValues.Add("Montant", CStr((Double.Parse(Row("Montant").ToString)) * (-1)))
            NewValues.Add("FKPolice", Row("FKPolice"))
            NewValues.Add("FKTypeFrais", Row("FKTypeFrais"))
            NewValues.Add("Pourcent", Row("Pourcent").ToString())
            NewValues.Add("Taxe", CStr((Double.Parse(Row("Taxe").ToString)) * (-1)))
            NewValues.Add("DateEff", DateEff.ToMysqlDateTimeString())
            pk = mDeltek.G_DBConnection.Insert("Frais", NewValues)
        Next
        SaveOperationAndFrais = MyNewData
    End Function

    ''' <summary>
    ''' Overwrites nine balance columns of one policy, matched by PoliceNum and client file; the
    ''' values are the already adjusted totals from Save, not deltas.
    ''' </summary>
    Private Sub UpdatePolice(PKPolice As Integer, PKFicheClient As Integer, SoldePrime As Decimal, SoldeNonTax As Decimal,
                             SoldeHon As Decimal, SoldeHon1 As Decimal, SoldeHon2 As Decimal, SoldeTax As Decimal, Solde As Decimal, SoldeFraisDivers As Decimal,
                             SoldeAcompte As Decimal)

        Dim ColVal As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        ColVal.Add("SoldePrime", SoldePrime)
        ColVal.Add("SoldeNonTax", SoldeNonTax)
        ColVal.Add("SoldeHon", SoldeHon)
        ColVal.Add("SoldeHon1", SoldeHon1)
        ColVal.Add("SoldeHon2", SoldeHon2)
        ColVal.Add("SoldeTax", SoldeTax)
        ColVal.Add("Solde", Solde)
        ColVal.Add("SoldeFraisDivers", SoldeFraisDivers)
        ColVal.Add("SoldeAcompte", SoldeAcompte)
        mDeltek.G_DBConnection.Update("Polices", ColVal, "PoliceNum = " & PKPolice & " AND FKFicheClient = " & PKFicheClient)
    End Sub

    ''' <summary>
    ''' Removes an amendment's amounts from the policy totals. PrimeAnnuel is lowered only for the
    ''' last row, by the gross prorated to the days from the operation date to the new term end.
    ''' </summary>
    Private Sub UpdatePoliceAvenant(DateDebut As Date, DateFin As Date, PoliceRow As DataRow, OperRow As DataRow, LastOper As Boolean)
        Dim ColVal = New Dictionary(Of String, Object)
        Dim nDay As Long
        Dim nDayDefault As Long
        Dim NewPrime As Decimal = 0D

        ' nDayDefault is the length of the year ending at DateFin (365 or 366). From 2024-03-01 to
        ' 2024-06-15, nDay is 106 and nDayDefault is 366, so a gross of 365 gives 105.71.
        nDay = DateDiff(DateInterval.Day, DateDebut, DateFin)
        nDayDefault = DateDiff(DateInterval.Day, DateFin.AddYears(-1), DateFin)

        If nDay <> nDayDefault Then
            NewPrime = Math.Round(mDeltek.EvrorenCDec(OperRow("MontantBrut") * nDay / nDayDefault), 2)
        Else
            NewPrime = mDeltek.EvrorenCDec(OperRow("MontantBrut"))
        End If

        ' These use the original, un-negated amounts, so subtracting them removes the amendment.
        ColVal.Add("PrimeTotal", PoliceRow("PrimeTotal") - OperRow("MontantBrut"))
        ColVal.Add("NonTaxable", PoliceRow("NonTaxable") - OperRow("NonTaxable"))

        If (LastOper) Then
            ColVal.Add("PrimeAnnuel", PoliceRow("PrimeAnnuel") - NewPrime)
        End If
        mDeltek.G_DBConnection.Update("Polices", ColVal, "PoliceNum = " & PoliceRow("PoliceNum") & " AND FKFicheClient = " & PoliceRow("FKFicheClient"))
    End Sub

    ''' <summary>
    ''' Writes one log task per m_data row, NSF rows included, with a text in the user's language,
    ''' the negated gross and the optional reason. Each task is assigned through a TachesAQui row.
    ''' </summary>
    Private Sub CreeArchiveDeRenversement()
        Dim strCommentaires As String = String.Empty
        Dim nowDate As Date
        Dim RowTache As Dictionary(Of String, String)
        Dim RowTacheAQui As Dictionary(Of String, String)
        Dim FkConcernat As String
        Dim FKSousType As Integer
        Dim FKTypeTache As Integer = 4
        Dim PKTache As Integer

        For Each row As DataRow In m_data.Rows
            strCommentaires = String.Empty
            ' Français gets the French text; every other language gets the English one.
            If m_user.LangueCourrante = e_Langue.Français Then
                strCommentaires = String.Format("Renversement de l'opération: {0} {2}Fiche client: {3}{2}Police: {4} {2}Montant: {1} $",
                                    row("NumOperation").ToString(),
                                    mDeltek.EvrorenCDec(row("MontantBrut")) * -1,
                                    Environment.NewLine,
                                    row("FKClient"),
                                    row("FKPolice"))
                If Not String.IsNullOrEmpty(m_RaisonOperation) Then
                    strCommentaires &= $"{Environment.NewLine}{Environment.NewLine}Commentaire:{Environment.NewLine}{m_RaisonOperation}"
                End If
            Else
                strCommentaires = String.Format("Reverse of operation: {0} {2}Client file: {3} {2}Policy: {4} {2}Amount: {1} $",
                                    row("NumOperation").ToString(),
                                    mDeltek.EvrorenCDec(row("MontantBrut")) * -1,
                                    Environment.NewLine,
                                    row("FKClient"),
                                    row("FKPolice"))
                If Not String.IsNullOrEmpty(m_RaisonOperation) Then
                    strCommentaires &= $"{Environment.NewLine}{Environment.NewLine}Comment:{Environment.NewLine}{m_RaisonOperation}"
                End If
            End If

            FkConcernat = String.Format("Renversement sur fiche client {0} police {1}", row("FKClient").ToString(), row("FKPolice").ToString())

            ' Timestamps come from the database connection so that all four date columns match.
            nowDate = mDeltek.G_DBConnection.GetCurrentDateTime
            FKTypeTache = 4
            ' Falls back to 0 when no 'log' subtype exists.
            FKSousType = CInt(mDeltek.G_DBConnection.GetDataScalar("SELECT PkSousType From TachesSousType where CodeType = 'log';", 0))

            RowTache = New Dictionary(Of String, String)

            RowTache.Add("Contenu", strCommentaires)
            RowTache.Add("DateHeureCreation", nowDate.ToMysqlDateTimeString)
            RowTache.Add("DatePour", nowDate.ToMysqlDateTimeString)
            RowTache.Add("FkSousType", FKSousType.ToString())
            RowTache.Add("FkType", FKTypeTache.ToString())
            RowTache.Add("FkEmployerDeQui", m_user.ID)
            RowTache.Add("FkConcernat", FkConcernat)
            RowTache.Add("FKFicheClient", row("FKClient"))
            RowTache.Add("FKPolice", row("FKPolice"))
            RowTache.Add("FkEmployerModifi", m_user.ID)
            RowTache.Add("DateModifier", nowDate.ToMysqlDateTimeString)
            RowTache.Add("UpdateDate", nowDate.ToMysqlDateTimeString)

            RowTacheAQui = New Dictionary(Of String, String)
            RowTacheAQui.Add("FkEmployerAQui", "-200000")
            RowTacheAQui.Add("UpdateDate", nowDate.ToMysqlDateTimeString)
            RowTacheAQui.Add("FkTache", String.Empty)

            PKTache = mDeltek.G_DBConnection.Insert("Taches", RowTache)
            ' The task's archive and original-memo pointers are set to its own new key, which
            ' exists only after the insert.
            mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET ArchiveTache = " & PKTache & ", NoMemoOriginal = " & PKTache & " WHERE PkTache = " & PKTache)

            ' Links the assignment row to the task just created.
            RowTacheAQui("FkTache") = PKTache
            mDeltek.G_DBConnection.Insert("TachesAQui", RowTacheAQui)
        Next

    End Sub
    ''' <summary>
    ''' Rolls a policy's term back by one period, keeping its length. This runs only when exactly
    ''' one unreversed R or N group starts on the policy's DateEffective; Save calls it before its
    ''' Renverse update, so the group being reversed still counts here.
    ''' </summary>
    Private Sub UpdatePoliceDate(ByRef FKPolice As Integer, ByRef FKFicheClient As Integer)
        Dim dtPoliceDates As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT Periode, DateEffective, DateEcheance FROM Polices WHERE FKFicheClient = " & FKFicheClient & " AND PoliceNum = " & FKPolice)
        If dtPoliceDates.Rows.Count > 0 Then
            Dim lastAplResult As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable(String.Format("SELECT DISTINCT NumOperation FROM Operation WHERE Not Renverse AND DATE(DateEff) = '{0}' AND `Code` IN ('R','N') AND FkPolice = {1} AND FKClient = {2}", CDate(dtPoliceDates(0)("DateEffective")).ToMysqlDateString, FKPolice, FKFicheClient))
            If lastAplResult.Rows.Count = 1 Then 'S'il y a plusieurs NumOperation, c'est que c'est un splitt de paiements. Sinon, c'est soit un paiement unique ou le 2e paiement de versement
                Dim NewDateEffective As Date = CDate(dtPoliceDates.Rows(0)("DateEffective"))
                Dim NewDateEcheance As Date = CDate(dtPoliceDates.Rows(0)("DateEcheance"))
                Dim ColVal As New Dictionary(Of String, String)
                ' Same month and day: shift both dates back by whole years, e.g.
                ' 2024-05-01/2025-05-01 becomes 2023-05-01/2024-05-01.
                If NewDateEffective.Month = NewDateEcheance.Month And NewDateEffective.Day = NewDateEcheance.Day Then
                    Dim Diff As Integer = NewDateEcheance.Year - NewDateEffective.Year
                    NewDateEffective = NewDateEffective.AddYears(-Diff)
                    NewDateEcheance = NewDateEcheance.AddYears(-Diff)
                ElseIf NewDateEffective.Day = NewDateEcheance.Day Then
                    Dim Diff As Integer = (NewDateEcheance.Year - NewDateEffective.Year) * 12 + NewDateEcheance.Month - NewDateEffective.Month
                    NewDateEffective = NewDateEffective.AddMonths(-Diff)
                    NewDateEcheance = NewDateEcheance.AddMonths(-Diff)
                Else
                    ' Otherwise the day count is reused with leap-day fixes. For
                    ' 2024-03-10/2025-03-09 (364 days), the old term has no 29 February but the
                    ' trial new term from 2023-03-12 does, so Diff becomes 365 and the result is
                    ' 2023-03-10/2024-03-10.
                    Dim Diff As Integer = DateDiff(DateInterval.Day, NewDateEffective, NewDateEcheance)
                    Dim IsNewEcheanceYearBissextille As Boolean = CalculateHasLeapYear(NewDateEffective, NewDateEcheance)
                    NewDateEcheance = NewDateEffective
                    Dim IsCurrentDateYearBissextille As Boolean = CalculateHasLeapYear(NewDateEffective.AddDays(-Diff), NewDateEffective)
                    If IsNewEcheanceYearBissextille Then
                        Diff -= 1
                    End If
                    If IsCurrentDateYearBissextille Then
                        Diff += 1
                    End If
                    NewDateEffective = NewDateEffective.AddDays(-Diff)
                End If
                ColVal.Add("DateEffective", NewDateEffective.ToMysqlDateString())
                ColVal.Add("DateEcheance", NewDateEcheance.ToMysqlDateString())
                mDeltek.G_DBConnection.Update("Polices", ColVal, "FKFicheClient = " & FKFicheClient & " AND PoliceNum = " & FKPolice)
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when any year whose 29 February could fall in the range is a leap year. The start year
    ''' counts only if the start month is January or February, and the end year only if the end
    ''' month is after February; 2024-03-10 to 2025-03-09 checks only 2025.
    ''' </summary>
    Private Function CalculateHasLeapYear(ByRef DateStart As Date, ByRef DateEnd As Date) As Boolean
        Dim hasLeapYear As Boolean = False
        Dim YearMin, YearMax As Short
        If DateStart.Month <= 2 Then
            YearMin = DateStart.Year
        Else
            YearMin = DateStart.Year + 1
        End If

        If DateEnd.Month > 2 Then
            YearMax = DateEnd.Year
        Else
            YearMax = DateEnd.Year - 1
        End If

        For i As Short = YearMin To YearMax
            If Date.IsLeapYear(i) Then
                hasLeapYear = True
            End If
        Next

        Return hasLeapYear
    End Function

    ''' <summary>
    ''' Clamps the day to the target month's length, so a reference of 29 February gives 28 February
    ''' in 2025.
    ''' </summary>
    Private Function AnniversaryDate(year As Integer, refDate As Date) As Date
        Return New Date(year, refDate.Month, Math.Min(refDate.Day, Date.DaysInMonth(year, refDate.Month)))
    End Function
End Module
