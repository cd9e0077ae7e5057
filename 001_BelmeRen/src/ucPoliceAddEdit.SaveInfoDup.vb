' Saves a policy that is being duplicated, moved, cancelled or added as a new record for the
' client file. The requested mode and the control's current m_Mode together decide what gets
' inserted. Each branch inserts the policy, records an operation, writes a log entry and usually
' attaches a group; the branch that renews after a move also writes an invoice, miscellaneous
' costs and a follow-up task. m_Mode is shared state: branches change it for a while so the save
' helpers and the profile upgrade see a specific mode, and it is restored before the rate end date
' is worked out. The caller gets the new keys back in a dictionary.
Imports BelmeRen.ucPoliceAddEdit
Imports SCRUtility
Imports DocumentFormatFactory
Imports ExtensionMethods

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' The first three branches test the mode argument, but the renewal branch tests the m_Mode
    ''' field, so it wins over an Ajout request whenever m_Mode is Deplace. If nothing matches, no
    ''' policy is inserted and the dictionary holds only the date, module and invoice keys. A
    ''' NumOperation or NoFacture of 0 means "use the one this call creates", which lets a caller
    ''' pass the first call's results into later calls.
    ''' </summary>
    Public Function SaveInfoDup(mode As e_Mode, Notes As String, PKAssure As Integer, NomAssure As String, SoldeTotal As Decimal, PrimeTermTotal As Decimal, NonTaxableTotal As Decimal,
    MontantTaxeTotal As Decimal, HonTotal As Decimal, CodeImpression As String,
    Optional ByVal CreateGroupIfEmpty As Boolean = False, Optional ByVal Groupe As String = "", Optional ByVal NumOperation As Integer = 0, Optional ByVal NoFacture As Integer = 0) As Dictionary(Of String, Object)
        ' Keys are added with Add, which throws on a duplicate key, so each branch adds each key
        ' at most once.
        Dim dicRet As New Dictionary(Of String, Object)
        ' Saved so it can be restored at the end, because the Annulation and Ajout branches
        ' overwrite m_Mode.
        Dim OldMode = m_Mode 'changer par add = add, duplicata=duplicata....
        Dim PKFicheClient As Integer
        ' The new client row is preferred when present, so a copy that targets another client file
        ' is keyed on that file.
        If m_NewRowFicheClient Is Nothing Then
            PKFicheClient = CInt(m_RowFicheClient("PKFicheClient"))
        Else
            PKFicheClient = CInt(m_NewRowFicheClient("PKFicheClient"))
        End If
        ' The salutation text is only consumed by the invoice in the move-renewal branch.
        Dim SalutAssure As String = G_DBConnection.GetDataScalar("SELECT LS.DescFR FROM Clients AS C LEFT JOIN LstSalutation AS LS ON LS.`Code` = C.CodeSalut WHERE PKClient = " & PKAssure, "").ToString

        'Insert Police & Update FK in Operation
        '---------------------------------------
        If mode = e_Mode.Proposition Then
            'INSERT POLICE.
            dicRet.Add("PoliceNum", EvrorenCInt(SavePoliceQuoteProp(Notes, PKAssure, CInt(G_Config.PoliceStatus.m_NewProp), Groupe), 0))

            ' Only the operation code and log type differ between a duplicate and a move; the
            ' status is a new proposal either way.
            If m_Mode = e_Mode.Duplicata Then
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.PropDuplicata, G_Config.CommisionTauxType.NewPolice, NumOperation, "", True, ""), 0))
                Log(m_user.ID, LogNameSpace.cLogType.duplicata, PKFicheClient, EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
            Else
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.PropDeplace, G_Config.CommisionTauxType.NewPolice, NumOperation, "", True, ""), 0))
                Log(m_user.ID, LogNameSpace.cLogType.deplace, PKFicheClient, EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
            End If

            ' A caller passing 0 gets this operation's own key back as NumOperation, which it can
            ' then pass to the next call.
            If NumOperation = 0 Then
                NumOperation = EvrorenCInt(dicRet("PkOperation"), 0)
            End If

            ' The dictionary receives whatever value Groupe holds after this call.
            CreateGroupIdentificationAndUpdatePolice(dicRet("PoliceNum").ToString, PKFicheClient.ToString, CreateGroupIfEmpty, Groupe)
            dicRet.Add("Groupe", Groupe)
            dicRet.Add("NumOperation", NumOperation)
        ElseIf mode = e_Mode.Quotation Then
            'INSERT POLICE.
            dicRet.Add("PoliceNum", EvrorenCInt(SavePoliceQuoteProp(Notes, PKAssure, CInt(G_Config.PoliceStatus.m_NewQuote), Groupe), 0))

            ' Both paths use the NewQuote operation code; only the log entry type tells a
            ' duplicate from a move.
            If m_Mode = e_Mode.Duplicata Then
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.NewQuote, G_Config.CommisionTauxType.NewPolice, NumOperation, "", True, ""), 0))
                Log(m_user.ID, LogNameSpace.cLogType.duplicata, PKFicheClient, EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
            Else
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.NewQuote, G_Config.CommisionTauxType.NewPolice, NumOperation, "", True, ""), 0))
                Log(m_user.ID, LogNameSpace.cLogType.deplace, PKFicheClient, EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
            End If

            If NumOperation = 0 Then
                NumOperation = EvrorenCInt(dicRet("PkOperation"), 0)
            End If

            CreateGroupIdentificationAndUpdatePolice(dicRet("PoliceNum").ToString, PKFicheClient.ToString, CreateGroupIfEmpty, Groupe)
            dicRet.Add("Groupe", Groupe)
            dicRet.Add("NumOperation", NumOperation)
        ElseIf mode = e_Mode.Annulation Then
            'Utilisé pour avoir les fk de Operation pour les garder.

            Dim drOldPoliceInfo As DataRow = G_DBConnection.GetDataTable(String.Format("SELECT FKStatusPolice, FKPromoteurPolice1, FKPromoteurPolice2 FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1};",
                                                                                       m_RowFicheClient("PKFicheClient").ToString, m_PoliceNum.ToString), False).Rows(0)

            Dim DateEcheance As Date = CDate(m_data(0)("DateEcheance"))

            'INSERT POLICE.
            dicRet.Add("PoliceNum", EvrorenCInt(AnnulPoliceDupDep(Notes, PKAssure, CInt(G_Config.PoliceStatus.Annul), Groupe), 0))

            'INSERT FACTURE.
            dicRet("PKFacture") = "0"
            If NoFacture = 0 Then
                NoFacture = EvrorenCInt(dicRet("PKFacture"), 0)
            End If

            ' The policy number text of the newly inserted policy is passed to SaveOperation.
            Dim NumPolice As String = G_DBConnection.GetDataScalar(String.Format("SELECT NoPolice FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1}", m_RowFicheClient("PKFicheClient"), dicRet("PoliceNum"))).ToString

            'INSERT OPERATION.
            If m_Mode = e_Mode.Duplicata Then
                ' m_Mode is set to Annulation only for the SaveOperation and Log calls, then set
                ' to Duplicata. Because m_Mode is no longer Ajout or a prospect mode afterwards,
                ' the profile upgrade below never runs for a cancellation.
                m_Mode = mode
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.AnnulDuplicata, G_Config.CommisionTauxType.CancelPolice, NumOperation, NoFacture.ToString, True, NumPolice), 0))
                Log(m_user.ID, LogNameSpace.cLogType.duplicata, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
                m_Mode = e_Mode.Duplicata
            Else
                m_Mode = mode
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.AnnulDeplace, G_Config.CommisionTauxType.CancelPolice, NumOperation, NoFacture.ToString, True, NumPolice), 0))
                Log(m_user.ID, LogNameSpace.cLogType.deplace, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))
                m_Mode = e_Mode.Deplace
            End If

            CreateGroupIdentificationAndUpdatePolice(dicRet("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)

            If NumOperation = 0 Then
                NumOperation = EvrorenCInt(dicRet("PkOperation"), 0)
            End If
            dicRet.Add("Groupe", Groupe)
            dicRet.Add("NumOperation", NumOperation)
            dicRet.Add("NoFacture", NoFacture)

            'Modifier la bonne opération pour ajouter FKStatusPolicePrevious.
            Dim dAnnul As New Dictionary(Of String, String)

            dAnnul.Add("FKStatusPolicePrevious", drOldPoliceInfo("FKStatusPolice").ToString)
            dAnnul.Add("FKPromoteurPolice1", drOldPoliceInfo("FKPromoteurPolice1").ToString)
            dAnnul.Add("FKPromoteurPolice2", drOldPoliceInfo("FKPromoteurPolice2").ToString)

            ' Runs after SaveOperation so the new operation row exists. It stamps the
            ' pre-cancellation status and promoters onto that row.
            G_DBConnection.Update("Operation", dAnnul, "PkOperation = " & dicRet("PkOperation").ToString, False)

        ElseIf m_Mode = e_Mode.Deplace Then
            '-----------------------
            'RENEWAL AFTER MOVE IN.
            '-----------------------

            'INSERT POLICE.
            dicRet.Add("PoliceNum", EvrorenCInt(SavePolice(Notes, PKAssure, CInt(G_Config.PoliceStatus.Renew), ""), 0))

            ' Logged before the invoice and operation, so a log entry exists even if a later
            ' insert fails.
            Log(m_user.ID, LogNameSpace.cLogType.deplace, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))

            'INSERT FACTURE.
            If HasToMakeFacture() Then
                ' The non-taxable amount comes from the txtNonTax control rather than the
                ' NonTaxableTotal argument. Fees become 0 when GetIgnorerHonPolice is true.
                dicRet.Add("PKFacture", SaveFacture(EvrorenCInt(dicRet("PoliceNum"), 0), NomAssure, SalutAssure, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, G_Config.Codes.RenewDeplace, Notes))
            Else
                dicRet.Add("PKFacture", 0)
            End If

            ' When no invoice was made, PKFacture is 0, so NoFacture stays 0 unless the caller
            ' supplied one.
            If NoFacture = 0 Then
                NoFacture = EvrorenCInt(dicRet("PKFacture"), 0)
            End If

            'INSERT OPERATION.
            dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.RenewDeplace, G_Config.CommisionTauxType.RenewPolice, NumOperation, NoFacture.ToString, False, ""), 0))
            If NumOperation = 0 Then
                NumOperation = EvrorenCInt(dicRet("PkOperation"), 0)
            End If

            'INSERT CoutsDivers.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0),
                            EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0),
                            EvrorenCInt(dicRet("PoliceNum"), 0),
                            EvrorenCInt(dicRet("PkOperation"), 0),
                            EvrorenCInt(dicRet("PKFacture"), 0),
                            ucddcDateDebut.Value,
                            True)

            ' Unlike the other branches, no group call is made here and the group is copied from
            ' the loaded policy data.
            dicRet.Add("Groupe", m_data(0)("Groupe"))  ' apres l'enregistrement du facture le Groupe ne change pas
            dicRet.Add("NumOperation", NumOperation)
            dicRet.Add("NoFacture", NoFacture)

            'ADD RENEWAL TASK

            Dim OtherAnalystairesPK As New List(Of String)
            ' The renewal task is assigned to the current user only.
            OtherAnalystairesPK.Add(m_user.ID.ToString)

            Dim OtherAnalystairesPKList As List(Of String) = OtherAnalystairesPK
            ' The branch setting is negated so it can be added as an offset; for example, 30
            ' becomes -30, and with AddDays the task falls 30 days before the end date.
            Dim nombreJourTache As Integer = (CInt(G_DBConnection.GetDataScalar(String.Format("SELECT NbJourAvantInfoRenou FROM Succursales WHERE ID = {0}", m_RowFicheClient("FKSucc").ToString))) * -1)
            Dim dateTache As Date = ucddcDateFin.Value
            Dim nomClient As String = G_DBConnection.GetDataScalar("Select CONCAT(Prenom, ' ', Nom) From Clients Where PKClient = " & m_RowFicheClient("FKClient").ToString).ToString

            ' The client's full name and the new policy number fill the task text parameters, in
            ' that order.
            Dim [ParamArray] As New List(Of String)
            [ParamArray].Add(nomClient)
            [ParamArray].Add(dicRet("PoliceNum").ToString)
            Dim ParamArrayList As List(Of String) = [ParamArray]

            G_DBConnection.AjoutTache(m_user, OtherAnalystairesPKList, "revision", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(dicRet("PoliceNum"), 0), ParamArrayList, dateTache.AddDays(nombreJourTache), "FR", False, GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringQuestionTacheAutomatique", m_user.GetLangueCode), GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringQuestionAjout", m_user.GetLangueCode), CInt(m_RowFicheClient("FKSucc")), 0, "", "", False)

            'Modifier la bonne opération pour ajouter FKStatusPolicePrevious.

            Dim dAnnul As New Dictionary(Of String, String)
            ' The previous status is recorded as Renew, not read from the old policy as in the
            ' cancellation branch.
            dAnnul.Add("FKStatusPolicePrevious", G_Config.PoliceStatus.Renew.ToString)
            G_DBConnection.Update("Operation", dAnnul, "PkOperation = " & dicRet("PkOperation").ToString, False)
        ElseIf mode = e_Mode.Ajout Then 'Add
            'INSERT POLICE.
            dicRet.Add("PoliceNum", EvrorenCInt(SavePolice(Notes, PKAssure, CInt(G_Config.PoliceStatus.NewPolice), Groupe), 0))

            Log(m_user.ID, LogNameSpace.cLogType.AddNewPolice, PKFicheClient, EvrorenCInt(dicRet("PoliceNum"), 0), New Dictionary(Of String, Object))

            'INSERT OPERATION.
            If m_Mode = e_Mode.Duplicata Then
                ' The two paths differ only in the sixth SaveOperation argument, True when m_Mode
                ' is Duplicata.
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.NewDuplicata, G_Config.CommisionTauxType.NewPolice, NumOperation, NoFacture.ToString, True, ""), 0))
            Else
                dicRet.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(dicRet("PoliceNum"), 0), G_Config.Codes.NewDuplicata, G_Config.CommisionTauxType.NewPolice, NumOperation, NoFacture.ToString, False, ""), 0))
            End If

            ' Forcing Ajout here makes the client-profile upgrade below run for every add,
            ' whatever m_Mode was before.
            m_Mode = e_Mode.Ajout

            CreateGroupIdentificationAndUpdatePolice(dicRet("PoliceNum").ToString, PKFicheClient.ToString, CreateGroupIfEmpty, Groupe)

            If NumOperation = 0 Then
                NumOperation = EvrorenCInt(dicRet("PkOperation"), 0)
            End If
            dicRet.Add("Groupe", Groupe)
            dicRet.Add("NumOperation", NumOperation)
        End If
        If m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Fact_Proposition Then
            ' The upgrade applies only if the file's current profile is flagged
            ' IfThisProfileUpgradeClient within its own cabinet; the new profile is that cabinet's
            ' ClientProfileToUse profile. The test and update use m_NewRowFicheClient, not the
            ' PKFicheClient computed above. UpdateClientData lets listeners reload the file.
            If CBool(G_DBConnection.GetDataScalar("SELECT (FKProfil IN (SELECT PKProfil FROM `Profils` WHERE `IfThisProfileUpgradeClient` <> 0 AND `Profils`.`FKCabinet` = FC.`FKCabinet`)) AS checking FROM `FicheClient` FC WHERE  `PKFicheClient` = " & m_NewRowFicheClient("PKFicheClient").ToString, "True")) Then
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM `Profils` WHERE `ClientProfileToUse` <> 0 AND `Profils`.`FKCabinet` = FicheClient.`FKCabinet`) WHERE `PKFicheClient` = " & m_NewRowFicheClient("PKFicheClient").ToString)
                RaiseEvent UpdateClientData()
            End If
        ElseIf m_Mode = e_Mode.Quote_Prop Or m_Mode = e_Mode.Proposition Or m_Mode = e_Mode.Integration Then
            ' This is the prospect counterpart, driven by m_Mode at this point. A Proposition
            ' request made while m_Mode is Duplicata therefore skips it.
            If CBool(G_DBConnection.GetDataScalar("SELECT (FKProfil IN (SELECT PKProfil FROM `Profils` WHERE `IfThisProfileUpgradeProspect` <> 0 AND `Profils`.`FKCabinet` = FC.`FKCabinet`)) AS checking FROM `FicheClient` FC WHERE  `PKFicheClient` = " & m_NewRowFicheClient("PKFicheClient").ToString, "True")) Then
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM `Profils` WHERE `ProspectProfileToUse` <> 0 AND `Profils`.`FKCabinet` = FicheClient.`FKCabinet`) WHERE `PKFicheClient` = " & m_NewRowFicheClient("PKFicheClient").ToString)
                RaiseEvent UpdateClientData()
            End If
        End If
        m_Mode = OldMode
        ' The value is only filled for the listed modes, and an existing value on the loaded
        ' policy always takes priority.
        If m_Mode.In({e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop,
            e_Mode.Quotation, e_Mode.Deplace, e_Mode.Duplicata}) AndAlso Not dicRet.ContainsKey("DateFinTauxNouvelle") Then
            If Not IsNothing(m_data) AndAlso m_data.Rows.Count > 0 AndAlso Not IsDBNull(m_data(0)("DateFinTauxNouvelle")) Then
                dicRet.Add("DateFinTauxNouvelle", m_data(0)("DateFinTauxNouvelle"))
            Else
                ' A move with no stored date uses the move start date.
                If m_Mode = e_Mode.Deplace Then
                    dicRet.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.ToMysqlDateString)
                Else
                    ' The cabinet setting chooses between one year from the start date
                    ' (PremiereSeulement) and the policy end date. For example, a two-year policy
                    ' gets start plus one year under PremiereSeulement, and otherwise its own end
                    ' date.
                    Dim NewPolicePlusDunAn As e_PolicePlusDunAn = CType(CInt(G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")), e_PolicePlusDunAn)

                    If NewPolicePlusDunAn = e_PolicePlusDunAn.PremiereSeulement Then

                        dicRet.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.AddYears(1).ToMysqlDateString)
                    Else
                        dicRet.Add("DateFinTauxNouvelle", ucddcDateFin.Value.ToMysqlDateString)
                    End If
                End If

            End If
        End If

        'For Move and Renewal Move
        If m_Mode = e_Mode.Deplace Then
            'New rule if DateFinTauxNouvelle
            'is afte the start date of the police move :
            're-initialise DateFinTauxNouvelle to start date of the move
            If dicRet.ContainsKey("DateFinTauxNouvelle") Then
                ' If a stored date falls after the move start, it is pulled back to the start
                ' date, so the new-policy rate never runs past the move.
                If CDate(dicRet("DateFinTauxNouvelle")) > ucddcDateDebut.Value.Date Then
                    dicRet("DateFinTauxNouvelle") = ucddcDateDebut.Value
                End If
            Else
                'if no DateFinTauxNouvelle defined put it as the start date of move.
                dicRet.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.ToMysqlDateString)
            End If
        End If

        dicRet.Add("FKModule", EvrorenCInt(m_RowFicheClient("FKModule"), 0))
        ' The proposal, quotation and add branches never set NoFacture, so 0 is supplied here to
        ' keep the key always present.
        If Not dicRet.ContainsKey("NoFacture") Then
            dicRet.Add("NoFacture", 0)
        End If
        Return dicRet
    End Function
End Class
