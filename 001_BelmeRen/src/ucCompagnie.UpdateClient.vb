' Saves edits made to a client record and handles a few of the control's buttons. UpdateClient
' compares each column of the first row of m_data with the matching control. It builds two
' dictionaries at once: updateDictionary maps each changed column to its new value, and logdict
' maps it to an old-to-new pair. It then sends all changes to the Clients table in one Update call
' and writes one log entry. btChangRel_Click only changes PKRelIndividus and Title in memory, so a
' new relation reaches the database only when UpdateClient runs afterwards.
Imports EvrorenWCF

Partial Public Class ucCompagnie
    Inherits UserControl

    ''' <summary>
    ''' FicheClient is used only as an identifier in the Log call. The row to update is chosen by
    ''' m_PKPersonne, not by this parameter.
    ''' </summary>
    Private Sub UpdateClient(ByVal FicheClient As Integer)

        ' updateDictionary decides whether anything is written. logdict always holds at least the
        ' entry added next, so its count is never used as the test.
        Dim updateDictionary As New Dictionary(Of String, Object)
        Dim logdict As New Dictionary(Of String, Object)
        ' The first log entry is the client key as a string with an empty value, so every log
        ' record carries the record id ahead of the old-to-new pairs.
        logdict.Add(m_PKPersonne.ToString, String.Empty)
        ' Comparisons are made on ToString forms, so a numeric key and its text form compare
        ' equal. cbCommPar must have a selected row, because the DataRowView is indexed directly.
        If (m_data(0)("FKClientCommunicationList").ToString <> CType(cbCommPar.SelectedItem, DataRowView)("PKClientCommunicationList").ToString) Then
            logdict.Add("FKClientCommunicationList", New Dictionary(Of String, String) From {{m_data(0)("FKClientCommunicationList").ToString, CType(cbCommPar.SelectedItem, DataRowView)("PKClientCommunicationList").ToString}})
            updateDictionary.Add("FKClientCommunicationList", CType(cbCommPar.SelectedItem, DataRowView)("PKClientCommunicationList").ToString)
        End If
        ' The box text is trimmed for the comparison but stored untrimmed. If the stored value is
        ' "abc" and the box holds "abc ", nothing is written. If another field changes in the same
        ' save, "abc " is still not written, because this column was not added.
        If (m_data(0)("SiteWeb").ToString <> txtWebSite.Text.Trim) Then
            logdict.Add("SiteWeb", New Dictionary(Of String, String) From {{m_data(0)("SiteWeb").ToString, txtWebSite.Text}})
            updateDictionary.Add("SiteWeb", txtWebSite.Text)
        End If
        ' PKRelIndividus is set by btChangRel_Click. This comparison is the only way a relation
        ' chosen there gets saved.
        If (m_data.Rows(0)("FKRelIndividu").ToString <> PKRelIndividus.ToString) Then
            logdict.Add("FKRelIndividu", New Dictionary(Of String, String) From {{m_data.Rows(0)("FKRelIndividu").ToString, PKRelIndividus.ToString}})
            updateDictionary.Add("FKRelIndividu", PKRelIndividus.ToString)
        End If
        If (m_data.Rows(0)("Prenom").ToString <> txtPrenom.Text) Then
            logdict.Add("Prenom", New Dictionary(Of String, String) From {{m_data.Rows(0)("Prenom").ToString, txtPrenom.Text}})
            updateDictionary.Add("Prenom", txtPrenom.Text)
        End If
        ' Like cbCommPar, cbCategorie needs a selected row for the indexing to work.
        If (m_data(0)("FKCategorie").ToString <> CType(cbCategorie.SelectedItem, DataRowView)("PKCategorie").ToString) Then
            logdict.Add("FKCategorie", New Dictionary(Of String, String) From {{m_data(0)("FKCategorie").ToString, CType(cbCategorie.SelectedItem, DataRowView)("PKCategorie").ToString}})
            updateDictionary.Add("FKCategorie", CType(cbCategorie.SelectedItem, DataRowView)("PKCategorie").ToString)
        End If

        ' Nom is not compared with any control. Whenever the stored Nom is not blank after
        ' trimming, it is cleared to "" without a log entry. That alone makes updateDictionary
        ' non-empty, so Update and Log run even when the user changed nothing.
        If (m_data.Rows(0)("Nom").ToString.Trim <> "") Then
            updateDictionary.Add("Nom", "")
        End If

        If (m_data.Rows(0)("Remarque").ToString <> txtRemarque.Text) Then
            logdict.Add("Remarque", New Dictionary(Of String, String) From {{m_data.Rows(0)("Remarque").ToString, txtRemarque.Text}})
            updateDictionary.Add("Remarque", txtRemarque.Text)
        End If
        ' The primary address parts come from properties of txtAdresse. The secondary address
        ' block below reads the same properties from txtAdressSec into the columns ending in
        ' "Sec".
        If (m_data.Rows(0)("App").ToString <> txtAdresse.APP) Then
            logdict.Add("App", New Dictionary(Of String, String) From {{m_data.Rows(0)("App").ToString, txtAdresse.APP}})
            updateDictionary.Add("App", txtAdresse.APP)
        End If
        If (m_data.Rows(0)("Rue").ToString <> txtAdresse.Rue) Then
            logdict.Add("Rue", New Dictionary(Of String, String) From {{m_data.Rows(0)("Rue").ToString, txtAdresse.Rue}})
            updateDictionary.Add("Rue", txtAdresse.Rue)
        End If
        If (m_data.Rows(0)("Ville").ToString <> txtAdresse.Ville) Then
            logdict.Add("Ville", New Dictionary(Of String, String) From {{m_data.Rows(0)("Ville").ToString, txtAdresse.Ville}})
            updateDictionary.Add("Ville", txtAdresse.Ville)
        End If
        If (m_data.Rows(0)("CodePostal").ToString <> txtAdresse.CPPostal) Then
            logdict.Add("CodePostal", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodePostal").ToString, txtAdresse.CPPostal}})
            updateDictionary.Add("CodePostal", txtAdresse.CPPostal)
        End If
        If (m_data.Rows(0)("Province").ToString <> txtAdresse.Province) Then
            logdict.Add("Province", New Dictionary(Of String, String) From {{m_data.Rows(0)("Province").ToString, txtAdresse.Province}})
            updateDictionary.Add("Province", txtAdresse.Province)
        End If
        If (m_data.Rows(0)("AppSec").ToString <> txtAdressSec.APP) Then
            logdict.Add("AppSec", New Dictionary(Of String, String) From {{m_data.Rows(0)("AppSec").ToString, txtAdressSec.APP}})
            updateDictionary.Add("AppSec", txtAdressSec.APP)
        End If
        If (m_data.Rows(0)("RueSec").ToString <> txtAdressSec.Rue) Then
            logdict.Add("RueSec", New Dictionary(Of String, String) From {{m_data.Rows(0)("RueSec").ToString, txtAdressSec.Rue}})
            updateDictionary.Add("RueSec", txtAdressSec.Rue)
        End If
        If (m_data.Rows(0)("VilleSec").ToString <> txtAdressSec.Ville) Then
            logdict.Add("VilleSec", New Dictionary(Of String, String) From {{m_data.Rows(0)("VilleSec").ToString, txtAdressSec.Ville}})
            updateDictionary.Add("VilleSec", txtAdressSec.Ville)
        End If
        If (m_data.Rows(0)("CodePostalSec").ToString <> txtAdressSec.CPPostal) Then
            logdict.Add("CodePostalSec", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodePostalSec").ToString, txtAdressSec.CPPostal}})
            updateDictionary.Add("CodePostalSec", txtAdressSec.CPPostal)
        End If
        If (m_data.Rows(0)("ProvinceSec").ToString <> txtAdressSec.Province) Then
            logdict.Add("ProvinceSec", New Dictionary(Of String, String) From {{m_data.Rows(0)("ProvinceSec").ToString, txtAdressSec.Province}})
            updateDictionary.Add("ProvinceSec", txtAdressSec.Province)
        End If

        If (m_data.Rows(0)("AntecedentsNote").ToString <> txtNoteAntecedents.Text) Then
            logdict.Add("AntecedentsNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("AntecedentsNote").ToString, txtNoteAntecedents.Text}})
            updateDictionary.Add("AntecedentsNote", txtNoteAntecedents.Text)
        End If
        If (m_data.Rows(0)("ContratNote").ToString <> txtNoteContrat.Text) Then
            logdict.Add("ContratNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("ContratNote").ToString, txtNoteContrat.Text}})
            updateDictionary.Add("ContratNote", txtNoteContrat.Text)
        End If

        ' ConsentementNote is edited through txtNoteCote, and the Consentement flag further down
        ' uses the Cote radio buttons.
        If (m_data.Rows(0)("ConsentementNote").ToString <> txtNoteCote.Text) Then
            logdict.Add("ConsentementNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("ConsentementNote").ToString, txtNoteCote.Text}})
            updateDictionary.Add("ConsentementNote", txtNoteCote.Text)
        End If

        If (m_data.Rows(0)("AnnuleNote").ToString <> txtNoteDejaAnnul.Text) Then
            logdict.Add("AnnuleNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("AnnuleNote").ToString, txtNoteDejaAnnul.Text}})
            updateDictionary.Add("AnnuleNote", txtNoteDejaAnnul.Text)
        End If

        If (m_data.Rows(0)("FalliteNote").ToString <> txtFallite.Text) Then
            logdict.Add("FalliteNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("FalliteNote").ToString, txtFallite.Text}})
            updateDictionary.Add("FalliteNote", txtFallite.Text)
        End If

        If (m_data.Rows(0)("PropoConsNote").ToString <> txtPropoCons.Text) Then
            logdict.Add("PropoConsNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoConsNote").ToString, txtPropoCons.Text}})
            updateDictionary.Add("PropoConsNote", txtPropoCons.Text)
        End If

        ' Occupation takes the combo's Text rather than a selected value, so whatever is typed or
        ' shown in cbOccupation is stored as is.
        If (m_data.Rows(0)("Occupation").ToString <> cbOccupation.Text.ToString) Then
            logdict.Add("Occupation", New Dictionary(Of String, String) From {{m_data.Rows(0)("Occupation").ToString, cbOccupation.Text.ToString}})
            updateDictionary.Add("Occupation", cbOccupation.Text.ToString)
        End If

        'get date as DateTime types then compare thier ticks 
        If (mEvroren.EvrorenCDate(m_data.Rows(0)("DateNaissance")).Ticks <> mEvroren.EvrorenCDate(ucNaissance.Value).Ticks) Then
            ' The change test above compares ticks of both dates after EvrorenCDate converts them.
            ' The logged new value comes from DateInMySqlString, but the value written to the
            ' column comes from DateNullInMySqlString.
            logdict.Add("DateNaissance", New Dictionary(Of String, String) From {{m_data.Rows(0)("DateNaissance").ToString, ucNaissance.DateInMySqlString.ToString}})
            updateDictionary.Add("DateNaissance", ucNaissance.DateNullInMySqlString)
        End If

        If m_data.Rows(0)("NomSalut").ToString <> txtNomSalut.Text Then
            logdict.Add("NomSalut", New Dictionary(Of String, String) From {{m_data.Rows(0)("NomSalut").ToString, txtNomSalut.Text}})
            updateDictionary.Add("NomSalut", txtNomSalut.Text)
        End If

        If m_data.Rows(0)("AttDe").ToString <> txtEnvoiAtt.Text Then
            logdict.Add("AttDe", New Dictionary(Of String, String) From {{m_data.Rows(0)("AttDe").ToString, txtEnvoiAtt.Text}})
            updateDictionary.Add("AttDe", txtEnvoiAtt.Text)
        End If

        ' cbSalutation needs a selected value, since SelectedValue.ToString is called directly.
        If m_data.Rows(0)("CodeSalut").ToString <> cbSalutation.SelectedValue.ToString Then
            logdict.Add("CodeSalut", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodeSalut").ToString, cbSalutation.SelectedValue.ToString}})
            updateDictionary.Add("CodeSalut", cbSalutation.SelectedValue.ToString)
        End If

        ' In VB And binds tighter than Or, so this reads as (stored "N/A" and Unknown checked) or
        ' (stored "Y" and Yes checked) or (stored "N" and No checked). And and Or evaluate every
        ' operand. When no pair matches, the checked radio decides, and falling through to Else
        ' writes "N" even when radNo is not checked. Example: stored "Y" with radNo checked gives
        ' log {"Y":"N"} and update "N". A stored value outside the three codes never matches, so
        ' it is always rewritten.
        If Not (m_data.Rows(0)("Antecedents").ToString = "N/A" And radUnknownAntecedents.Checked Or m_data.Rows(0)("Antecedents").ToString = "Y" And radYesAntecedents.Checked Or m_data.Rows(0)("Antecedents").ToString = "N" And radNoAntecedents.Checked) Then
            If radUnknownAntecedents.Checked Then
                logdict.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "N/A"}})
                updateDictionary.Add("Antecedents", "N/A")
            ElseIf radYesAntecedents.Checked Then
                logdict.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "Y"}})
                updateDictionary.Add("Antecedents", "Y")
            Else
                logdict.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "N"}})
                updateDictionary.Add("Antecedents", "N")
            End If
        End If


        ' The same three-way test and write for Contrat, using the Contrat radio group.
        If Not (m_data.Rows(0)("Contrat").ToString = "N/A" And radUnknownContrat.Checked Or m_data.Rows(0)("Contrat").ToString = "Y" And radYesContrat.Checked Or m_data.Rows(0)("Contrat").ToString = "N" And radNoContrat.Checked) Then
            If radUnknownContrat.Checked Then
                logdict.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "N/A"}})
                updateDictionary.Add("Contrat", "N/A")
            ElseIf radYesContrat.Checked Then
                logdict.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "Y"}})
                updateDictionary.Add("Contrat", "Y")
            Else
                logdict.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "N"}})
                updateDictionary.Add("Contrat", "N")
            End If
        End If

        ' The same pattern for Consentement, driven by the Cote radio buttons.
        If Not (m_data.Rows(0)("Consentement").ToString = "N/A" And radUnknownCote.Checked Or m_data.Rows(0)("Consentement").ToString = "Y" And radYesCote.Checked Or m_data.Rows(0)("Consentement").ToString = "N" And radNoCote.Checked) Then
            If radUnknownCote.Checked Then
                logdict.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "N/A"}})
                updateDictionary.Add("Consentement", "N/A")
            ElseIf radYesCote.Checked Then
                logdict.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "Y"}})
                updateDictionary.Add("Consentement", "Y")
            Else
                logdict.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "N"}})
                updateDictionary.Add("Consentement", "N")
            End If
        End If

        ' The same pattern for Annule, driven by the DejaAnnul radio buttons.
        If Not (m_data.Rows(0)("Annule").ToString = "N/A" And radUnknownDejaAnnul.Checked Or m_data.Rows(0)("Annule").ToString = "Y" And radYesDejaAnnul.Checked Or m_data.Rows(0)("Annule").ToString = "N" And radNoDejaAnnul.Checked) Then
            If radUnknownDejaAnnul.Checked Then
                logdict.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "N/A"}})
                updateDictionary.Add("Annule", "N/A")
            ElseIf radYesDejaAnnul.Checked Then
                logdict.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "Y"}})
                updateDictionary.Add("Annule", "Y")
            Else
                logdict.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "N"}})
                updateDictionary.Add("Annule", "N")
            End If
        End If

        ' The same pattern for Fallite. The "N" case appears here as rbNonFallite but is reached
        ' through Else when writing.
        If Not (m_data.Rows(0)("Fallite").ToString = "N/A" And rbUnknownFallite.Checked Or m_data.Rows(0)("Fallite").ToString = "Y" And rbYesFallite.Checked Or m_data.Rows(0)("Fallite").ToString = "N" And rbNonFallite.Checked) Then
            If rbUnknownFallite.Checked Then
                logdict.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "N/A"}})
                updateDictionary.Add("Fallite", "N/A")
            ElseIf rbYesFallite.Checked Then
                logdict.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "Y"}})
                updateDictionary.Add("Fallite", "Y")
            Else
                logdict.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "N"}})
                updateDictionary.Add("Fallite", "N")
            End If
        End If

        ' The same pattern for PropoCons, with rbNonPropoCons as the "N" option.
        If Not (m_data.Rows(0)("PropoCons").ToString = "N/A" And rbUnknownPropoCons.Checked Or m_data.Rows(0)("PropoCons").ToString = "Y" And rbYesPropoCons.Checked Or m_data.Rows(0)("PropoCons").ToString = "N" And rbNonPropoCons.Checked) Then
            If rbUnknownPropoCons.Checked Then
                logdict.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "N/A"}})
                updateDictionary.Add("PropoCons", "N/A")
            ElseIf rbYesPropoCons.Checked Then
                logdict.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "Y"}})
                updateDictionary.Add("PropoCons", "Y")
            Else
                logdict.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "N"}})
                updateDictionary.Add("PropoCons", "N")
            End If
        End If


        If m_data.Rows(0)("ProprioActio").ToString <> txtProprioActio.Text Then
            logdict.Add("ProprioActio", New Dictionary(Of String, String) From {{m_data.Rows(0)("ProprioActio").ToString, txtProprioActio.Text}})
            updateDictionary.Add("ProprioActio", txtProprioActio.Text)
        End If
        ' CBool requires the stored value to convert to Boolean. The log records "True"/"False"
        ' strings, while the update passes the Boolean itself, not text.
        If CBool(m_data.Rows(0)("ShowRemarqueInFacture")) <> chkShowInFact.Checked Then
            logdict.Add("ShowRemarqueInFacture", New Dictionary(Of String, String) From {{CBool(m_data(0)("ShowRemarqueInFacture")).ToString, chkShowInFact.Checked.ToString}})
            updateDictionary.Add("ShowRemarqueInFacture", chkShowInFact.Checked)
        End If
        'Sauvegarde dans la base de données
        If updateDictionary.Count > 0 Then
            ' All changed columns go out in a single Update call, filtered by the client key
            ' appended to the condition text. The log is written only after that call and only
            ' when there was something to update.
            G_DBConnection.Update("Clients", updateDictionary, "PKClient = " & m_PKPersonne, False)
            Log(m_user.ID, LogNameSpace.cLogType.EditClient, FicheClient, 0, logdict)
        End If

        ' Emails are saved on every call, whether or not any client column changed. The same holds
        ' for the extra numbers saved next.
        ucEmailCie.SaveEmails()


        'On sauvegarde les numéros extra
        ucpcNumber.SaveNumbers()

    End Sub

#Region "Click Event Handlers"
    Private Sub txtNom_TextChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' These handlers use MouseClick, so only mouse clicks trigger them. The down button calls
    ''' ExtendMe and the up button calls MinimizeMe.
    ''' </summary>
    Private Sub ucbtDown_MouseClick(sender As Object, e As MouseEventArgs) Handles ucbtDown.MouseClick
        ExtendMe()
    End Sub

    Private Sub ucbtUp_MouseClick(sender As Object, e As MouseEventArgs) Handles ucbtUp.MouseClick
        MinimizeMe()
    End Sub

#End Region

#Region "Public Function and Sub"
    ''' <summary>
    ''' Exposed publicly so callers can place the cursor in the first-name box.
    ''' </summary>
    Public Sub FocuseName()
        txtPrenom.Focus()
    End Sub

    Private Sub btChangRel_Click(sender As Object, e As EventArgs) Handles btChangRel.Click
        ' The list leaves out inactive relations, PKRelIndividu 1, and the current relation, so
        ' only a different choice can be picked. Only DescFR and DescEN are fetched, so the user's
        ' language code must form one of those column names.
        Dim dtRelation As DataTable = G_DBConnection.GetDataTable("SELECT PKRelIndividu, DescFR, DescEN FROM LstRelationIndividu WHERE Active AND PKRelIndividu <> 1 AND PKRelIndividu <> " & PKRelIndividus, False)
        If dtRelation.Rows.Count > 0 Then
            ' The same translated string serves as both caption and prompt. The Using block
            ' disposes the dialog once the selection has been read.
            Using selectRelation As New frmPopupDropDown(m_user, GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante), dtRelation, "Desc" & m_user.CodeLangueCourrante, "PKRelIndividu", GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante))
            If selectRelation.ShowDialog() = DialogResult.OK Then
                ' The change applies only on OK and stays in memory. The next UpdateClient sees
                ' FKRelIndividu differ from PKRelIndividus and writes and logs it.
                PKRelIndividus = CInt(selectRelation.cboList.SelectedValue)
                ' Title is taken from the chosen row's description column in the user's current
                ' language.
                Title = DirectCast((selectRelation.cboList.SelectedItem), DataRowView).Row("Desc" & m_user.CodeLangueCourrante).ToString
            End If
            End Using
        Else
            ' Shown when the query returns no rows, that is, when no other active relation besides
            ' the excluded ones exists.
            MsgBox(GetTraduction("CustomStringAucuneRelation", m_ParentFormName, m_user.LangueCourrante))
        End If
    End Sub
#End Region

End Class
