' Compares the one loaded client row in m_data with the control's current field values and writes
' back only the columns that changed. Each changed column goes into two dictionaries built side by
' side: dicParams maps the column to its new value for the database update, and dic maps it to an
' old-to-new pair for the change log. For most text and combo columns, FKClient decides the rule:
' when it is zero any difference is written, including an emptied field, and when it is non-zero
' an empty control value never overwrites a stored one. Check boxes and the Y/N/N/A radio groups
' are written whenever they differ. The child controls ucEmailClient and ucpcNumber then save
' their own data on every call, whether or not any column changed.
Option Explicit On

Partial Public Class ucPersonne
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' FicheClient is only passed on to the log entry, while FKClient chooses both the empty-value
    ''' rule used in the comparisons and how e-mails are saved at the end. Preconditions: m_data
    ''' must hold at least one row, and the combos read through SelectedValue or SelectedItem must
    ''' have a selection, or the reads below throw.
    ''' </summary>
    Private Sub UpdateClient(ByVal FicheClient As Integer, Optional ByVal FKClient As Integer = 0)
        ' Column name to new value, passed as the SET list of the single Update call on Clients.
        Dim dicParams As New Dictionary(Of String, Object)
        ' Column name to a one-entry dictionary holding the old value (key) and the new value
        ' (value), all as strings, which becomes the audit payload passed to Log.
        Dim dic As New Dictionary(Of String, Object)
        ' The first entry identifies the person, with an empty value. Because dic is never empty,
        ' the save decision at the end tests dicParams.Count rather than dic.Count.
        dic.Add(m_PKPersonne.ToString, "")
        ' Boolean columns are read with CBool, so a DBNull in any of them raises
        ' InvalidCastException. They have no FKClient guard because an unchecked box is a real
        ' value, not a blank field.
        If CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("ShowRemarqueInFacture")) <> chkShowInFact.Checked Then
            dic.Add("ShowRemarqueInFacture", New Dictionary(Of String, String) From {{CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("ShowRemarqueInFacture")).ToString, chkShowInFact.Checked.ToString}})
            dicParams.Add("ShowRemarqueInFacture", chkShowInFact.Checked)
        End If


        ' The stored key is compared as text with the PKClientCommunicationList column of the
        ' selected row view. With FKClient non-zero, a selection whose key is empty leaves the
        ' stored value alone.
        If m_data.AsEnumerable.ElementAtOrDefault(0)("FKClientCommunicationList").ToString <> CType(cbCommPar.SelectedItem, System.Data.DataRowView)("PKClientCommunicationList").ToString AndAlso (FKClient = 0 Or Not CType(cbCommPar.SelectedItem, System.Data.DataRowView)("PKClientCommunicationList").ToString.IsNullOrEmpty) Then
            dic.Add("FKClientCommunicationList", New Dictionary(Of String, String) From {{m_data.AsEnumerable.ElementAtOrDefault(0)("FKClientCommunicationList").ToString, CType(cbCommPar.SelectedItem, System.Data.DataRowView)("PKClientCommunicationList").ToString}})
            dicParams.Add("FKClientCommunicationList", CType(cbCommPar.SelectedItem, System.Data.DataRowView)("PKClientCommunicationList").ToString)
        End If

        ' Same check-box pattern as ShowRemarqueInFacture: any difference is written and logged,
        ' and the new value is sent as a Boolean.
        If CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("ShowInSearch")) <> chkShowInSearch.Checked Then
            dic.Add("ShowInSearch", New Dictionary(Of String, String) From {{CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("ShowInSearch")).ToString, chkShowInSearch.Checked.ToString}})
            dicParams.Add("ShowInSearch", chkShowInSearch.Checked)
        End If


        ' Same Boolean pattern. The written value is the check box state itself, not the string
        ' used in the log.
        If CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("SameAsPrinc")) <> chkSameAdd.Checked Then
            dic.Add("SameAsPrinc", New Dictionary(Of String, String) From {{CBool(m_data.AsEnumerable.ElementAtOrDefault(0)("SameAsPrinc")).ToString, chkSameAdd.Checked.ToString}})
            dicParams.Add("SameAsPrinc", chkSameAdd.Checked)
        End If

        ' The comparison trims the text box, so a stored "abc" against a typed "abc " counts as
        ' unchanged and nothing is written.
        If m_data.AsEnumerable.ElementAtOrDefault(0)("SiteWeb").ToString <> txtWebSite.Text.Trim AndAlso (FKClient = 0 Or Not txtWebSite.Text.Trim.IsNullOrEmpty) Then
            dic.Add("SiteWeb", New Dictionary(Of String, String) From {{m_data.AsEnumerable.ElementAtOrDefault(0)("SiteWeb").ToString, txtWebSite.Text}})
            dicParams.Add("SiteWeb", txtWebSite.Text)
        End If

        ' PKRelIndividus is compared through its string form. Like the text fields, with FKClient
        ' non-zero an empty string form does not replace the stored value.
        If m_data.Rows(0)("FKRelIndividu").ToString <> PKRelIndividus.ToString AndAlso (FKClient = 0 Or Not PKRelIndividus.ToString.IsNullOrEmpty) Then
            dic.Add("FKRelIndividu", New Dictionary(Of String, String) From {{m_data.Rows(0)("FKRelIndividu").ToString, PKRelIndividus.ToString}})
            dicParams.Add("FKRelIndividu", PKRelIndividus.ToString)
        End If

        ' Worked case of the guard: the stored Nom is "ABC" and the box is empty. With FKClient =
        ' 0, both parts are true and "" is written. With FKClient = 5, 5 = 0 is false and the
        ' empty text fails the second test, so Nom keeps "ABC".
        If m_data.Rows(0)("Nom").ToString <> txtNom.Text AndAlso (FKClient = 0 Or Not txtNom.Text.IsNullOrEmpty) Then
            dic.Add("Nom", New Dictionary(Of String, String) From {{m_data.Rows(0)("Nom").ToString, txtNom.Text}})
            dicParams.Add("Nom", txtNom.Text)
        End If

        If m_data.Rows(0)("Prenom").ToString <> txtPrenom.Text AndAlso (FKClient = 0 Or Not txtPrenom.Text.IsNullOrEmpty) Then
            dic.Add("Prenom", New Dictionary(Of String, String) From {{m_data.Rows(0)("Prenom").ToString, txtPrenom.Text}})
            dicParams.Add("Prenom", txtPrenom.Text)
        End If

        If m_data.Rows(0)("PermisConduire").ToString <> txtPermisConduite.Text AndAlso (FKClient = 0 Or Not txtPermisConduite.Text.IsNullOrEmpty) Then
            dic.Add("PermisConduire", New Dictionary(Of String, String) From {{m_data.Rows(0)("PermisConduire").ToString, txtPermisConduite.Text}})
            dicParams.Add("PermisConduire", txtPermisConduite.Text)
        End If



        ' The combo's Text is used, so a typed value that is not in the list is saved as is.
        If m_data.Rows(0)("Employeur").ToString <> cbEmployeur.Text AndAlso (FKClient = 0 Or Not cbEmployeur.Text.IsNullOrEmpty) Then
            dic.Add("Employeur", New Dictionary(Of String, String) From {{m_data.Rows(0)("Employeur").ToString, cbEmployeur.Text}})
            dicParams.Add("Employeur", cbEmployeur.Text)
        End If

        ' The comparison uses the string form of SelectedValue, but the raw SelectedValue object
        ' is what goes to dicParams. With no selection, SelectedValue.ToString throws.
        If m_data.Rows(0)("FKCategorie").ToString <> cbCategorie.SelectedValue.ToString AndAlso (FKClient = 0 Or Not cbCategorie.SelectedValue.ToString.IsNullOrEmpty) Then
            dic.Add("FKCategorie", New Dictionary(Of String, String) From {{m_data.Rows(0)("FKCategorie").ToString, cbCategorie.SelectedValue.ToString}})
            dicParams.Add("FKCategorie", cbCategorie.SelectedValue)
        End If

        ' The address columns (App, Rue, Ville, CodePostal, Province) are read from properties of
        ' the txtAdresse control, not from separate text boxes, and each follows the same
        ' changed-and-not-blank rule.
        If m_data.Rows(0)("App").ToString <> txtAdresse.APP AndAlso (FKClient = 0 Or Not txtAdresse.APP.IsNullOrEmpty) Then
            dic.Add("App", New Dictionary(Of String, String) From {{m_data.Rows(0)("App").ToString, txtAdresse.APP}})
            dicParams.Add("App", txtAdresse.APP)
        End If

        If m_data.Rows(0)("Remarque").ToString <> txtRemarque.Text AndAlso (FKClient = 0 Or Not txtRemarque.Text.IsNullOrEmpty) Then
            dic.Add("Remarque", New Dictionary(Of String, String) From {{m_data.Rows(0)("Remarque").ToString, txtRemarque.Text}})
            dicParams.Add("Remarque", txtRemarque.Text)
        End If

        If m_data.Rows(0)("Rue").ToString <> txtAdresse.Rue AndAlso (FKClient = 0 Or Not txtAdresse.Rue.IsNullOrEmpty) Then
            dic.Add("Rue", New Dictionary(Of String, String) From {{m_data.Rows(0)("Rue").ToString, txtAdresse.Rue}})
            dicParams.Add("Rue", txtAdresse.Rue)
        End If

        If m_data.Rows(0)("Ville").ToString <> txtAdresse.Ville AndAlso (FKClient = 0 Or Not txtAdresse.Ville.IsNullOrEmpty) Then
            dic.Add("Ville", New Dictionary(Of String, String) From {{m_data.Rows(0)("Ville").ToString, txtAdresse.Ville}})
            dicParams.Add("Ville", txtAdresse.Ville)
        End If

        If m_data.Rows(0)("CodePostal").ToString <> txtAdresse.CPPostal AndAlso (FKClient = 0 Or Not txtAdresse.CPPostal.IsNullOrEmpty) Then
            dic.Add("CodePostal", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodePostal").ToString, txtAdresse.CPPostal}})
            dicParams.Add("CodePostal", txtAdresse.CPPostal)
        End If

        If m_data.Rows(0)("Province").ToString <> txtAdresse.Province AndAlso (FKClient = 0 Or Not txtAdresse.Province.IsNullOrEmpty) Then
            dic.Add("Province", New Dictionary(Of String, String) From {{m_data.Rows(0)("Province").ToString, txtAdresse.Province}})
            dicParams.Add("Province", txtAdresse.Province)
        End If

        ' The note text boxes from here to PropoConsNote each pair with a Y/N/N/A radio group
        ' handled further down. The notes are saved under the text rule, independently of their
        ' radio group.
        If m_data.Rows(0)("PermisPerduNote").ToString <> txtPermisPerdu.Text AndAlso (FKClient = 0 Or Not txtPermisPerdu.Text.IsNullOrEmpty) Then
            dic.Add("PermisPerduNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("PermisPerduNote").ToString, txtPermisPerdu.Text}})
            dicParams.Add("PermisPerduNote", txtPermisPerdu.Text)
        End If

        If m_data.Rows(0)("AntecedentsNote").ToString <> txtNoteAntecedents.Text AndAlso (FKClient = 0 Or Not txtNoteAntecedents.Text.IsNullOrEmpty) Then
            dic.Add("AntecedentsNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("AntecedentsNote").ToString, txtNoteAntecedents.Text}})
            dicParams.Add("AntecedentsNote", txtNoteAntecedents.Text)
        End If

        If m_data.Rows(0)("ContratNote").ToString <> txtNoteContrat.Text AndAlso (FKClient = 0 Or Not txtNoteContrat.Text.IsNullOrEmpty) Then
            dic.Add("ContratNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("ContratNote").ToString, txtNoteContrat.Text}})
            dicParams.Add("ContratNote", txtNoteContrat.Text)
        End If


        If m_data.Rows(0)("ConsentementNote").ToString <> txtNoteCote.Text AndAlso (FKClient = 0 Or Not txtNoteCote.Text.IsNullOrEmpty) Then
            dic.Add("ConsentementNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("ConsentementNote").ToString, txtNoteCote.Text}})
            dicParams.Add("ConsentementNote", txtNoteCote.Text)
        End If

        If m_data.Rows(0)("AnnuleNote").ToString <> txtNoteDejaAnnul.Text AndAlso (FKClient = 0 Or Not txtNoteDejaAnnul.Text.IsNullOrEmpty) Then
            dic.Add("AnnuleNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("AnnuleNote").ToString, txtNoteDejaAnnul.Text}})
            dicParams.Add("AnnuleNote", txtNoteDejaAnnul.Text)
        End If

        If m_data.Rows(0)("FalliteNote").ToString <> txtFallite.Text AndAlso (FKClient = 0 Or Not txtFallite.Text.IsNullOrEmpty) Then
            dic.Add("FalliteNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("FalliteNote").ToString, txtFallite.Text}})
            dicParams.Add("FalliteNote", txtFallite.Text)
        End If

        If m_data.Rows(0)("PropoConsNote").ToString <> txtPropoCons.Text AndAlso (FKClient = 0 Or Not txtPropoCons.Text.IsNullOrEmpty) Then
            dic.Add("PropoConsNote", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoConsNote").ToString, txtPropoCons.Text}})
            dicParams.Add("PropoConsNote", txtPropoCons.Text)
        End If

        ' Occupation is taken from the combo's Text, so free text is allowed, the same as
        ' Employeur.
        If m_data.Rows(0)("Occupation").ToString <> cbOccupation.Text.ToString AndAlso (FKClient = 0 Or Not cbOccupation.Text.ToString.IsNullOrEmpty) Then
            dic.Add("Occupation", New Dictionary(Of String, String) From {{m_data.Rows(0)("Occupation").ToString, cbOccupation.Text.ToString}})
            dicParams.Add("Occupation", cbOccupation.Text.ToString)
        End If

        ' Like FKCategorie, the comparison uses the string form while the raw SelectedValue object
        ' is stored.
        If m_data.Rows(0)("Sexe").ToString <> cbSexe.SelectedValue.ToString AndAlso (FKClient = 0 Or Not cbSexe.SelectedValue.ToString.IsNullOrEmpty) Then
            dic.Add("Sexe", New Dictionary(Of String, String) From {{m_data.Rows(0)("Sexe").ToString, cbSexe.SelectedValue.ToString}})
            dicParams.Add("Sexe", cbSexe.SelectedValue)
        End If


        ' Both dates go through EvrorenCDate and are compared by Ticks, so any time-of-day
        ' difference also counts as a change. With FKClient non-zero, a control still holding
        ' g_DateNull does not clear the stored birth date.
        If EvrorenCDate(m_data.Rows(0)("DateNaissance")).Ticks <> EvrorenCDate(ucNaissance.Value).Ticks AndAlso (FKClient = 0 Or ucNaissance.Value <> g_DateNull) Then
            dic.Add("DateNaissance", New Dictionary(Of String, String) From {{m_data.Rows(0)("DateNaissance").ToString, ucNaissance.Value.ToString}})
            ' The value written is the control's own MySQL-ready string (DateNullInMySqlString),
            ' while the log keeps the plain ToString forms of the old and new dates.
            dicParams.Add("DateNaissance", ucNaissance.DateNullInMySqlString)
        End If

        ' This date is compared through ToMysqlDateString strings instead of Ticks, so only
        ' differences that show up in that string count as a change.
        If Not (EvrorenCDate(m_data.Rows(0)("DateDepuisLe")).ToMysqlDateString = (ucddDepuisLe.Value).ToMysqlDateString) AndAlso (FKClient = 0 Or ucddDepuisLe.Value <> g_DateNull) Then
            dic.Add("DateDepuisLe", New Dictionary(Of String, String) From {{m_data.Rows(0)("DateDepuisLe").ToString, ucddDepuisLe.Value.ToString}})
            dicParams.Add("DateDepuisLe", ucddDepuisLe.Value.ToMysqlDateString)
        End If
        '---- NOT SHARED -----------
        If m_data.Rows(0)("NomSalut").ToString <> txtNomSalut.Text AndAlso (FKClient = 0 Or Not txtNomSalut.Text.IsNullOrEmpty) Then
            ' The columns from here to CodeStatut follow the same text rule. The two combos store
            ' the string form of their SelectedValue.
            dic.Add("NomSalut", New Dictionary(Of String, String) From {{m_data.Rows(0)("NomSalut").ToString, txtNomSalut.Text}})
            dicParams.Add("NomSalut", txtNomSalut.Text)
        End If

        If m_data.Rows(0)("AttDe").ToString <> txtEnvoiAtt.Text AndAlso (FKClient = 0 Or Not txtEnvoiAtt.Text.IsNullOrEmpty) Then
            dic.Add("AttDe", New Dictionary(Of String, String) From {{m_data.Rows(0)("AttDe").ToString, txtEnvoiAtt.Text}})
            dicParams.Add("AttDe", txtEnvoiAtt.Text)
        End If

        If m_data.Rows(0)("CodeSalut").ToString <> cbSalutation.SelectedValue.ToString AndAlso (FKClient = 0 Or Not cbSalutation.SelectedValue.ToString.IsNullOrEmpty) Then
            dic.Add("CodeSalut", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodeSalut").ToString, cbSalutation.SelectedValue.ToString}})
            dicParams.Add("CodeSalut", cbSalutation.SelectedValue.ToString)
        End If

        If m_data.Rows(0)("CodeStatut").ToString <> cbStatus.SelectedValue.ToString AndAlso (FKClient = 0 Or Not cbStatus.SelectedValue.ToString.IsNullOrEmpty) Then
            dic.Add("CodeStatut", New Dictionary(Of String, String) From {{m_data.Rows(0)("CodeStatut").ToString, cbStatus.SelectedValue.ToString}})
            dicParams.Add("CodeStatut", cbStatus.SelectedValue.ToString)
        End If

        ' And binds tighter than Or, so the test reads as three stored-value and radio pairs.
        ' Nothing is written when the checked radio matches the stored "N/A", "Y" or "N". A stored
        ' value outside those three never matches, so it is always rewritten.
        If Not (m_data.Rows(0)("PermisPerdu").ToString = "N/A" And radUnknownPermisPerdu.Checked Or m_data.Rows(0)("PermisPerdu").ToString = "Y" And radYesPermisPerdu.Checked Or m_data.Rows(0)("PermisPerdu").ToString = "N" And RadNoPermisPerdu.Checked) Then
            ' Worked case: the stored value is "Y" and the No radio is checked. All three pairs
            ' are false, so the block runs, the Else branch writes "N", and the log records "Y" to
            ' "N".
            If radUnknownPermisPerdu.Checked Then
                dic.Add("PermisPerdu", New Dictionary(Of String, String) From {{m_data.Rows(0)("PermisPerdu").ToString, "N/A"}})
                dicParams.Add("PermisPerdu", "N/A")
            ElseIf radYesPermisPerdu.Checked Then
                dic.Add("PermisPerdu", New Dictionary(Of String, String) From {{m_data.Rows(0)("PermisPerdu").ToString, "Y"}})
                dicParams.Add("PermisPerdu", "Y")
            Else
                ' The Else branch writes "N" whenever neither the Unknown nor the Yes radio is
                ' checked, which also covers the case where no radio in the group is checked.
                dic.Add("PermisPerdu", New Dictionary(Of String, String) From {{m_data.Rows(0)("PermisPerdu").ToString, "N"}})
                dicParams.Add("PermisPerdu", "N")
            End If
        End If

        ' Same three-state pattern as PermisPerdu. There is no FKClient guard, because one radio
        ' in the group always supplies a value.
        If Not (m_data.Rows(0)("Antecedents").ToString = "N/A" And radUnknownAntecedents.Checked Or m_data.Rows(0)("Antecedents").ToString = "Y" And radYesAntecedents.Checked Or m_data.Rows(0)("Antecedents").ToString = "N" And radNoAntecedents.Checked) Then
            If radUnknownAntecedents.Checked Then
                dic.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "N/A"}})
                dicParams.Add("Antecedents", "N/A")
            ElseIf radYesAntecedents.Checked Then
                dic.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "Y"}})
                dicParams.Add("Antecedents", "Y")
            Else
                dic.Add("Antecedents", New Dictionary(Of String, String) From {{m_data.Rows(0)("Antecedents").ToString, "N"}})
                dicParams.Add("Antecedents", "N")
            End If
        End If


        ' Same three-state pattern. The Else branch writes "N" whenever the Unknown and Yes radios
        ' are both unchecked.
        If Not (m_data.Rows(0)("Contrat").ToString = "N/A" And radUnknownContrat.Checked Or m_data.Rows(0)("Contrat").ToString = "Y" And radYesContrat.Checked Or m_data.Rows(0)("Contrat").ToString = "N" And radNoContrat.Checked) Then
            If radUnknownContrat.Checked Then
                dic.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "N/A"}})
                dicParams.Add("Contrat", "N/A")
            ElseIf radYesContrat.Checked Then
                dic.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "Y"}})
                dicParams.Add("Contrat", "Y")
            Else
                dic.Add("Contrat", New Dictionary(Of String, String) From {{m_data.Rows(0)("Contrat").ToString, "N"}})
                dicParams.Add("Contrat", "N")
            End If
        End If

        ' The Consentement column is driven by the Cote radio group, and its note column,
        ' ConsentementNote, comes from txtNoteCote above.
        If Not (m_data.Rows(0)("Consentement").ToString = "N/A" And radUnknownCote.Checked Or m_data.Rows(0)("Consentement").ToString = "Y" And radYesCote.Checked Or m_data.Rows(0)("Consentement").ToString = "N" And radNoCote.Checked) Then
            If radUnknownCote.Checked Then
                dic.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "N/A"}})
                dicParams.Add("Consentement", "N/A")
            ElseIf radYesCote.Checked Then
                dic.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "Y"}})
                dicParams.Add("Consentement", "Y")
            Else
                dic.Add("Consentement", New Dictionary(Of String, String) From {{m_data.Rows(0)("Consentement").ToString, "N"}})
                dicParams.Add("Consentement", "N")
            End If
        End If

        ' The Annule column is driven by the DejaAnnul radio group, which is paired with the
        ' AnnuleNote text above.
        If Not (m_data.Rows(0)("Annule").ToString = "N/A" And radUnknownDejaAnnul.Checked Or m_data.Rows(0)("Annule").ToString = "Y" And radYesDejaAnnul.Checked Or m_data.Rows(0)("Annule").ToString = "N" And radNoDejaAnnul.Checked) Then
            If radUnknownDejaAnnul.Checked Then
                dic.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "N/A"}})
                dicParams.Add("Annule", "N/A")
            ElseIf radYesDejaAnnul.Checked Then
                dic.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "Y"}})
                dicParams.Add("Annule", "Y")
            Else
                dic.Add("Annule", New Dictionary(Of String, String) From {{m_data.Rows(0)("Annule").ToString, "N"}})
                dicParams.Add("Annule", "N")
            End If
        End If

        ' This group uses the rb prefix and names its No button rbNonFallite, but the logic is the
        ' same three-state pattern.
        If Not (m_data.Rows(0)("Fallite").ToString = "N/A" And rbUnknownFallite.Checked Or m_data.Rows(0)("Fallite").ToString = "Y" And rbYesFallite.Checked Or m_data.Rows(0)("Fallite").ToString = "N" And rbNonFallite.Checked) Then
            If rbUnknownFallite.Checked Then
                dic.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "N/A"}})
                dicParams.Add("Fallite", "N/A")
            ElseIf rbYesFallite.Checked Then
                dic.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "Y"}})
                dicParams.Add("Fallite", "Y")
            Else
                dic.Add("Fallite", New Dictionary(Of String, String) From {{m_data.Rows(0)("Fallite").ToString, "N"}})
                dicParams.Add("Fallite", "N")
            End If
        End If

        ' This is the last three-state group. After it, dicParams holds exactly the columns that
        ' passed their tests.
        If Not (m_data.Rows(0)("PropoCons").ToString = "N/A" And rbUnknownPropoCons.Checked Or m_data.Rows(0)("PropoCons").ToString = "Y" And rbYesPropoCons.Checked Or m_data.Rows(0)("PropoCons").ToString = "N" And rbNonPropoCons.Checked) Then
            If rbUnknownPropoCons.Checked Then
                dic.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "N/A"}})
                dicParams.Add("PropoCons", "N/A")
            ElseIf rbYesPropoCons.Checked Then
                dic.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "Y"}})
                dicParams.Add("PropoCons", "Y")
            Else
                dic.Add("PropoCons", New Dictionary(Of String, String) From {{m_data.Rows(0)("PropoCons").ToString, "N"}})
                dicParams.Add("PropoCons", "N")
            End If
        End If
        '----------------------------------
        If dicParams.Count > 0 Then
            ' All changed columns go out in one Update call, limited to the row whose PKClient
            ' equals m_PKPersonne, so a partial change touches only those columns.
            G_DBConnection.Update("Clients", dicParams, "PKClient = " & CStr(m_PKPersonne), False)
            ' The log is written only after the update call returns. If Update throws, nothing is
            ' logged, and the e-mail and number saves below are skipped.
            Log(m_user.ID, LogNameSpace.cLogType.EditClient, FicheClient, Nothing, dic)
        End If
        ' This runs even when no client column changed, so edits made only in the e-mail list are
        ' still saved.
        If FKClient = 0 Then
            ucEmailClient.SaveEmails()
        Else
            ' With a non-zero FKClient, the e-mails are added under that client instead of being
            ' saved in place.
            ucEmailClient.AddAllEmails(FKClient)
        End If
        ' Numbers are saved the same way whatever FKClient is, and this is the last step of the
        ' method.
        ucpcNumber.SaveNumbers()
    End Sub


End Class
