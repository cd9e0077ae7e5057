Imports Libs.Compagnie.Commun
Imports Libs.cDownload
Imports ExcelLibrary.SpreadSheet
Imports BelmeRen
Imports System.Data.SqlClient


Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Applies each insurer's corrections in place on the transaction lines, keyed on the 1MHG
    ''' sender (MSADD) and receiver (MSADD_1). The regions run in order, and later ones see the
    ''' values written by earlier ones.
    ''' </summary>
    Public Sub AjustementAssureur(ByRef trans As cDownload)
        Dim e1MHG As cDownload.ld_1MHG = trans.Get_1MHG()
        Dim e2TRG As cDownload.ld_2TRG = trans.Get_2TRG()
        Dim e5BPI As cDownload.ld_5BPI = trans.Get_5BPI()
        Dim e5BIS As cDownload.ld_5BIS = trans.Get_5BIS()
        Dim e9BIS As cDownload.ld_9BIS = trans.Get_9BIS()

#Region "Ajustement IBM519ECMU01"

        ' Only for this sender and receiver pair. An RII with zero current premium on LOBRC P
        ' takes its full-term premium as current premium, and only when logConfig enables CPREM
        ' for that line of business and purpose.
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM519ECMU01" And e1MHG.MSADD_1.Value.Trim.ToUpper = "IBM450MAURIC" Then

            'Entete
            If logConfig("M5BPI", "CPREM", trans.Get_2TRG.LOBRC.ValueAPC, trans.Get_2TRG.CBPUR.Value.Trim.ToUpper) = "True" Then
                'CHANGE LE GROUPE LOTUS - LA PRIME COURANTE EST DEPLACE DANS LA PLEINE TERME

                '2018-06-27
                'Il semble que pour le rubis en individuel  RII  seulement que le changement échoué. Il y a des cas avec le motif  PCH  et « le montant de la prime » total 0 , donc il ne faut pas le changer
                If e5BPI.CPREM(0) = 0 And trans.Get_2TRG.LOBRC.ValueAPC = "P" And trans.Get_2TRG.CBPUR.Value.Trim.ToUpper = "RII" Then
                    ' The write goes through the entry stored in lstTrans at the 5BPI index.
                    Dim cloneTrans As cDownload.ld_5BPI = trans.lstTrans.Item(trans.Get_5BPI_Index)
                    cloneTrans.CPREM.CSIOValue = e5BPI.FPREM.CSIOValue
                End If
            End If


        End If
#End Region

#Region "Ajustement IBM519ECMU01 IBM450BEANCH"

        ' Same premium move as the Mauricie pair, but logConfig is always queried with line of
        ' business P and LOBRC is not tested.
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM519ECMU01" And e1MHG.MSADD_1.Value.Trim.ToUpper = "IBM450BEANCH" Then

            'Entete
            If logConfig("M5BPI", "CPREM", "P", trans.Get_2TRG.CBPUR.Value.Trim.ToUpper) = "True" Then
                'CHANGE LE GROUPE LOTUS - LA PRIME COURANTE EST DEPLACE DANS LA PLEINE TERME
                '2018-06-27
                'Il semble que pour le rubis en individuel  RII  seulement que le changement échoué. Il y a des cas avec le motif  PCH  et « le montant de la prime » total 0 , donc il ne faut pas le changer
                If e5BPI.CPREM(0) = 0 And trans.Get_2TRG.CBPUR.Value.Trim.ToUpper = "RII" Then
                    Dim cloneTrans As cDownload.ld_5BPI = trans.lstTrans.Item(trans.Get_5BPI_Index)
                    cloneTrans.CPREM.CSIOValue = e5BPI.FPREM.CSIOValue
                End If
            End If


        End If
#End Region

#Region "Promutuel 4094 - 4180"
        'Promutuel est synthétique. Le walink détermine s'il s'agit d'un RSA. On doit forcer le changement des RSA en NBS et déplacer la prime de 5BPI/FPREM à CPREM (comme un NBS)
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM418PROMUT" And e1MHG.MSADD_1.Value.Trim.ToUpper = "IBM418ASSU71" And trans.PkDownload >= 4094 And trans.PkDownload <= 4180 Then
            ' Only downloads 4094 to 4180 are affected. SYN is rewritten to NBS on both CBPUR and
            ' TRFNC, and full-term premiums are copied to current on the 5BPI and on each 6SAC
            ' that has FPREM data. 6SAC lines without FPREM keep their CPREM.
            If trans.Get_2TRG.CBPUR.Value.Trim.ToUpper = "SYN" Then
                trans.Get_2TRG.CBPUR.Value = "NBS"
                trans.Get_2TRG.TRFNC.Value = "NBS"
                trans.Get_5BPI.CPREM.Value = trans.Get_5BPI.FPREM.Value
                For Each ligne As LigneDownload In trans.lstTrans
                    If ligne.Entete.GroupDesignator = "6SAC" Then
                        Dim l6SAC As ld_6SAC = ligne
                        If l6SAC.FPREM.AvecData Then
                            l6SAC.CPREM.Value = l6SAC.FPREM.Value
                        End If
                    End If
                Next
            End If
        End If
#End Region

#Region "Promutuel reorganisation des DP"
        If isPromutuel(e1MHG.MSADD.Value.Trim.ToUpper) Then
            ' 6SAD lines are keyed on the value read from SAD01 at Iteration + 100. If that key is
            ' already taken, Iteration + 100 itself is used as the key. Add throws on a key that
            ' is still a duplicate after that.
            Dim dic_6SAD As New SortedDictionary(Of Integer, ld_6SAD)
            For Each ligne As LigneDownload In trans.lstTrans
                If ligne.Entete.GroupDesignator = "6SAD" Then
                    '2019-02-28 La contrevenante peu être aussi le conducteur principal
                    If dic_6SAD.ContainsKey(CType(ligne, ld_6SAD).SAD01.ValueSinon(CType(ligne, ld_6SAD).SousEntete.Iteration + 100)) Then
                        dic_6SAD.Add(CType(ligne, ld_6SAD).SousEntete.Iteration + 100, ligne)
                    Else
                        dic_6SAD.Add(CType(ligne, ld_6SAD).SAD01.ValueSinon(CType(ligne, ld_6SAD).SousEntete.Iteration + 100), ligne)
                    End If
                End If
            Next
            ' Every collected 6SAD is removed and then re-added in ascending key order. The 6SAD
            ' lines therefore end up at the end of lstTrans, sorted, after all other lines.
            For Each key As KeyValuePair(Of Integer, ld_6SAD) In dic_6SAD
                trans.lstTrans.Remove(key.Value)
            Next
            For Each ligneSad As ld_6SAD In dic_6SAD.Values
                trans.lstTrans.Add(ligneSad)
            Next

        End If
#End Region

#Region "Ajustement IBM514JEVCOQ"
        'Changement de NBS en RWL quand la prime est de B1 et qu'il s'agit d'une duplication des véhicules (5PPH)
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM514JEVCOQ" And e2TRG.CBPUR.Value.Trim.ToUpper = "NBS" Then
            ' Substring(0, 2) needs at least two characters in the CSIO effective date, otherwise
            ' it throws. The same holds for the 5PPH policy number below.
            If e5BPI.EFFDT.CSIOValue.Substring(0, 2) = "B1" Then

                'Verifie la precence de la ligne 5PPH :
                Dim l5PPH As ld_5PPH = trans.Get_5PPH
                If Not IsNothing(l5PPH) Then
                    If l5PPH.POLNO.Value.Trim.ToUpper <> e5BPI.POLNO.Value.Trim.ToUpper Then
                        'Si le 5PPH pointe vers un autre contrat
                        If "MQ,VQ,SQ".Contains(l5PPH.POLNO.CSIOValue.Substring(0, 2)) Then
                            'Si le pointage se fait vers un contrat qui debute par MQ, VQ ou SQ. Il s'agit donc d'une duplication de vehicules
                            CType(trans.lstTrans.Item(trans.Get_2TRG_Index), ld_2TRG).CBPUR.CSIOValue = "RWL"
                            trans.AjoutWarning = "Ajustement Jevco (NBS->RWL)"
                        End If
                    End If
                End If
            End If
        End If
#End Region

#Region "Ajustement IBM905ECHELD"
        ' Both ECHELD variants are rewritten to the ECHELO sender code.
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM905ECHELD" Or e1MHG.MSADD.Value.Trim.ToUpper = "IBM905ECHELD1" Then
            trans.Get_1MHG.MSADD.CSIOValue = "IBM905ECHELO"
        End If
#End Region

#Region "Ajustement IBM418UCUAT"
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM418UCUAT" Then
            trans.Get_1MHG.MSADD.CSIOValue = "IBM418UCCA"
        End If
#End Region

#Region "Ajustement IBM905ECHELO (5CHG)"
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM905ECHELO" Or e1MHG.MSADD.Value.Trim.ToUpper = "IBM905ECHELB" Then

            ' TX and IN charge lines are collected first and removed after the loop, so lstTrans
            ' isn't changed while it is being enumerated.
            Dim lstLigneChargeTx As New List(Of LigneDownload)
            For Each l5CHG As LigneDownload In trans.lstTrans
                If l5CHG.Entete.GroupDesignator = "5CHG" Then
                    'On elimine charge n'AYANT PAS POUR CHARGE a TX
                    'A l'exception des IN qui sont a enlever telque XX 02 M00

                    If CType(l5CHG, ld_5CHG).CHGCD.Value.ToUpper = "TX" Then
                        lstLigneChargeTx.Add(l5CHG)
                        'Determination de la 5BPI/NTAMT cette derniere pourrait exister.
                        'Mais pas dans les DLF..
                        If trans.Get_5BPI.NTAMT(0.0) = 0 Then
                            If trans.Get_2TRG.LOBRC.ValueAPC = "A" Then
                                ' The non-taxable base is derived from the TX charge at a 9% rate:
                                ' CPREM 1000 with a TX amount of 45 gives 45 / 0.09 = 500, so
                                ' NTAMT = 1000 - 500 = 500. This only runs while NTAMT is empty or
                                ' zero, so only the first TX line sets it. A LOBRC other than A or
                                ' P leaves NTAMT as is.
                                trans.Get_5BPI.NTAMT.Value = trans.Get_5BPI.CPREM.Value - (CType(l5CHG, ld_5CHG).AMNT(0.0) / 0.09)
                            ElseIf trans.Get_2TRG.LOBRC.ValueAPC = "P" Then
                                trans.Get_5BPI.NTAMT.Value = trans.Get_5BPI.CPREM.Value - (CType(l5CHG, ld_5CHG).AMNT(0.0) / 0.09)
                            End If

                        End If
                    End If
                    If CType(l5CHG, ld_5CHG).CHGCD.Value.ToUpper = "IN" Then
                        lstLigneChargeTx.Add(l5CHG)
                    End If
                End If
            Next
            For Each ligneCharge As LigneDownload In lstLigneChargeTx
                trans.lstTrans.Remove(ligneCharge)
                trans.AjoutWarning = "Ajustement Echelon (5CHG,RNI)"
            Next
            lstLigneChargeTx.Clear()
            lstLigneChargeTx = Nothing

            'IBM905ECHELO : (5CHG,MED) cette charge n'est pas taxable
            'Determine si cette charge est presente.
            If Not trans.Get_5BPI.NTAMT.AvecData Then
                Dim avecMed As Boolean = False
                For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                    For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                        If l6SAC.AUCOV.ValueSans.ToString.Trim.ToUpper = "MED" Then
                            avecMed = True
                            Dim montantMed As Double = l6SAC.FPREM(0.0)
                            If trans.Get_5BPI.NTAMT.AvecData Then
                                trans.Get_5BPI.NTAMT.Value += montantMed
                            Else
                                trans.Get_5BPI.NTAMT.Value = montantMed
                            End If
                        End If
                    Next
                Next
                If avecMed Then
                    trans.AjoutWarning = "Ajustement non taxable Echelon MED"
                End If
            End If


            'ancienement:
            ' Ajustement Pour IBM905Echelon si tel charge : (AUCOV = 34) Et si Prime > 0  Alors A 5BPI NTAMT = AMNT
            'cette charge n'est pas taxable
            'Faq ID: 290...cette ligne va être traitée par notre processus de base

            'XX 34 MOTIF D’ÉCHÉANCE BCE ou SRV 23   Obtenir la liste des sous-«rubrique» contenant le code d’erreur:.

            'XX 23 09/12/2015 ECH 62.40
            'XX 34 09/12/2015 ECH 
            'S17 E0 . XX 18 Si la colonne NF contient X , on ne met aucune prime sur la ligne affaire, si cette colonne contient un montant de prime, 
            'on met le montant ce la prime dans la colonne NP .XX 34 09/12/2015 ECH 62.40
            'Également  ,   les lignes XX 06 , XX 13 et XX 34 sont non taxables - CODE 015 .

            '20160411: Ajout de la condition pour le -78-PEREE deja implanté. La procedure détermine des primes valide sur le AUCOV = 34 alors qu'elles ne le sont pas
            If trans.Get_5BPI.POLNO.ValueSans.Trim.ToUpper.StartsWith("X") AndAlso trans.Get_5BPI.CPREM(0) <> 0 Then
                'dualite de pole peer a corriger. -78-PEREE/-33-CREA
                If Not trans.Get_5BPI.NTAMT.AvecData Then
                    ' Only for policy numbers starting with X, with a non-zero current premium and
                    ' no NTAMT yet. The current premiums of all AUCOV 34 coverages are summed into
                    ' NTAMT.
                    Dim avec34 As Boolean = False
                    For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                        For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                            If l6SAC.AUCOV.ValueSans.ToString.Trim.ToUpper = "34" Then
                                avec34 = True
                                Dim montantAucov34 As Double = l6SAC.CPREM(0.0)
                                If trans.Get_5BPI.NTAMT.AvecData Then
                                    trans.Get_5BPI.NTAMT.Value += montantAucov34
                                Else
                                    trans.Get_5BPI.NTAMT.Value = montantAucov34
                                End If
                            End If
                        Next
                    Next
                    If avec34 Then
                        trans.AjoutWarning = "Ajustement non taxable Echelon faq 34"
                    End If
                End If
            End If


            'IBM905ECHELO : Mettre la charge (G,B,AB) Accident benefits insurance du AUCOV=23 et AUCOV=29 NON Taxable (cout par feuille 15iBM .doc)
            '20160411: Ajout de la condition pour le -78-PEREE deja implanté. La procedure détermine des primes valide sur les AUCOV = 23 alors qu'elles ne le sont pas
            If trans.Get_5BPI.POLNO.ValueSans.Trim.ToUpper.StartsWith("X") AndAlso trans.Get_5BPI.CPREM(0) <> 0 AndAlso trans.Get_5BPI.NTAMT(0) = 0 Then
                ' Unlike the blocks above, this match is made on the DESC text, case-insensitive,
                ' not on AUCOV. The guard NTAMT(0) = 0 also lets it run when NTAMT is present but
                ' zero.
                Dim avecUnAucov29ou23 As Boolean = False
                For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                    For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                        If l6SAC.DESC.ValueSans.ToString.Trim.ToUpper = "Accident benefits insurance".ToUpper Then
                            avecUnAucov29ou23 = True
                            Dim montantAucov29ou23 As Double = l6SAC.CPREM(0.0)
                            If trans.Get_5BPI.NTAMT.AvecData Then
                                trans.Get_5BPI.NTAMT.Value += montantAucov29ou23
                            Else
                                trans.Get_5BPI.NTAMT.Value = montantAucov29ou23
                            End If
                        End If
                    Next
                Next
                If avecUnAucov29ou23 Then
                    trans.AjoutWarning = "Ajustement non taxable Echelon (Accident benefits insurance)"
                End If
            End If


            '' IBM905ECHELO : si XX02 RWX initial : avec motif PCH et RII => changer en XLN (dans 3%b et dans le document d'ajustement dans DPrime0_DLF
            'DPrime0_DLF
            If trans.Get_2TRG.CBPUR.ValueSans.Trim.ToUpper = "RWX" Then
                ' For Echelon, RWX is always changed to XLN.
                trans.Get_2TRG.CBPUR.Value = "XLN"
            End If

            'Cas rare avec motif NB  retour avec prime 0 
            '5BPI/CPREM=0=>5BPI/NTAMT=0.
            If trans.Get_5BPI.CPREM(0) = 0 Then
                ' A zero current premium forces NTAMT to 0 and overrides every amount summed above
                ' in this region, so this step must stay last in the Echelon block.
                trans.Get_5BPI.NTAMT.Value = 0
            End If

        End If
#End Region

#Region "Ajustement IBM519ECMU01 Missisquoi"
        'IBM519ECMU01 si les sous-ligne 6SAC ont seulemnt le champs FPREM de rempli (et pas CPREM) il faut les placer dans le champs CPREM si motif IBM différent de PCH
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM519ECMU01" Then
            ' Any purpose other than PCH logs the warning, even when no CPREM turns out to be
            ' empty.
            If trans.Get_2TRG.CBPUR.Value.Trim.ToUpper <> "PCH" Then

                trans.AjoutWarning = "Ajustement Missisquoi"

                ' A CSIO value made only of "?" and spaces counts as empty and takes the full-term
                ' premium.
                If e5BPI.CPREM.CSIOValue.Replace("?", "").Trim = "" Then
                    CType(trans.lstTrans.Item(trans.Get_5BPI_Index), ld_5BPI).CPREM.CSIOValue = e5BPI.FPREM.CSIOValue
                End If

                ' An index loop is used here because only the items are changed, not the list.
                For idx As Integer = 0 To trans.lstTrans.Count - 1
                    If trans.lstTrans.Item(idx).Entete.GroupDesignator = "6SAC" Then

                        If CType(trans.lstTrans.Item(idx), ld_6SAC).CPREM.CSIOValue.Replace("?", "").Trim = "" Then
                            CType(trans.lstTrans.Item(idx), ld_6SAC).CPREM.CSIOValue = CType(trans.lstTrans.Item(idx), ld_6SAC).FPREM.CSIOValue
                        End If
                    End If

                Next
            End If
        End If
#End Region

#Region "Ajustement RII Pafco à l'année au mois"
        'Pafco toujours au plein terme au lieu de courrant
        'IBM905PEMB05												
        'IBM905PAFC10												
        If e5BPI.CPREM(0) = 0 And trans.Get_2TRG.CBPUR.Value.Trim.ToUpper = "RII" And (e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PEMB05" Or e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PAFC10") Then
            ' The query is not limited to this transaction. Any DownloadConfig row for either
            ' Pafco code with a non-zero FullCommeNet enables the full-term copy. A null or absent
            ' result falls back to 0.
            If CInt(G_DBConnection.GetDataScalar("SELECT MAX(FullCommeNet) FROM DownloadConfig AS DC " &
                                                   "   JOIN CieDetails AS CD ON DC.`FKCieDetail`=CD.`PKCieDetail` " &
                                                   "	JOIN Cies AS C ON CD.`FKCie` = C.`PKCie` " &
                                                   "WHERE C.`CodeIBM` LIKE '%IBM905PEMB05%' OR C.`CodeIBM` LIKE '%IBM905PAFC10%';", 0)) <> 0 Then

                ' The flag is always set to True once the copy is made, so the warning is always
                ' logged with it.
                Dim bAucunAjustement As Boolean = False

                Dim lig5BPI As ld_5BPI
                lig5BPI = trans.Get_5BPI
                lig5BPI.CPREM.CSIOValue = lig5BPI.FPREM.CSIOValue
                bAucunAjustement = True
                lig5BPI = Nothing

                If bAucunAjustement Then trans.AjoutWarning = "Ajustement RII Pafco plein terme au lieu de courrant"

            End If

        End If
#End Region

#Region "Pafco selon FAQ"

        'Pafco selon FAQ - 
        If Not trans.Get_5BPI.CPREM(0.0) = 0 Then
            ' For PCH only, AUCOV 34 amounts become non-taxable. CPREM is used when present,
            ' otherwise FPREM.
            If e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PEMB05" Or e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PAFC10" Then

                'FAQ AUCOV = 34 non taxable
                If trans.Get_2TRG.CBPUR.Value.ToUpper = "PCH" Then
                    'Verifie que le bloc taxable n'est pas deja present
                    If Not trans.Get_5BPI.NTAMT.AvecData Then
                        Dim avec34 As Boolean = False
                        For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                            For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                                If l6SAC.AUCOV.ValueSans.ToString.Trim.ToUpper = "34" Then
                                    avec34 = True
                                    Dim montantAucov34 As Double
                                    'Si le bloc CPREM est vide alors on utilise le montant de la FPREM
                                    If l6SAC.CPREM.AvecData Then
                                        montantAucov34 = l6SAC.CPREM(0.0)
                                    Else
                                        montantAucov34 = l6SAC.FPREM(0.0)
                                    End If
                                    If trans.Get_5BPI.NTAMT.AvecData Then
                                        trans.Get_5BPI.NTAMT.Value += montantAucov34
                                    Else
                                        trans.Get_5BPI.NTAMT.Value = montantAucov34
                                    End If
                                End If
                            Next
                        Next
                        If avec34 Then
                            trans.AjoutWarning = "Ajustement non taxable Pafco selon FAQ"
                        End If
                    End If
                End If

            End If
        End If
#End Region

#Region "Ajustement Taxe pour Pafco - Omnium pour Taxe"

        'Pafco L'omnium du pafco comprend les taxe elle est donc non taxable
        If e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PEMB05" Or e1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PAFC10" Then
            'Verifie que le bloc taxable n'est pas deja present
            '20171006
            If Not trans.Get_5BPI.CPREM(0.0) = 0 Then
                ' The FAQ block above fills NTAMT whenever it finds an AUCOV 34 line, so AB
                ' amounts are only summed when no such line set NTAMT first. CPREM is used when
                ' present, otherwise FPREM.
                If Not trans.Get_5BPI.NTAMT.AvecData Then
                    Dim avecAB As Boolean = False
                    For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                        For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                            If l6SAC.AUCOV.ValueSans.ToString.Trim.ToUpper = "AB" Then
                                avecAB = True
                                Dim montantAucovAB As Double
                                'Si le bloc CPREM est vide alors on utilise le montant de la FPREM
                                If l6SAC.CPREM.AvecData Then
                                    montantAucovAB = l6SAC.CPREM(0.0)
                                Else
                                    montantAucovAB = l6SAC.FPREM(0.0)
                                End If
                                If trans.Get_5BPI.NTAMT.AvecData Then
                                    trans.Get_5BPI.NTAMT.Value += montantAucovAB
                                Else
                                    trans.Get_5BPI.NTAMT.Value = montantAucovAB
                                End If
                            End If
                        Next
                    Next
                    If avecAB Then
                        trans.AjoutWarning = "Ajustement non taxable Pafco"
                    End If
                End If
            End If
        End If

#End Region

#Region "Modification prime avenant Pafco pour correction"
        'Dans le cas de Pafco, le mandataire IBM514ABATHM, ajuste la prime a CPREM
        'au lieu de FPREM. Si tel modification est apporter, il s'agit de l'avenant peux etre la
        'premiere ligne d'avenant. On force FPREM = CPREM avec un avertissement dans le journal
        'Constaté le 18-06-2014.

        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM905PEMB05" And e1MHG.MSADD_1.Value.ToUpper = "IBM514ABATHM" Then
            Dim dernierMontant As Double
            Dim bAvenantCorrige As Boolean = False
            For Each l6SAV As ld_6SAV In trans.Get_6SAVs
                For Each l6SAC As ld_6SAC In trans.Get_6SACs_EnfantDe(l6SAV)
                    'cas rare ou le montant est dans la FPREM. On ne touche à rien.
                    If l6SAC.CPREM.AvecData Then
                        'Problemes avec les notes de debit. Ajustement non apporté.
                        dernierMontant = l6SAC.CPREM.Value - l6SAC.FPREM(0.0)
                        bAvenantCorrige = True
                    End If
                Next
            Next
            If bAvenantCorrige Then trans.AjoutWarning = "Ajustement Prime avenant Pafco "
        End If

#End Region


#Region "Correction Seoncene"
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM514SOCNAT" Then


            'Si CBPUR = DCEDT et il y a seulement la couverture PS avec une prime,
            'et pas de prime total dans la 5BPI
            ' il faut le  inscrire la prime total ,on on va eliminer le problème de calcul sur le taxable
            If Not trans.Get_5BPI.NTAMT.AvecData Then
                ' The first PS coverage initialises NTAMT to 0 so that the += has a base. Each PS
                ' current premium is then added in turn.
                For Each ld6SAC As LigneDownload In trans.lstTrans
                    If ld6SAC.Entete.GroupDesignator = "6SAC" Then
                        If CType(ld6SAC, ld_6SAC).AUCOV.Value.Trim.ToUpper = "PS" Then

                            If Not trans.Get_5BPI.NTAMT.AvecData Then
                                trans.Get_5BPI.NTAMT.Value = 0
                            End If
                            trans.Get_5BPI.NTAMT.Value += CType(ld6SAC, ld_6SAC).CPREM(0.0)
                        End If
                    End If
                Next
            End If


            '$10 charge ELE par police
            Dim lst5CHG_XX21 As New List(Of ld_5CHG)
            ' The total is a Double, so the cents of each amount are kept in the running sum.
            ' For example, 10 + 0.4 gives 10.4.
            Dim Total_5CHG_XX21 As Double = 0
            For Each l5CHG As ld_5CHG In trans.Get_5CHGs(False)
                Total_5CHG_XX21 += l5CHG.AMNT(0.0)
            Next
            ' If the 5CHG amounts don't add up to the 5BPI current premium, every 5CHG line is
            ' removed. For example, CPREM 250 with one 10.00 charge removes it, while CPREM 10
            ' with one 10.00 charge keeps it.
            If Math.Round(Total_5CHG_XX21, 2) <> Math.Round(CType(e5BPI, ld_5BPI).CPREM(0.0), 2) Then
                For Each l5CHG As ld_5CHG In trans.Get_5CHGs(False)
                    lst5CHG_XX21.Add(l5CHG)
                Next
            End If

            'Suppression des entrées Ligne XX 21
            'cet avenant dupliquait la prime
            For Each ligne As ld_5CHG In lst5CHG_XX21
                trans.lstTrans.Remove(ligne)
                trans.AjoutWarning = "Ajustement Optimum (5CHG $ erroné)"
            Next

            lst5CHG_XX21.Clear()
            lst5CHG_XX21 = Nothing

            'Si seulement la ligne 5CHG sans no Seq. 

            For Each l5CHG As ld_5CHG In trans.Get_5CHGs(True)
                ' 5CHG lines without an effective date take the 2TRG one, and those without an
                ' amount get 0.
                If Not l5CHG.EFFDT.AvecData Then
                    l5CHG.EFFDT.CSIOValue = e2TRG.EFFDT.CSIOValue
                End If
                If Not l5CHG.AMNT.AvecData Then
                    l5CHG.AMNT.Value = 0
                End If
            Next

        End If

#End Region

#Region "Ajustement RSA"
        'Un certain nombre d'assureur ne livre pas l'information sur le motif
        'au niveau des 2TRG Pour l'optimum, on met RII pour tous les RSA.
        '20140521
        'Ajout d'une verification avec le SQL downloads
        If e1MHG.MSADD.Value.Trim.ToUpper = "IBM418UCCA" And e1MHG.MSADD_1.Value.Trim.ToUpper = "IBM418ADA001" Then
            If e2TRG.CBPUR.Value.Trim.ToUpper = "PCH" Then
                '20191202
                'Ajustement supplementaire pour voir si c'est une renouvellment ou une modif d'avenant.
                'Le probleme est le meme. Il faut seulement le faire dans H418A001
                'Pour la modif d'avenant on voit l'element dans la 5BPI.
                'Pour le réemission, c'est le FPREM qui est maj
                'Pour l'instant, pas d'autre trouvaille. 2 Ajustement
                Dim bAjust As Boolean = False
                ' CPREM is either below or above zero, so at most one of the two lookups runs. A
                ' zero premium skips both.
                If bAjust = False AndAlso trans.Get_5BPI.CPREM(0.0) < 0 Then
                    'Donc le PCH est un RII.
                    Dim MontantSourceRenou As Double = G_DBConnection.GetDataScalar("SELECT MontantTrans FROM Downloads WHERE PKDownload = " _
                                                                                        & trans.PkDownload + 1 & " AND UCASE(NoPolice)='" & EchapperTexteSql(CType(trans.Get_5BPI, ld_5BPI).POLNO.ValueSans.Trim.ToUpper) & "' AND AddrOrigin = '" _
                                                                                        & EchapperTexteSql(e1MHG.MSADD.Value.Trim.ToUpper) & "' AND AddrDestination='" _
                                                                                        & EchapperTexteSql(e1MHG.MSADD_1.Value.Trim.ToUpper) & "' AND Cycle='PCH';", 0)
                    If MontantSourceRenou > 0 Then
                        bAjust = True
                        e2TRG.CBPUR.CSIOValue = "RII"
                        trans.AjoutWarning = "Ajustement RSA (réémission de renou crédit)"
                    End If
                End If
                If bAjust = False AndAlso trans.Get_5BPI.CPREM(0.0) > 0 Then
                    'Donc le PCH est un RII.
                    Dim MontantSourceRenou As Double = G_DBConnection.GetDataScalar("SELECT MontantTrans FROM Downloads WHERE PKDownload = " _
                                                                                        & trans.PkDownload - 1 & " AND UCASE(NoPolice)='" & EchapperTexteSql(CType(trans.Get_5BPI, ld_5BPI).POLNO.ValueSans.Trim.ToUpper) & "' AND AddrOrigin = '" _
                                                                                        & EchapperTexteSql(e1MHG.MSADD.Value.Trim.ToUpper) & "' AND AddrDestination='" _
                                                                                        & EchapperTexteSql(e1MHG.MSADD_1.Value.Trim.ToUpper) & "' AND Cycle='PCH';", 0)
                    If MontantSourceRenou < 0 Then
                        bAjust = True
                        e2TRG.CBPUR.CSIOValue = "RII"
                        trans.AjoutWarning = "Ajustement RSA (réémission de renou débit)"
                    End If
                End If

            End If
        End If

#End Region


    End Sub

End Module
End Namespace
