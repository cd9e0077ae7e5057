Partial Public Class cFusion

#Region "MAirValmeno"
    ' "FusionValmenoHabitationFlottante"

    Private Shared Sub GetFusionHabiFlottante(FKFicheClient As Integer, NoPolice As Integer, EmpNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String))
        ' Fills the floating-home markers 1 to 19. Each number matches one coverage-code filter.
        ' For each group it adds Y/N checkboxes, the summed guarantee, deductible and premium, two
        ' premium subtotals and a readable list.
        Dim sSQLRead As String

        ' EmpNo is pasted inside IN (...), so it must be a comma-separated list of location
        ' numbers. The IFNULLs turn missing amounts into 0 before the sums are computed.
        sSQLRead = "SELECT `Code`, IFNULL(GarantieTotale,0) AS GarantieTotale, IFNULL(Franchise,0) AS Franchise, IFNULL(Prime,0) AS Prime FROM `HabiFlottantes`
 WHERE Actif='O'
  AND `FKFicheClient` = " & FKFicheClient & "
  AND `NoPolice` = " & NoPolice & "
  AND `NoEmplacement` IN (" & EmpNo & ")
  AND `DlSequence`=" & DlSequence
        Dim dt_flottante As DataTable = mEvroren.G_DBConnection.GetDataTable(sSQLRead, False)
        Dim I As Integer
        Dim TotPrime As Decimal = 0
        Dim TotPrime2 As Decimal = 0
        Dim TotGar As Decimal
        Dim FlotList As String = ""
        Dim aFiltre As New List(Of String)
        ' Enum.Parse throws if CodeLang is not a member name of e_LangueCode. The resulting number
        ' is the second index into g_valFlotTitre.
        Dim idLangue As Integer = [Enum].Parse(GetType(e_LangueCode), CodeLang)

        ' Position in aFiltre is the marker number minus one. Entry 0 feeds @FlotY1@ and the other
        ' markers ending in 1. Entry 7 matches only rows whose Code is the empty string.
        aFiltre.Add("Code = 'JL'") '	0	Jour Ouv
        aFiltre.Add("Code = 'FR'") '	1	Frigidaire
        aFiltre.Add("Code = 'SV'") '	2	Cuisinière	
        aFiltre.Add("Code = 'CN'") '	3	Congélateur
        aFiltre.Add("Code = 'ST'") '	4	Ventilateur Central
        aFiltre.Add("Code IN ('SD','RA')") '5	Air significatif Ampleur Defli
        aFiltre.Add("Code IN ('FA','FC','FH')") '6	Fuite accidentelle
        aFiltre.Add("Code = ''") '		7	Empty
        aFiltre.Add("Code = 'GS'") '		8	Gicler Sprinkleur	
        aFiltre.Add("Code IN ('CM','CC')") '9	Contents 
        aFiltre.Add("Code IN ('RT','EL','PG','CP')") '	10	Contour
        aFiltre.Add("Code IN ('PC','LC','PS','PM')") '	11	Plate
        aFiltre.Add("Code IN ('MI','MC')") '	12	Miroir 	
        aFiltre.Add("Code IN ('HU','GE','SC','SK','MS','TH','RE','SE','TK','CE','FE','SB')") '13	Generateur
        aFiltre.Add("Code IN ('BY')") '	14	Bijoux 	
        aFiltre.Add("Code = 'FI'") '	15	Fine Art 	
        aFiltre.Add("Code IN ('PP','PE','TF','CS')") '16	Ordi - Portables
        aFiltre.Add("Code = 'HF'") '	17	Herbe - Fourrure
        'Gadgets
        Dim Garanties As New List(Of String)
        ' Each code is already wrapped in single quotes so that Join can build a valid SQL IN list
        ' for the last filter.
        Garanties.Add("'AN'") 'UX (Annonce en tenant lieu) - Gadgets Sub code
        Garanties.Add("'OT'") 'UX (autres articles) - Gadgets Sub code
        Garanties.Add("'TB'") 'UX (Batterie) - Gadgets Sub code
        Garanties.Add("'MP'") 'UX (Meubles permanents ) - Gadgets Sub code
        Garanties.Add("'WE'") 'UX (Hab.)Ajout Morphic
        Garanties.Add("'OC'") 'Ext. Incendie et 30 Autres Perils
        Garanties.Add("'VM'") 'Vol Marqué
        Garanties.Add("'BS'") 'Bris et souillure accidentelle
        Garanties.Add("'CQ'") 'Changement Qualité Eau
        Garanties.Add("'FO'") 'Feu et Ouragan
        Garanties.Add("'PH'") 'Risque Privilégié
        Garanties.Add("'EC'") 'Effraction Conspicué
        Garanties.Add("'WC'") 'Ext. Incendie et Feu Conspicu
        Garanties.Add("'ED'") 'Effondrement Doline
        Garanties.Add("'GN'") 'Gel - Neige
        Garanties.Add("'LE'") 'Livre d'Espèces
        Garanties.Add("'SI'") 'Bris Serrure sans effraction
        Garanties.Add("'CL'") 'Chute de Lambris
        Garanties.Add("'BK'") 'Vol à la Banque
        Garanties.Add("'PL'") 'Vol Livre - Collection
        Garanties.Add("'GR'") 'Garages
        Garanties.Add("'DPM'") 'Dommages Panne Machine à laver
        Garanties.Add("'AV'") 'Accumulation de la valeur automatique
        Garanties.Add("'C1'") 'Couvert ajout 10%
        Garanties.Add("'TS'") 'Terrorisme Semalaine
        Garanties.Add("'CB'") 'Chèque Bancaire
        Garanties.Add("'HA'") 'Honoraires Avocat
        Garanties.Add("'PR'") 'Perte de Revenus
        Garanties.Add("'CK'") 'Compte Chambre Froide? RIG
        Garanties.Add("'LT'") 'Lahar - Tsunami
        Garanties.Add("'MT'") 'Monnaie
        Garanties.Add("'MA'") 'Matériau
        Garanties.Add("'HR'") 'Hors Résidence
        Garanties.Add("'GC'") 'Garantie Cyber
        Garanties.Add("'CO'") 'Crypto-Monnaie

        ' This is the nineteenth filter, so it feeds the markers numbered 19.
        aFiltre.Add("Code IN (" & Join(Garanties.ToArray(), ",") & ")") '18	Gadgets

        ' The bound 19 equals the number of filters in aFiltre, so aFiltre(I - 1) never goes out
        ' of range.
        For I = 1 To 19
            ' RowFilter is used only to test whether any row matches. Each Compute call applies
            ' its own filter expression to the whole table.
            dt_flottante.DefaultView.RowFilter = aFiltre(I - 1)
            If dt_flottante.DefaultView.Count > 0 Then
                ' EvrorenCDec converts the sum object returned by Compute into a Decimal.
                TotGar = EvrorenCDec(dt_flottante.Compute("Sum(GarantieTotale)", aFiltre(I - 1)))
                FusionedData.Add("@FlotY" & I & "@", "X")
                FusionedData.Add("@FlotN" & I & "@", "")
                ' Amounts use the custom format "# ### ##0.00 $": two decimals, literal spaces
                ' between digit groups and a trailing " $".
                FusionedData.Add("@FlotGar" & I & "@", TotGar.ToString("# ### ##0.00 $"))
                Dim Franchise As Decimal = 0
                ' Rows with a null or zero deductible are left out of the sum. If Compute returns
                ' DBNull, ToString gives "", TryParse fails and Franchise stays 0.
                Decimal.TryParse(dt_flottante.Compute("Sum(Franchise)", aFiltre(I - 1) & " AND Franchise IS NOT NULL AND Franchise <> '0'").ToString(), Franchise)
                FusionedData.Add("@FlotFranchise" & I & "@", Franchise.ToString("# ### ##0.00 $"))
                Dim Prime As Decimal = 0
                Decimal.TryParse(dt_flottante.Compute("Sum(Prime)", aFiltre(I - 1)).ToString(), Prime)
                FusionedData.Add("@FlotPrime" & I & "@", Prime.ToString("# ### ##0.00 $"))
                ' The premiums of markers 1 to 9 add up to @FlotTotPrime1@ and those of 10 to 19
                ' to @FlotTotPrime2@. A premium in filter 9 counts in the first total, and one in
                ' filter 10 counts in the second.
                If I < 10 Then
                    TotPrime += EvrorenCDec(dt_flottante.Compute("Sum(Prime)", aFiltre(I - 1)))
                Else
                    TotPrime2 += EvrorenCDec(dt_flottante.Compute("Sum(Prime)", aFiltre(I - 1)))
                End If
                If FlotList <> "" Then FlotList &= ", "
                ' Entries are separated by ", ". A group whose guarantee total is 0 or less is
                ' listed as "(-- $)" instead of an amount.
                If TotGar > 0 Then
                    FlotList &= g_valFlotTitre(I, idLangue) & " (" & TotGar.ToString("# ### ##0.00 $") & ")"
                Else
                    FlotList &= g_valFlotTitre(I, idLangue) & " (-- $)"
                End If
            Else
                ' Groups with no match still get all five markers, so the template never keeps an
                ' unreplaced placeholder. Y is blank and N is "X".
                FusionedData.Add("@FlotY" & I & "@", "")
                FusionedData.Add("@FlotN" & I & "@", "X")
                FusionedData.Add("@FlotGar" & I & "@", "")
                FusionedData.Add("@FlotFranchise" & I & "@", "")
                FusionedData.Add("@FlotPrime" & I & "@", "")
            End If

        Next I

        FusionedData.Add("@FlotTotPrime1@", TotPrime.ToString("# ### ##0.00 $"))
        FusionedData.Add("@FlotTotPrime2@", TotPrime2.ToString("# ### ##0.00 $"))
        FusionedData.Add("@FlotListe@", FlotList)

        dt_flottante.Dispose()
    End Sub

    ''' <summary>
    ''' Fills five numbered boat slots from the HabiBateaux rows. The field list comes from
    ''' ColumnDisplayName: each ChampName contains '#' for the slot number, and its
    ''' Display_&lt;CodeLang&gt; value names the source column. It also adds the premium total and a
    ''' boat list.
    ''' </summary>
    Private Shared Sub GetFusionHabiBateau(FKFicheClient As Integer, NoPolice As Integer, EmpNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim sSQLRead As String
        Dim sChamp As String
        Dim aListeBateaux As New List(Of String)

        Dim dt As DataTable
        Dim dt_hablang As DataTable

        ' With a blank Champ, sChamp stays Nothing and is concatenated as empty, so every mapped
        ' field is loaded.
        If Champ.Trim() <> "" Then
            sChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If


        dt_hablang = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionHabBateau#' " & sChamp, False)

        ' EauNavigation is repeated under a name ending in the language code, so a mapping row can
        ' name EauNavigationFR or EauNavigationEN.
        sSQLRead = "SELECT *, EauNavigation AS 'EauNavigation" & CodeLang & "'
FROM `HabiBateaux` 
WHERE Actif='O'
  AND `FKFicheClient` = " & FKFicheClient & "
  AND `NoPolice` = " & NoPolice & "
  AND `NoEmplacement` IN (" & EmpNo & ")
  AND `DlSequence` = " & DlSequence
        dt = mEvroren.G_DBConnection.GetDataTable(sSQLRead, False)


        ' The premium total is computed by the database over the same filter as the row query. The
        ' result is parsed as a Double before formatting.
        FusionedData.Add("@BatTotPrime@", Double.Parse(mEvroren.G_DBConnection.GetDataScalar("SELECT SUM(IFNULL(Prime,0)) AS TotPrime
FROM HabiBateaux
WHERE Actif='O' AND `FKFicheClient` = " & FKFicheClient & "  AND `NoPolice`= " & NoPolice & "  AND `NoEmplacement` IN (" & EmpNo & ")
  AND `DlSequence`=" & DlSequence, 0).ToString()).ToString("# ### ##0.00 $"))

        ' Only the first five rows fill slots. With two boats, slots 1 and 2 get values and slots
        ' 3 to 5 get empty strings for every mapped field.
        For I As Integer = 1 To 5

            If dt.Rows.Count >= I Then
                For Each dr As DataRow In dt_hablang.Rows
                    ' DataRow.Item(String) throws ArgumentException if the mapped column name is
                    ' not in the result set, so the mapping table and the query's columns must
                    ' agree.
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), dt.Rows(I - 1).Item(dr("Display_" & CodeLang).ToString()).ToString())
                Next
            Else
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), "")
                Next
            End If

        Next I

        ' Unlike the slots, this list includes every boat row, each written as NoSerie followed by
        ' its formatted premium in parentheses.
        For Each r As DataRow In dt.Rows
            aListeBateaux.Add(r("NoSerie").ToString() & "(" & EvrorenCDec(r("Prime")).ToString("# ### ##0.00 $") & ")")
        Next
        If aListeBateaux.Count > 0 Then
            FusionedData.Add("@BateauListe@", Join(aListeBateaux.ToArray(), ", "))
        Else
            FusionedData.Add("@BateauListe@", "")
        End If


        dt_hablang.Dispose()
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Same slot scheme as GetFusionHabiBateau, five slots, using the 'FusionHabBateauUser#'
    ''' mappings and the HabiBateauxUtilisateurs rows.
    ''' </summary>
    Private Shared Sub GetFusionHabiBateauUser(FKFicheClient As Integer, NoPolice As Integer, EmpNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim sSQLRead As String
        Dim sChamp As String
        If Champ.Trim() <> "" Then
            sChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If
        Dim dt_hablang As DataTable = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionHabBateauUser#' " & sChamp, False)

        sSQLRead = "SELECT * FROM `HabiBateauxUtilisateurs` 
WHERE Actif='O'
  AND `FKFicheClient` = " & FKFicheClient & "
  AND `NoPolice`= " & NoPolice & "
  AND `NoEmplacement` IN (" & EmpNo & ")
  AND `DlSequence`=" & DlSequence
        Dim dt As DataTable = mEvroren.G_DBConnection.GetDataTable(sSQLRead, False)

        For I As Integer = 1 To 5
            If dt.Rows.Count >= I Then
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), dt.Rows(I - 1).Item(dr("Display_" & CodeLang).ToString()).ToString())
                Next
            Else
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), "")
                Next
            End If
        Next I
        dt_hablang.Dispose()
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' This overload touches no database. It only adds empty values for twelve numbered slots of
    ''' five placeholder families, and throws if any of those keys already exists.
    ''' </summary>
    Private Shared Sub GetFusionHabiBateauUser(ByRef FusionedData As Dictionary(Of String, String))
        For I As Integer = 1 To 12
            FusionedData.Add("@Formulaire" & I & "@", "")
            FusionedData.Add("@LigneDed" & I & "@", "")
            FusionedData.Add("@Poligne" & I & "@", "")
            FusionedData.Add("@AvMt" & I & "@", "")
            FusionedData.Add("@AvPrime" & I & "@", "")
        Next I
    End Sub

    ''' <summary>
    ''' Fills three vehicle slots from AutoVehicules through the 'FusionAutoVehicule#' mappings.
    ''' VehNo must be a comma-separated list for the IN clause.
    ''' </summary>
    Private Shared Sub GetFusionAutoVehicule(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim sSQLRead As String
        Dim sChamp As String

        Dim dt As DataTable

        If Champ.Trim() <> "" Then
            sChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If


        Dim dt_hablang As DataTable = mEvroren.G_DBConnection.GetDataTable("SELECT * " & vbCrLf & _
                                                                        "FROM EvrorenPublic.ColumnDisplayName" & vbCrLf & _
                                                                        "WHERE TableName = 'FusionAutoVehicule#' " & _
                                                                        sChamp, False)

        ' Flag columns become "X" or "" when nonzero, and the Oui/Non and Yes/No pairs provide
        ' both languages. AVCodTx takes the description in the requested language, and ValVN is
        ' NULL when VN is 0. Both CSIO joins are LEFT, so a vehicle with no matching code still
        ' returns a row with those columns null.
        sSQLRead = "SELECT LEFT(csio.`DescFR`,1) AS NUF, LEFT(csio.`DescEN`,1) AS NUE,
if(`DisY` <> 0,'X','') AS DisYx,IF(`DisN` <> 0,'X','') AS DisNx,
IF(`CoVoitY` <> 0,'X','') AS CoVoitYx,IF(`CoVoitN` <> 0,'X','') AS CoVoitNx,
IF(`GasY` <> 0,'X','') AS GasYx,IF(`GasN` <> 0,'X','') AS GasNx,
IF(`ModifY` <> 0,'X','') AS ModifYx,
IF(`ModifN` <> 0,'X','') AS ModifNx,IF(`EqSpecY` <> 0,'X','') AS EqSpecYx,
IF(`EqSpecN` <> 0,'X','') AS EqSpecNx,IF(`VUtLivreDetail` <> 0,'X','') AS VUtLivreDetailx,
IF(`VUtLivreGros` <> 0,'X','') AS VUtLivreGrosx,IF(`VUtLivreN` <> 0,'X','') AS VUtLivreNx,
IF(`VUtLivreY` <> 0,'X','') AS VUtLivreYx,IF(`VUtTrspOnerN` <> 0,'X','') AS VUtTrspOnerNx,
IF(`VUtTrspOnerY` <> 0,'X','') AS VUtTrspOnerYx," & vbCrLf & _
"IF(IFNULL(`Tract`,0) <> 0,'Oui','Non') AS Tract_FR," & vbCrLf & _
"IF(IFNULL(`UsageP`,0) <> 0,'Oui','Non') AS UsageP_FR," & vbCrLf & _
"IF(IFNULL(`UsageB`,0) <> 0,'Oui','Non') AS UsageB_FR," & vbCrLf & _
"IF(IFNULL(`AffOcc`,0) <> 0,'Oui','Non') AS AffOcc_FR," & vbCrLf & _
"IF(IFNULL(`Loue`,0) <> 0,'Oui','Non')AS Loue_FR," & vbCrLf & _
"IF(IFNULL(`TrspPers`,0) <> 0,'Oui','Non') AS TrspPers_FR," & vbCrLf & _
"IF(IFNULL(`TrspExpl`,0) <> 0,'Oui','Non') AS TrspExpl_FR," & vbCrLf & _
"IF(IFNULL(`TrspMds`,0) <> 0,'Oui','Non') AS TrspMds_FR," & vbCrLf & _
"IF(IFNULL(`Infirm`,0) <> 0,'Oui','Non') AS Infirm_FR," & vbCrLf & _
"IF(IFNULL(`Refus`,0) <> 0,'Oui','Non') AS Refus_FR," & vbCrLf & _
"IF(IFNULL(`Tract`,0) <> 0,'Yes','No') AS Tract_EN," & vbCrLf & _
"IF(IFNULL(`UsageP`,0) <> 0,'Yes','No') AS UsageP_EN," & vbCrLf & _
"IF(IFNULL(`UsageB`,0) <> 0,'Yes','No') AS UsageB_EN," & vbCrLf & _
"IF(IFNULL(`AffOcc`,0) <> 0,'Yes','No') AS AffOcc_EN," & vbCrLf & _
"IF(IFNULL(`Loue`,0) <> 0,'Yes','No') AS Loue_EN," & vbCrLf & _
"IF(IFNULL(`TrspPers`,0) <> 0,'Yes','No') AS TrspPers_EN," & vbCrLf & _
"IF(IFNULL(`TrspExpl`,0) <> 0,'Yes','No') AS TrspExpl_EN," & vbCrLf & _
"IF(IFNULL(`TrspMds`,0) <> 0,'Yes','No') AS TrspMds_EN," & vbCrLf & _
"IF(IFNULL(`Infirm`,0) <> 0,'Yes','No') AS Infirm_EN," & vbCrLf & _
"IF(IFNULL(`Refus`,0) <> 0,'Yes','No') AS Refus_EN," & vbCrLf & _
"IF(AV.VN <> 0, AV.VN,NULL) AS ValVN, " & vbCrLf & _
IIf(CodeLang = "FR", "csioB.DescFR AS `AVCodTx`", "csioB.DescEN AS `AVCodTx`").ToString() & _
",
AV.*
FROM `AutoVehicules` AS AV
LEFT JOIN `EvrorenPublic`.`CodeCSIO` AS csio
  ON csio.`Groupe` = 'NEWUS'
  AND csio.`Code` = AV.`NU`
LEFT JOIN `EvrorenPublic`.`CodeCSIO` csioB
  ON AV.AVCode = csioB.Code
  AND csioB.`Groupe` = 'ANTD'
WHERE `FKFicheClient`=" & FKFicheClient & _
"
  AND `NoPolice`= " & NoPolice & _
"
  AND `VehNo` IN (" & VehNo & ")" & _
"
AND `DlSequence` = " & DlSequence

        dt = mEvroren.G_DBConnection.GetDataTable(sSQLRead, False)
        For I As Integer = 1 To 3

            If dt.Rows.Count >= I Then
                For Each dr As DataRow In dt_hablang.Rows
                    ' Replace removes every ".00" in the value, not only a trailing one.
                    ' "25000.00" becomes "25000".
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), dt.Rows(I - 1).Item(dr("Display_" & CodeLang).ToString()).ToString().Replace(".00", String.Empty))

                Next
            Else
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), "")
                Next
            End If
        Next I

        dt_hablang.Dispose()
        dt.Dispose()

    End Sub
    ''' <summary>
    ''' Fills three creditor slots through the 'FusionAutoCreantier#' mappings.
    ''' </summary>
    Private Shared Sub GetFusionAutoCreancier(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)

        Dim sSQLRead As String
        Dim sChamp As String

        Dim dt As DataTable
        Dim dt_hablang As DataTable

        If Champ.Trim() <> "" Then
            sChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If

        dt_hablang = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoCreantier#' " & sChamp, False)

        ' Sorting by NoCreancier with LIMIT 3 puts the lowest creditor number in slot 1 and drops
        ' any creditors beyond the third.
        sSQLRead = "SELECT * FROM `AutoCreanciers`
WHERE `FKFicheClient` = " & FKFicheClient & "
  AND `NoPolice`= " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")" & "
  AND `DlSequence`=" & DlSequence & "
ORDER BY NoCreancier
LIMIT 3"

        dt = mEvroren.G_DBConnection.GetDataTable(sSQLRead, False)
        ' If fewer than three creditors exist, the remaining slots get empty strings for every
        ' mapped field.
        For I As Integer = 1 To 3
            If dt.Rows.Count >= I Then
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), dt.Rows(I - 1).Item(dr("Display_" & CodeLang).ToString()).ToString())
                Next
            Else
                For Each dr As DataRow In dt_hablang.Rows
                    FusionedData.Add(dr("ChampName").ToString().Replace("#", I.ToString()), "")
                Next
            End If
        Next I

        dt_hablang.Dispose()
        dt.Dispose()
    End Sub

#End Region

End Class
