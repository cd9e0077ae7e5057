' Saves the policy edited in this control in whichever way the current m_Mode calls for: new
' policy, consultation, renewal, quote or proposal, quote to proposal, invoicing a proposal,
' cancellation, endorsement or pre-invoicing. SaveInfo can first build the policy number from the
' issuer's counter. It then runs one mode branch, and most branches follow the same order: save
' the policy row, optionally save an invoice, save an Operation that carries the invoice number,
' set up group identification, save miscellaneous fees and stamp FKStatusPolicePrevious on the
' operation. Once the branch is done it may switch the client file's profile, adds FKModule and
' calls UpdatePoliceStatus, which reads the stored status back into the cached m_data row. Most
' branches return PoliceNum, PKFacture, PkOperation, Groupe, NumOperation and NoFacture, and a
' later call can receive NumOperation and NoFacture back through its parameters.
Partial Public Class ucPoliceAddEdit
    Inherits UserControl

    ''' <summary>
    ''' Returns a dictionary whose keys depend on the branch taken. Consultation adds only
    ''' PoliceNum, and a mode matching no branch returns only FKModule, so callers that index
    ''' PkOperation or PKFacture without checking get KeyNotFoundException in those cases. A zero
    ''' NumOperation or NoFacture is replaced by the operation or invoice key created here. A
    ''' non-zero value is kept and passed along, so several saves can share one operation number and
    ''' one invoice number.
    ''' </summary>
    Public Function SaveInfo(Notes As String, PKAssure As Integer, NomAssure As String, SoldeTotal As Decimal _
                                    , PrimeTermTotal As Decimal, NonTaxableTotal As Decimal, MontantTaxeTotal As Decimal _
                                    , HonTotal As Decimal, CodeImpression As String _
                                    , Optional CreateGroupIfEmpty As Boolean = False, Optional Groupe As String = "",
                                    Optional NumOperation As Integer = 0, Optional NoFacture As Integer = 0) As Dictionary(Of String, Object)

        ' Dictionary.Add throws ArgumentException on a duplicate key, so each path must add each
        ' key exactly once. That is why every branch adds PKFacture as 0 when no invoice is made,
        ' and never adds it a second time.
        Dim result As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        ' Read before the branch because every invoicing branch passes Genre to SaveFacture. The
        ' LEFT JOIN keeps the client row even when CodeSalut matches no LstSalutation entry, and
        ' in that case DescFR comes back NULL.
        Dim Genre As String = G_DBConnection.GetDataScalar("SELECT LS.DescFR FROM Clients AS C LEFT JOIN LstSalutation AS LS ON LS.`Code` = C.CodeSalut WHERE PKClient = " & PKAssure, "").ToString
        'Sauvegarde de la police
        If GenAutomatique And Not m_GroupeMode Then
            ' Selects the issuer groups whose LstFKGenre list holds the selected genre, or whose
            ' list is NULL. MySQL sorts NULL last under DESC, so a group tied to a specific genre
            ' is picked before the catch-all group. If no row matches, Rows(0) throws, so
            ' automatic numbering needs at least one matching group for the issuer.
            Dim Rw As DataRow = G_DBConnection.GetDataTable(String.Format("SELECT PKEmetteurGroupe, Patern, Compteur, CompteurLength FROM EmetteurGroupe WHERE FKEmetteur = {0} AND (FIND_IN_SET({1},LstFKGenre) OR LstFKGenre IS NULL)
ORDER BY LstFKGenre DESC", PKEmetteur.ToString, cbGEnre.SelectedValue), False).Rows(0)
            Dim Patern As String = Rw("Patern").ToString
            ' The stored counter holds the last number handed out, so the new policy uses the next
            ' one.
            Dim Compteur As Integer = CInt(Rw("Compteur")) + 1
            Dim strFormat As String = String.Empty

            ' Builds a custom numeric format made of CompteurLength zeros. A length of 5 gives
            ' "00000", which pads 42 to "00042". A value with more digits is not cut: 123456 stays
            ' "123456". A length of 0 leaves an empty format, which falls back to plain digits.
            For i = 0 To CInt(Rw("CompteurLength")) - 1

                strFormat = strFormat & "0"

            Next


            ' The pattern is a literal prefix. For example, Patern "AB-" with counter 42 and
            ' length 5 gives "AB-00042".
            Dim Num As String = Patern & (Compteur).ToString(strFormat)
            ' The number is put in the field before any mode branch runs, so every later read of
            ' txtNoPol during this save sees the generated number.
            txtNoPol.Text = Num
            ' The incremented counter is written back right away, before the policy is saved. A
            ' failure later in the save therefore still uses up this number.
            G_DBConnection.Update("EmetteurGroupe", New Dictionary(Of String, String) From {
                                  {"Compteur", Compteur.ToString}
                                  }, "PKEmetteurGroupe = " & Rw("PKEmetteurGroupe").ToString, False)
        End If


        ' New policy: save the policy, log it, optionally invoice it, record the operation, then
        ' the group, the fees, the revision task, the paperless date and the previous status.
        If m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.AjoutPW Then ' Ajout d'une police
            ' m_PoliceNum is reassigned on the next line from this key, so every later call that
            ' reads the member sees the newly created policy number.
            result.Add("PoliceNum", EvrorenCInt(SavePolice(Notes, PKAssure, g_Config.PoliceStatus.NewPolice, Groupe), 0))
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transactionsFraisDivers
            Log(m_user.ID, LogNameSpace.cLogType.AddNewPolice, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            ' When no invoice is made, PKFacture is 0. SaveFraisDivers and the NoFacture fallback
            ' below then both receive 0.
            If HasToMakeFacture() Then
                ' When GetIgnorerHonPolice is true the invoice fee is 0, whatever HonTotal holds.
                ' IIf evaluates both values and returns Object, hence EvrorenCDec.
                result.Add("PKFacture", SaveFacture(EvrorenCInt(result.Item("PoliceNum"), 0), NomAssure, Genre, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, g_Config.Codes.NewPolice, Notes))
            Else
                result.Add("PKFacture", 0)
            End If
            ' A caller-supplied invoice number takes priority over the new invoice's key. For
            ' example, NoFacture 0 and PKFacture 812 give NoFacture 812 and CustomNoFacture "812".
            ' If both are 0, CustomNoFacture stays empty, and the operation is saved without an
            ' invoice number.
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If
            ' NumOperation is passed through unchanged. When it is 0, the returned PkOperation
            ' becomes the operation number that this call reports back.
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), g_Config.Codes.NewPolice, g_Config.CommisionTauxType.NewPolice, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transactionsFraisDivers
            ' Runs only after SavePolice, because it needs the new policy number. The Groupe value
            ' added to the result further down is read after this call.
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient.Item("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)

            ' With no multi-year entries, the fees point at the operation just created. Otherwise
            ' they point at NumOperation, which may be an earlier operation passed in by the
            ' caller. For example, a NumOperation of 300 from an earlier year's save puts these
            ' fees on operation 300 and not on the new PkOperation.
            If Not listeMultiAnnee.Any() Then
                SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
            Else
                SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), NumOperation, EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
            End If

            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            ' Returned so the caller can pass it back as NumOperation in a following call.
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
            ' The revision task is assigned only to the user who saved the policy.
            Dim GroupRevision As List(Of String) = New List(Of String) From {
                                               m_user.ID.ToString
                                               }
            ' The branch's notice period is negated so it can be added to the end date. A value of
            ' 30 makes the task due 30 days before ucddcDateFin.
            Dim NbJourBeforeRevision As Integer = CInt(G_DBConnection.GetDataScalar($"SELECT NbJourAvantInfoRenou FROM Succursales WHERE ID = {m_RowFicheClient("FKSucc").ToString}")) * -1
            Dim DateFinLicence As Date = ucddcDateFin.Value
            ' The name comes from the client on the file (FKClient), which is not necessarily the
            ' PKAssure passed in.
            Dim NomAssureLangue As String = G_DBConnection.GetDataScalar("Select CONCAT(Prenom, ' ', Nom) From Clients Where PKClient = " & m_RowFicheClient("FKClient").ToString).ToString
            Dim Addtask As List(Of String) = New List(Of String) From {
            NomAssureLangue, result.Item("PoliceNum").ToString
                                               }
            ' The column name is NomCourt followed by the user's current language code, so the
            ' short company name comes back in that language. Rows(0) requires the policy just
            ' saved to join to a CieDetails row, or it throws.
            Dim DataPolice As DataRow = G_DBConnection.GetDataTable($"SELECT NomCourt{m_user.CodeLangueCourrante}, NoPolice FROM CieDetails JOIN Polices ON Polices.FKCie = CieDetails.PKCieDetail WHERE FKFicheClient = '{m_RowFicheClient.Item("PKFicheClient").ToString}' AND PoliceNum = '{result.Item("PoliceNum").ToString}'", False).Rows(0)
            ' Only this branch appends the policy number and the company short name to the task
            ' question text. The renewal and proposal-invoicing branches pass the bare translated
            ' question.
            G_DBConnection.AjoutTache(m_user, GroupRevision, "revision", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), Addtask, DateFinLicence.AddDays(NbJourBeforeRevision), "FR", False, GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionTacheAutomatique", m_user.GetLangueCode) & " " & GetTraduction(ParentForm.Name, m_CustomString, "CustomStringPolice", m_user.GetLangueCode) & ": " & DataPolice("NoPolice").ToString & "(" & DataPolice(String.Format("NomCourt{0}", m_user.CodeLangueCourrante)).ToString & ")", GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionAjout", m_user.GetLangueCode), CInt(m_RowFicheClient("FKSucc")), 0, "", "", False)
            ' Uses the new start date of the policy for the client file's paperless expiry.
            UpdateSansPapier.ResetSansPapierExpireDate(ucddcDateDebut.Value, CInt(m_RowFicheClient.Item("PKFicheCLient")))
            ' For a new policy the previous status is set to the fixed value NewProp, not read
            ' from the database as the renewal and cancellation branches do.
            Dim OpData As New Dictionary(Of String, String) From {
                {"FKStatusPolicePrevious", g_Config.PoliceStatus.NewProp.ToString}
            }
            G_DBConnection.Update("Operation", OpData, "PkOperation = " & result.Item("PkOperation").ToString, False)

        ElseIf m_Mode = e_Mode.Consultation Then 'Ajout d'un avenant d'une police
            ' Here PoliceNum is the text of txtPolNum and not an Integer, and it is the only key
            ' this branch adds.
            result.Add("PoliceNum", txtPolNum.Text)
            UpdatePoliceConsultation(PKAssure, Notes)

            ' Creates a relaunch-quote operation only when three things hold: the stored status is
            ' 5, the new start date is later than the stored effective date, and MonthDifference
            ' between them is positive. Its PkOperation is not added to the result.
            If CInt(m_data(0)("FKStatusPolice")) = 5 AndAlso ucddcDateDebut.Value > EvrorenCDate(m_data(0)("DateEffective")) AndAlso (ucddcDateDebut.Value.MonthDifference(EvrorenCDate(m_data(0)("DateEffective"))) > 0) Then
                ' CInt throws if txtPolNum does not hold a number.
                SaveOperation(CInt(txtPolNum.Text), g_Config.Codes.RelunchQuote, g_Config.CommisionTauxType.NewPolice, 0, "", True, "")
            End If
        ElseIf m_Mode = e_Mode.Renouvellement Then
            ' Captured before UpdateRenewPolice changes the status, so the operation saved later
            ' can record what the policy was before this renewal.
            Dim savePrevious As String = G_DBConnection.GetDataScalar(String.Format("SELECT FKStatusPolice FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1};", m_RowFicheClient("PKFicheClient").ToString, m_PoliceNum.ToString)).ToString
            Dim statutRenouvellement As Integer = CInt(G_DBConnection.GetDataScalar("SELECT FKStatusPolice FROM Polices WHERE PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient("PKFicheClient").ToString).ToString)
            Dim TypeOperation As List(Of String) = Nothing
            ' A policy whose stored status is already Renew gets the RenewAgain codes, and any
            ' other status gets Renew. The same list is used for both the invoice and the
            ' operation.
            If statutRenouvellement = g_Config.PoliceStatus.Renew Then
                TypeOperation = g_Config.Codes.RenewAgain
            Else
                TypeOperation = g_Config.Codes.Renew
            End If
            ' The pink-card check runs only when cbLigne's selected value is 1.
            If CInt(cbLigne.SelectedValue) = 1 Then
                Dim ModeId As Integer = CInt(G_DBConnection.GetDataScalar($"SELECT FKMode FROM Polices WHERE FKFicheClient = {m_RowFicheClient("PKFicheClient").ToString} AND PoliceNum = {m_PoliceNum};", 0))
                ' When the mode stored on the policy differs from the one now selected, the
                ' existing pink-card rows are marked as deleted and not removed. Saved rows become
                ' DelSave and deferred rows become DelDiff.
                If ModeId <> CInt(cbMode.SelectedValue) Then
                    Dim FKFicheClient As Integer = CInt(m_RowFicheClient.Item("PKFicheClient"))
                    ' Placeholders in order: the new SaveType, the client file, the policy and the
                    ' SaveType being replaced.
                    Dim StringCommand As String = "UPDATE CarteRose SET SaveType = '{0}' WHERE FKFicheClient = {1} AND FKPolice = {2} AND SaveType ='{3}';"
                    G_DBConnection.ExecuteNonQueryDistant(String.Format(StringCommand, "DelSave", FKFicheClient.ToString, m_PoliceNum.ToString, "Save"))
                    G_DBConnection.ExecuteNonQueryDistant(String.Format(StringCommand, "DelDiff", FKFicheClient.ToString, m_PoliceNum.ToString, "Differer"))

                End If

            End If

            ' m_PoliceNum is replaced on the next line by whatever number UpdateRenewPolice
            ' returns.
            result.Add("PoliceNum", EvrorenCInt(UpdateRenewPolice(Notes, PKAssure, g_Config.PoliceStatus.Renew), 0)) ' Modifier le num de la police avec la transaction
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transactions
            Log(m_user.ID, LogNameSpace.cLogType.RenewPolice, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            If HasToMakeFacture() Then
                ' The renewal invoice is coded with TypeOperation, so it follows the
                ' Renew/RenewAgain choice made above.
                result.Add("PKFacture", SaveFacture(EvrorenCInt(result.Item("PoliceNum"), 0), NomAssure, Genre, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, TypeOperation, Notes))
            Else
                result.Add("PKFacture", 0)
            End If
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If
            ' Uses the renewal commission rate type, unlike the new-policy branch.
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), TypeOperation, g_Config.CommisionTauxType.RenewPolice, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transactions
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)

            ' Unlike the new-policy branch there is no multi-year check here, so the fees always
            ' point at this renewal's own operation.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
            Dim GroupRevision As List(Of String) = New List(Of String) From {m_user.ID.ToString}
            Dim NbJourBeforeRevision As Integer = CInt(G_DBConnection.GetDataScalar($"SELECT NbJourAvantInfoRenou FROM Succursales WHERE ID = {m_RowFicheClient("FKSucc").ToString}")) * -1
            Dim DateFinLicence As Date = ucddcDateFin.Value
            Dim NomAssureLangue As String = G_DBConnection.GetDataScalar("Select CONCAT(Prenom, ' ', Nom) From Clients Where PKClient = " & m_RowFicheClient("FKClient").ToString).ToString
            Dim Addtask As List(Of String) = New List(Of String) From {
            NomAssureLangue, result.Item("PoliceNum").ToString
            }
            ' The task question is the bare translated text, without the policy number or company
            ' that the new-policy branch appends.
            G_DBConnection.AjoutTache(m_user, GroupRevision, "revision", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), Addtask, DateFinLicence.AddDays(NbJourBeforeRevision), "FR", False,
                                   GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionTacheAutomatique", m_user.GetLangueCode),
                                   GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionAjout", m_user.GetLangueCode), CInt(m_RowFicheClient("FKSucc")), 0, "", "", False)
            UpdateSansPapier.ResetSansPapierExpireDate(ucddcDateDebut.Value, CInt(m_RowFicheClient.Item("PKFicheClient")))
            Dim Data As New Dictionary(Of String, String) From {
                     {"FKStatusPolicePrevious", savePrevious}
                }
            ' Records the status read before the update, for example Renew when renewing a policy
            ' that was already renewed.
            G_DBConnection.Update("Operation", Data, "PkOperation = " & result.Item("PkOperation").ToString, False)
        ElseIf m_Mode = e_Mode.Proposition Or m_Mode = e_Mode.Integration Then ' Ajout d'une formulaire de proposition
            Dim StatusPrevious As Integer = g_Config.PoliceStatus.NewQuote
            Dim statusReelProp As Integer = 0
            Dim CodeOperation As List(Of String)
            ' Integration and Proposition share this path. They differ only in the status stored
            ' on the policy and in the operation codes.
            If m_Mode = e_Mode.Integration Then
                statusReelProp = g_Config.PoliceStatus.Integration
                CodeOperation = g_Config.Codes.Integration
            Else
                statusReelProp = g_Config.PoliceStatus.NewProp
                CodeOperation = g_Config.Codes.NewProp
            End If


            ' SavePoliceQuoteProp creates the policy row with the status chosen above.
            result.Add("PoliceNum", EvrorenCInt(SavePoliceQuoteProp(Notes, PKAssure, statusReelProp, Groupe), 0))
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transactionsFraisDivers
            ' Both modes are logged as NewQuote.
            Log(m_user.ID, LogNameSpace.cLogType.NewQuote, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            ' No invoice is made in this branch, so the operation gets an empty invoice number.
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), CodeOperation, g_Config.CommisionTauxType.NewPolice, NumOperation, String.Empty, True, ""), 0)) 'mettre à jour le num de police associé à la transactionsFraisDivers
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)
            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            ' No invoice exists, so NoFacture is returned as 0 whatever the caller passed in.
            result.Add("NoFacture", 0)
            ' Fees are saved with operation 0 and invoice 0, and with False as the last argument
            ' where the invoicing branches pass True.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), 0, 0, ucddcDateDebut.Value, False)
            Dim Data As New Dictionary(Of String, String) From {
                {"FKStatusPolicePrevious", g_Config.PoliceStatus.NewQuote.ToString}
            }
            ' The previous status is stamped as NewQuote for both Proposition and Integration.
            G_DBConnection.Update("Operation", Data, "PkOperation = " & result.Item("PkOperation").ToString, False)
        ElseIf m_Mode = e_Mode.Quote_Prop Then
            ' Turns an existing quote into a proposal by updating its status to NewProp. No
            ' invoice and no group identification are created.
            result.Add("PoliceNum", EvrorenCInt(UpdatePoliceQuoteProp(Notes, PKAssure, g_Config.PoliceStatus.NewProp, Groupe), 0))
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transaction
            Log(m_user.ID, LogNameSpace.cLogType.Quote2Prop, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), g_Config.Codes.Quote2Prop, g_Config.CommisionTauxType.NewPolice, NumOperation, String.Empty, True, ""), 0)) 'mettre à jour le num de police associé à la transaction
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            ' Unlike every other branch, Groupe is returned as an empty string whatever the caller
            ' passed in.
            result.Add("Groupe", String.Empty) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", 0)
            ' As in the proposal branch, fees carry no operation or invoice key.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), 0, 0, ucddcDateDebut.Value, False)
            Dim Data As New Dictionary(Of String, String) From {
                {"FKStatusPolicePrevious", g_Config.PoliceStatus.NewQuote.ToString}
            }
            G_DBConnection.Update("Operation", Data, "PkOperation = " & result.Item("PkOperation").ToString, False)
        ElseIf m_Mode = e_Mode.Fact_Proposition Then 'Facturation d'un formulaire de proposition
            ' Read before any conversion so the final operation can record the status the proposal
            ' had. NewProp is passed as the second argument of GetDataScalar.
            Dim savePrevious = G_DBConnection.GetDataScalar(String.Format("SELECT FKStatusPolice FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1};", m_RowFicheClient("PKFicheClient").ToString, m_PoliceNum.ToString), g_Config.PoliceStatus.NewProp).ToString
            ' With no policy loaded, the proposal is first created as NewProp, logged, given a
            ' Quote2Prop operation and fees, and then loaded into m_data. The rest of the branch
            ' reads m_data(0).
            If m_data Is Nothing Then
                'le formulaire de proposition passe vers nouvelle affaire
                m_PoliceNum = EvrorenCInt(SavePoliceQuoteProp(Notes, PKAssure, g_Config.PoliceStatus.NewProp, Groupe), 0)
                Log(m_user.ID, LogNameSpace.cLogType.Quote2Prop, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), m_PoliceNum, New Dictionary(Of String, Object))
                Dim PkOperation As Integer = EvrorenCInt(SaveOperation(m_PoliceNum, g_Config.Codes.Quote2Prop, g_Config.CommisionTauxType.NewPolice, NumOperation, String.Empty, True, ""), 0)  'mettre à jour le num de police associé à la transaction
                ' The Quote2Prop operation number becomes NumOperation, so the invoicing operation
                ' saved below is given the same number.
                If NumOperation = 0 Then NumOperation = PkOperation
                SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), m_PoliceNum, 0, 0, ucddcDateDebut.Value, False)
                ' Reloads m_data from Polices so that FKStatusPolice and PoliceNum below describe
                ' the proposal just created.
                m_data = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE PoliceNum = " & m_PoliceNum.ToString & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString, False)
            End If
            Dim GroupRevision As List(Of String) = New List(Of String) From {m_user.ID.ToString}
            Dim NbJourBeforeRevision As Integer = CInt(G_DBConnection.GetDataScalar($"SELECT NbJourAvantInfoRenou FROM Succursales WHERE ID = {m_RowFicheClient("FKSucc").ToString}")) * -1
            Dim DateFinLicence As Date = ucddcDateFin.Value
            Dim NomAssureLangue As String = G_DBConnection.GetDataScalar("Select CONCAT(Prenom, ' ', Nom) From Clients Where PKClient = " & m_RowFicheClient("FKClient").ToString).ToString
            Dim Addtask As List(Of String) = New List(Of String) From {
            NomAssureLangue, m_PoliceNum.ToString
            }
            ' The revision task is created before the status conversion, using m_PoliceNum, with a
            ' due date of end date minus the branch's notice days.
            G_DBConnection.AjoutTache(m_user, GroupRevision, "revision", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), m_PoliceNum, Addtask, DateFinLicence.AddDays(NbJourBeforeRevision), "FR", False, GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionTacheAutomatique", m_user.GetLangueCode), GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionAjout", m_user.GetLangueCode), CInt(m_RowFicheClient("FKSucc")), 0, "", "", False)
            Dim CodeOperation As New List(Of String)
            ' Only the first returned row is examined, and the query has no ORDER BY, so which
            ' operation counts as first depends on the database.
            Dim Operation As DataTable = G_DBConnection.GetDataTable("SELECT * FROM Operation WHERE FKClient = " & m_data(0)("FKFicheClient").ToString & " AND FKPolice = " & m_data(0)("PoliceNum").ToString, False)
            ' A proposal whose first operation is DUP becomes a new policy with Prop2New codes.
            ' One whose first operation is DEP becomes a renewal with RenewDeplace codes.
            If Operation.Rows.Count > 0 AndAlso (Operation.Rows(0)("Code").ToString = "DUP" Or Operation.Rows(0)("Code").ToString = "DEP") Then
                Dim ope As DataRow = Operation.Rows(0)
                If ope("Code").ToString = "DUP" Then 'si le formulaire de proposition était une demande de duplicata
                    CodeOperation = g_Config.Codes.Prop2New
                    result.Add("PoliceNum", EvrorenCInt(UpdatePoliceFactProp(Notes, PKAssure, g_Config.PoliceStatus.NewPolice, Groupe), 0)) 'Enregistré une nouvelle affaire fait à partir de la facturation du formulaire de proposition
                    Log(m_user.ID, LogNameSpace.cLogType.Prop2New, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
                ElseIf ope("Code").ToString = "DEP" Then 'si le formulaire de proposition était une deplacement de terme
                    CodeOperation = g_Config.Codes.RenewDeplace
                    result.Add("PoliceNum", EvrorenCInt(UpdatePoliceFactProp(Notes, PKAssure, g_Config.PoliceStatus.Renew, Groupe), 0)) 'Enregistre un renouvellement fait à partir de la facturation du formulaire de proposition
                    Log(m_user.ID, LogNameSpace.cLogType.RenewPolice, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
                End If
            Else
                ' A stored NewQuote status gives Quote2New codes, and every other status, NewProp
                ' included, gives Prop2New.
                If EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = g_Config.PoliceStatus.NewQuote Then
                    CodeOperation = g_Config.Codes.Quote2New
                ElseIf EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = g_Config.PoliceStatus.NewProp Then
                    CodeOperation = g_Config.Codes.Prop2New
                Else
                    CodeOperation = g_Config.Codes.Prop2New
                End If
                result.Add("PoliceNum", EvrorenCInt(UpdatePoliceFactProp(Notes, PKAssure, g_Config.PoliceStatus.NewPolice, Groupe), 0)) 'Enregistré une nouvelle affaire fait à partir de la facturation du formulaire de proposition
                Log(m_user.ID, LogNameSpace.cLogType.AddNewPolice, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            End If
            If HasToMakeFacture() Then
                ' The invoice is coded with whichever CodeOperation the cases above selected.
                result.Add("PKFacture", SaveFacture(EvrorenCInt(result.Item("PoliceNum"), 0), NomAssure, Genre, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, CodeOperation, Notes))
            Else
                result.Add("PKFacture", 0)
            End If
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If
            ' Uses CommisionTauxType.m_NewPolice as the rate type, as it stands.
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), CodeOperation, g_Config.CommisionTauxType.m_NewPolice, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transaction
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            ' The fees point at the invoicing operation and invoice, not at the Quote2Prop
            ' operation that may have been created above.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
            Dim Data As New Dictionary(Of String, String) From {
                {"FKStatusPolicePrevious", savePrevious}
            }
            ' Stamps the status read at the start of the branch, which may be NewProp when the
            ' proposal was created in this same call.
            G_DBConnection.Update("Operation", Data, "PkOperation = " & result.Item("PkOperation").ToString, False)
        ElseIf m_Mode = e_Mode.Annulation Then ' Annulation d'une police
            ' Captured before UpdatePolice sets the status to Annul.
            Dim savePrevious As String = G_DBConnection.GetDataScalar(String.Format("SELECT FKStatusPolice FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1};", m_RowFicheClient("PKFicheClient").ToString, m_PoliceNum.ToString)).ToString
            Dim CodeOperation As New List(Of String)
            ' CDate throws if DateEffective is NULL, so a cancelled policy must have an effective
            ' date.
            Dim dateeffective As Date = CDate(m_data(0)("DateEffective"))

            'calculer le statut de saisie par rapport a la date de debut, le status tombe a annulé
            Select Case EvrorenCInt(m_data(0)("FKStatusPolice"), 0)
                ' The cancellation code depends on the stored status: quotes and proposals have
                ' their own codes, and policies and renewals are checked against the start date.
                Case g_Config.PoliceStatus.NewQuote
                    CodeOperation = g_Config.Codes.QuoteCancel
                Case g_Config.PoliceStatus.NewProp
                    CodeOperation = g_Config.Codes.PropCancel
                Case g_Config.PoliceStatus.NewPolice, g_Config.PoliceStatus.Renew
                    ' Full term only when the start date falls on the same calendar day as the
                    ' effective date; the time of day is ignored. An effective date on the 1st
                    ' with a cancellation starting that same 1st is full term, and any other day
                    ' is short term.
                    If dateeffective.Month = ucddcDateDebut.Value.Month And dateeffective.Day = ucddcDateDebut.Value.Day And dateeffective.Year = ucddcDateDebut.Value.Year Then
                        CodeOperation = g_Config.Codes.NewCancelPleinTerme
                    Else
                        CodeOperation = g_Config.Codes.NewCancelCourTerme
                    End If
            End Select
            ' Reached when the stored status matched no case. The most recent N or R operation
            ' dated before DateEff then decides the code.
            If Not CodeOperation.Any Then
                ' The policy number is placed inside a quoted literal after doubling backslashes
                ' and single quotes.
                Dim Sql As String = "SELECT * FROM Operation WHERE FKPolice = '" & txtPolNum.Text.Replace("\", "\\").Replace("'", "''") & "' AND FKClient = " & m_RowFicheClient("PKFicheClient").ToString & " AND DateEff < '" & DateEff.ToMysqlDateString & "'" &
                          " AND (Code = 'N' OR Code = 'R') ORDER BY DateEff DESC;"
                Dim t As DataTable = G_DBConnection.GetDataTable(Sql, False)
                ' A last N gives NewCancelCourTerme and a last R gives RenewCancelCourTerme. With
                ' no such operation the code falls back to NewCancelCourTerme.
                If t.Rows.Count > 0 Then
                    Dim r = t.Rows(0)
                    If r("Code").ToString = "N" Then
                        CodeOperation = g_Config.Codes.NewCancelCourTerme 'Un Renouvellement qui précède une nouvelle affaire
                    Else
                        CodeOperation = g_Config.Codes.RenewCancelCourTerme 'Un Renouvellement qui précède un renouvellement
                    End If
                Else
                    CodeOperation = g_Config.Codes.NewCancelCourTerme
                End If
            End If



            ' m_PoliceNum is replaced on the next line by the number UpdatePolice returns.
            result.Add("PoliceNum", EvrorenCInt(UpdatePolice(Notes, PKAssure, g_Config.PoliceStatus.Annul, Groupe), 0))
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transaction
            Log(m_user.ID, LogNameSpace.cLogType.PoliceCancel, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            If HasToMakeFacture() Then
                result.Add("PKFacture", SaveFacture(EvrorenCInt(result.Item("PoliceNum"), 0), NomAssure, Genre, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, CodeOperation, Notes))
            Else
                result.Add("PKFacture", 0)
            End If
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If

            ' The commission type is computed from the policy, the selected line, the client file,
            ' the policy number text and the start date, not taken from a fixed setting.
            Dim FK As Integer = TypeCommission.GetTypeCommission(G_DBConnection, result.Item("PoliceNum").ToString, cbLigne.SelectedValue.ToString, m_RowFicheClient("PKFicheClient").ToString, txtNoPol.Text, ucddcDateDebut.Value)
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), CodeOperation, FK, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transaction
            ' Records the cancellation reason code and text on the operation just created.
            ' SelectedValue.ToString requires a reason to be selected, and there is no -1 fallback
            ' as in the endorsement branch.
            G_DBConnection.Update("Operation", New List(Of String) From {"RaisonCode", "RaisonDesc"}, New List(Of String) From {cbRaisonAnnulation.SelectedValue.ToString, cbRaisonAnnulation.Text}, "PkOperation =" & result.Item("PkOperation").ToString, False)
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)

            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
            Dim GroupeSolicitation As List(Of String) = New List(Of String) From {
                m_user.ID.ToString
            }
            ' The notice days are negated here too, and then used for a re-solicitation date.
            Dim NbJourBefore As Integer = CInt(G_DBConnection.GetDataScalar($"SELECT NbJourAvantInfoRenou FROM Succursales WHERE ID = {m_RowFicheClient("FKSucc").ToString}")) * -1
            Dim Datenow As Date = Now
            Dim NomAssureLangue As String = G_DBConnection.GetDataScalar("Select CONCAT(Prenom, ' ', Nom) From Clients Where PKClient = " & m_RowFicheClient("FKClient").ToString).ToString
            Dim Addtask As List(Of String) = New List(Of String) From {
                NomAssureLangue, result.Item("PoliceNum").ToString
            }
            ' Due one year from now, minus the notice days. With 30 days, the task falls 30 days
            ' before the first anniversary of the save.
            G_DBConnection.AjoutTache(m_user, GroupeSolicitation, "resollicitation", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), Addtask, Datenow.AddDays(NbJourBefore).AddYears(1), "FR", False,
                                  GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionTacheAutomatique", m_user.GetLangueCode),
                                  GetTraduction(ParentForm.Name, m_CustomString, "CustomStringQuestionAnullation", m_user.GetLangueCode), CInt(m_RowFicheClient("FKSucc")), 0, "", "", False)
            DetectPreFacturation()
            Dim data As New Dictionary(Of String, String) From {
                    {"FKStatusPolicePrevious", savePrevious}
                }
            ' Stamps the status the policy had before the cancellation.
            G_DBConnection.Update("Operation", data, "PkOperation = " & result.Item("PkOperation").ToString, False)
        ElseIf m_Mode = e_Mode.Avenant Then
            Dim eCODEOPERATION As List(Of String) = New List(Of String)
            Dim ActualDateEcheance As Date = CDate(m_data(0)("DateEcheance"))
            eCODEOPERATION = g_Config.Codes.Avenant
            ' UpdatePoliceAvenant receives -1 where the other update calls receive a status.
            result.Add("PoliceNum", EvrorenCInt(UpdatePoliceAvenant(Notes, PKAssure, -1, Groupe), 0))
            m_PoliceNum = CInt(result.Item("PoliceNum")) 'mettre à jour le num de police associé à la transaction
            Log(m_user.ID, LogNameSpace.cLogType.PoliceCancel, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            If HasToMakeFacture() Then
                ' The endorsement invoice always uses the Avenant codes.
                result.Add("PKFacture", SaveFacture(EvrorenCInt(result.Item("PoliceNum"), 0), NomAssure, Genre, CodeImpression, SoldeTotal, PrimeTermTotal, txtNonTax.Value, MontantTaxeTotal, EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, HonTotal)), NoFacture, g_Config.Codes.Avenant, Notes))
            Else
                result.Add("PKFacture", 0)
            End If
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If
            ' The commission type is computed the same way as in the cancellation branch.
            Dim FK As Integer = TypeCommission.GetTypeCommission(G_DBConnection, result.Item("PoliceNum").ToString, cbLigne.SelectedValue.ToString, m_RowFicheClient("PKFicheClient").ToString, txtNoPol.Text, ucddcDateDebut.Value)


            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), eCODEOPERATION, FK, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transaction
            ' If no reason is selected, If(...,-1) stores "-1" as the reason code, next to the
            ' combo box's current text.
            G_DBConnection.Update("Operation", New List(Of String) From {"RaisonCode", "RaisonDesc"}, New List(Of String) From {If(cbRaisonAnnulation.SelectedValue, -1).ToString, cbRaisonAnnulation.Text}, "PkOperation =" & result.Item("PkOperation").ToString, False)
            CreateGroupIdentificationAndUpdatePolice(result.Item("PoliceNum").ToString, m_RowFicheClient("PKFicheClient").ToString, CreateGroupIfEmpty, Groupe)
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
            ' Fees are saved after the result keys are added and use this endorsement's own
            ' operation and invoice.
            SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
        ElseIf m_Mode = e_Mode.PreFacturation Then
            Dim CODEOPERATION As List(Of String) = New List(Of String)
            Dim ActualDateEcheance As Date = CDate(m_data(0)("DateEcheance"))
            ' Pre-invoicing keeps the current m_PoliceNum and makes no invoice, so PKFacture is
            ' always 0 here.
            UpdatePolicePreFacture()
            CODEOPERATION = g_Config.Codes.PrefacturationHon
            result.Add("PoliceNum", m_PoliceNum)
            Log(m_user.ID, LogNameSpace.cLogType.PoliceCancel, EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), New Dictionary(Of String, Object))
            result.Add("PKFacture", 0)
            ' Because PKFacture is 0, this leaves NoFacture as the caller passed it.
            If NoFacture = 0 Then NoFacture = EvrorenCInt(result.Item("PKFacture"), 0)
            Dim CustomNoFacture As String = String.Empty
            If NoFacture <> 0 Then
                CustomNoFacture = NoFacture.ToString
            End If
            ' Uses the endorsement commission rate type with the PrefacturationHon codes.
            result.Add("PkOperation", EvrorenCInt(SaveOperation(EvrorenCInt(result.Item("PoliceNum"), 0), CODEOPERATION, g_Config.CommisionTauxType.AvenentPolice, NumOperation, CustomNoFacture, False, ""), 0)) 'mettre à jour le num de police associé à la transaction
            ' Fees are saved only when the pre-invoiced miscellaneous-fee total is non-zero.
            If m_FDMontantTotal <> 0 Then
                SaveFraisDivers(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), EvrorenCInt(result.Item("PoliceNum"), 0), EvrorenCInt(result.Item("PkOperation"), 0), EvrorenCInt(result.Item("PKFacture"), 0), ucddcDateDebut.Value, True)
            End If
            If NumOperation = 0 Then NumOperation = EvrorenCInt(result.Item("PkOperation"), 0)
            ' Groupe is returned as passed in, since no group identification runs in this branch.
            result.Add("Groupe", Groupe) ' Je retourne la valeur du groupe parce qu'il a étè créer au niveau de la db vu qu'il a le num de police
            result.Add("NumOperation", NumOperation)
            result.Add("NoFacture", NoFacture)
        End If

        ' After a new policy or an invoiced proposal, a client file whose profile is flagged
        ' IfThisProfileUpgradeClient in the same cabinet is moved to that cabinet's
        ' ClientProfileToUse profile.
        If m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Fact_Proposition Then
            If CBool(G_DBConnection.GetDataScalar("SELECT (FKProfil IN (SELECT PKProfil FROM `Profils` WHERE `IfThisProfileUpgradeClient` <> 0 AND `Profils`.`FKCabinet` = FC.`FKCabinet`)) AS checking FROM `FicheClient` FC WHERE  `PKFicheClient` = " & m_RowFicheClient("PKFicheClient").ToString)) Then
                ' The subquery must return at most one profile per cabinet, or MySQL rejects the
                ' UPDATE for returning more than one row.
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM `Profils` WHERE `ClientProfileToUse` <> 0 AND `Profils`.`FKCabinet` = FicheClient.`FKCabinet`) WHERE `PKFicheClient` = " & m_RowFicheClient("PKFicheClient").ToString)
                ' Raised only when the profile actually changed, so the host can reload the client
                ' data.
                RaiseEvent UpdateClientData()

            End If
        ElseIf m_Mode = e_Mode.Quote_Prop Or m_Mode = e_Mode.Proposition Or m_Mode = e_Mode.Integration Then
            ' Quotes, proposals and integrations apply the same rule with the prospect flags
            ' IfThisProfileUpgradeProspect and ProspectProfileToUse.
            If CBool(G_DBConnection.GetDataScalar("SELECT (FKProfil IN (SELECT PKProfil FROM `Profils` WHERE `IfThisProfileUpgradeProspect` <> 0 AND `Profils`.`FKCabinet` = FC.`FKCabinet`)) AS checking FROM `FicheClient` FC WHERE  `PKFicheClient` = " & m_RowFicheClient("PKFicheClient").ToString)) Then
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM `Profils` WHERE `ProspectProfileToUse` <> 0 AND `Profils`.`FKCabinet` = FicheClient.`FKCabinet`) WHERE `PKFicheClient` = " & m_RowFicheClient("PKFicheClient").ToString)
                RaiseEvent UpdateClientData()

            End If
        End If
        ' Added after the branch, so it is present for every mode, including a mode that matches
        ' no branch.
        result.Add("FKModule", EvrorenCInt(m_RowFicheClient("FKModule"), 0))
        ' Runs last so the cached status reflects every update made above.
        UpdatePoliceStatus()
        Return result
    End Function

    ''' <summary>
    ''' Reads back the status the save wrote, so m_data holds the policy as it now stands.
    ''' </summary>
    Private Sub UpdatePoliceStatus()
        ' Nothing to refresh when no policy row is cached or no policy number is set. In
        ' consultation mode m_PoliceNum is not assigned by this save.
        If m_data Is Nothing OrElse m_data.Rows.Count = 0 OrElse m_PoliceNum = 0 Then Exit Sub
        ' The current cached status is passed as the second argument of GetDataScalar. Only
        ' FKStatusPolice is refreshed; the other cached columns keep their loaded values.
        m_data(0)("FKStatusPolice") = G_DBConnection.GetDataScalar("SELECT FKStatusPolice FROM Polices WHERE PoliceNum = " & m_PoliceNum.ToString & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString, m_data(0)("FKStatusPolice"))
    End Sub

End Class
