Imports BelmeRen.OpenXMLHelper
Imports FonctionCSharp

Partial Public Class cFusion

#Region "Variables"

    ''' <summary>
    ''' Declared Friend, so other code in the same assembly can read it. The filigree constant below
    ''' is Private and stays inside this class.
    ''' </summary>
    Friend Const _LogoPng As String = "iVBORw0KGgoAAAANSUhEUgAAADIAAAAmCAMAAACxpjgOAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAMAUExURQAAABERESMjIzQ0NEdHR2lpaXp6eomJiZiYmKenp7W1tcPDw9DQ0N3d3ezs7P///wAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAACUzPp0AAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAadEVYdFNvZnR3YXJlAFBhaW50Lk5FVCB2My41LjEwMPRyoQAAAJ1JREFUSEvtkEESgyAMRX8qURHk3/+2Dcp06JTqsLFd+DaECS8JAbu5lV5upZfrFUwlOOZ3yiTQRHrBjMCkkLdaDcVLTINyhaeaokOK4rfMTkNxI7mA80DTArGQo9syOy3FjgBO+VlWgo16plgXb0rVRU+Urr9krN5rY+JNOdzYJxGxRBXflSAr9VEuNQddRoFrNDkZrMmt9PKnCvkEVKpp/7RH33QAAAAASUVORK5CYII="

    Friend Const _SignaturePng As String = "iVBORw0KGgoAAAANSUhEUgAAAXoAAABfCAMAAADRaPyTAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAMAUExURf///wAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAsjt+EAAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAadEVYdFNvZnR3YXJlAFBhaW50Lk5FVCB2My41LjEwMPRyoQAAADpJREFUeF7twTEBAAAAwqD1T20NDyAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA4EkNjKUAAcPkEl8AAAAASUVORK5CYII="

    Private Const _FiligrammePng As String = "iVBORw0KGgoAAAANSUhEUgAAAAIAAAACCAYAAABytg0kAAAACXBIWXMAAA+gAAAPoAGgaox3AAAADklEQVR4nGNhgAIWGAMAAH4ACZFuJ1YAAAAASUVORK5CYII="
    ''' <summary>
    ''' Shared field, so one value is held for the whole process rather than per instance. It starts
    ''' at 3 like the two fields after it; a change made anywhere applies to every later reader.
    ''' </summary>
    Private Shared m_DefaultNumCreancier As Integer = 3
    Private Shared m_DefaultNumEmplacement As Integer = 3
    Private Shared m_DefaultNumVeh As Integer = 3

#End Region

    ''' <summary>
    ''' Builds one dictionary of merge-field values for a client and policy by calling each fetch
    ''' helper in turn. All helpers write into the same DicFusion and read the same ByRef Champ
    ''' filter. FKPolice must hold at least one element, because FKPolice(0) is read
    ''' unconditionally. TypeFusion only decides which extra helpers run and in what order.
    ''' </summary>
    Public Shared Function GetChampFusion(ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), ByVal Sequence As Integer, ByVal NoCond As Integer, ByVal CodeLang As String, ByVal TypeFusion As e_FusionType, ByVal Vehs As cEvrorenDataTable, ByVal Emplacement As cEvrorenDataTable, ByVal Creancier As cEvrorenDataSet, ByVal CheckedItems As CheckedListBox.CheckedItemCollection, ByRef User As cEmployee, ByRef Champ As String, ByVal IsVie As Boolean) As Dictionary(Of String, String)

        ' Field name to value, shared by reference with every helper. When two helpers produce the
        ' same key, their call order decides which value survives.
        Dim DicFusion As New Dictionary(Of String, String)

        Dim NvCount As Integer = 1
        Dim Rncount As Integer = 1
        Dim EmpNo As New List(Of String)
        Dim Vehnos As New List(Of String)

        Dim HasVeh As Boolean = True
        Dim HasEmp As Boolean = True

        If CheckedItems IsNot Nothing Then
            ' Each checked item is read as a DataRowView, so the list must be bound to rows that
            ' have both a NoEmplacement and a VehNo column. A row can add to one list, to both, or
            ' to neither.
            For Each CI As DataRowView In CheckedItems
                ' EvrorenCInt is given -1 as its fallback here. Any value that converts to a
                ' negative number, or falls back to -1, is left out; a value such as "2" is kept.
                If mEvroren.EvrorenCInt(CI("NoEmplacement"), -1) >= 0 Then
                    EmpNo.Add(CI("NoEmplacement").ToString)
                End If
                If mEvroren.EvrorenCInt(CI("VehNo"), -1) >= 0 Then
                    Vehnos.Add(CI("VehNo").ToString)
                End If
            Next
        End If

        ' The "-1" entry stands in for "nothing checked". After Join it gives SQL such as IN (-1)
        ' instead of an empty IN (), which would be a syntax error. The slot loops in GetChampAuto
        ' and GetChampHabi treat "-1" as an empty slot.
        If EmpNo.Count = 0 Then
            EmpNo.Add("-1")
        End If

        If Vehnos.Count = 0 Then
            Vehnos.Add("-1")
        End If

        'Get Fiche Client
        GetFicheClientChamp(FKFicheClient, CodeLang, DicFusion, Champ)

        'Get Cheque 
        GetChequeChamp(FKFicheClient, FKPolice, Sequence, CodeLang, DicFusion, Champ, True)

        'Get Police
        GetPoliceChamp(FKFicheClient, FKPolice, IsVie, CodeLang, DicFusion, Champ, False)

        'Get Face Vie
        GetFaceVieChamp(FKFicheClient, FKPolice(0) * CInt(IIf(IsVie, 1, -1)), Sequence, CodeLang, DicFusion, Champ, False)

        'Get Sinistre
        GetSinistreChamp(FKFicheClient, FKPolice(0) * CInt(IIf(IsVie, -1, 1)), Sequence, CodeLang, DicFusion, Champ, True, 1)

        ' SAAQ authorisation fields are fetched only for that fusion type and use the NoCond
        ' argument. Every other helper ignores NoCond.
        If TypeFusion = e_FusionType.AutorisationSAAQ Then
            GetAuthSaaqChamp(FKFicheClient, FKPolice(0), Sequence, NoCond, CodeLang, DicFusion, Champ)
        End If

        ' All three branches call the same three helpers and differ only in order.
        ' GetFusionHabiProp overwrites keys that already exist whenever it finds a row. So when
        ' two sources share a field name, the order of the calls decides which value is kept.
        If TypeFusion = e_FusionType.FaceAuto Or TypeFusion = e_FusionType.FusionAuto Then

            'get champ Auto
            GetChampAuto(FKFicheClient, FKPolice(0), Vehnos, Sequence, CodeLang, DicFusion, Champ)

            'Get FaceHabi
            GetChampHabi(FKFicheClient, FKPolice(0), EmpNo, Sequence, CodeLang, DicFusion, Champ, User)

            'Get Fusion Proprietaire (Pod Script)
            GetFusionComProp(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

        ElseIf TypeFusion = e_FusionType.FaceHabi Or TypeFusion = e_FusionType.FusionHabi Then

            'Get FaceHabi
            GetChampHabi(FKFicheClient, FKPolice(0), EmpNo, Sequence, CodeLang, DicFusion, Champ, User)

            'get champ Auto
            GetChampAuto(FKFicheClient, FKPolice(0), Vehnos, Sequence, CodeLang, DicFusion, Champ)

            'Get Fusion Proprietaire (Pod Script)
            GetFusionComProp(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

        Else

            'Get Fusion Proprietaire (Pod Script)
            GetFusionComProp(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

            'Get FaceHabi
            GetChampHabi(FKFicheClient, FKPolice(0), EmpNo, Sequence, CodeLang, DicFusion, Champ, User)

            'get champ Auto
            GetChampAuto(FKFicheClient, FKPolice(0), Vehnos, Sequence, CodeLang, DicFusion, Champ)

        End If

        'Get Fusion Risque (Pod Script)
        GetFusionComRisque(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

        'Get Fusion Couverture (Pod Script)
        GetFusionComCouverture(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ, True)
        ' Same coverage fetch a second time, now with the last argument False. Both passes write
        ' into the same dictionary, so for any key they share, this second pass runs last.
        GetFusionComCouverture(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ, False)

        'Get Fusion Couverture (Pol Script)
        GetFusionComCouvertureUnique(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

        'Get Fusion Garantie (Pod Script)
        GetFusionComGarantie(FKFicheClient, FKPolice(0), Sequence, CodeLang, DicFusion, Champ)

        ' Champ is passed ByRef to every helper, so the caller gets back whatever filter text the
        ' helpers leave in it, along with the dictionary.
        Return DicFusion

    End Function
    ''' <summary>
    ''' Runs every vehicle helper with the same comma-joined vehicle list, for example {"7","9"}
    ''' becomes "7,9". It then fills four numbered vehicle slots and finishes with
    ''' GetFusionAutoVides.
    ''' </summary>
    Private Shared Sub GetChampAuto(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal pVehs As List(Of String), ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)

        'Get Fusion Proprietaire (Pod Script)
        GetFusionAutoProp(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Avenant (Pod Script)
        GetFusionAutoAvenant(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Conducteur (Pod Script)
        GetFusionAutoConducteur(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Creancier (Pod Script)
        GetFusionAutoCreancier(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Rab (Pod Script)
        GetFusionAutoRabMaj(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Sinistre (Pod Script)
        GetFusionAutoSinistre(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Vehicule (Pod Script)
        GetFusionAutoVehicule(FKFicheClient, FKPolice, Join(pVehs.ToArray, ","), Sequence, CodeLang, FusionedData, Champ)

        'Get All Face Auto
        For VehNum As Integer = 1 To 4
            ' Slots 1 to 4 map to list positions 0 to 3. With {"7","9"}, slots 1 and 2 get
            ' vehicles 7 and 9, and slots 3 and 4 take the blank branch. A fifth vehicle is still
            ' in the joined list passed to the helpers above, but it gets no slot of its own.
            If pVehs.Count >= VehNum AndAlso pVehs(VehNum - 1) <> "-1" Then
                'Get Face Auto
                GetFaceAutoChamp(FKFicheClient, FKPolice, Sequence, CInt(pVehs(VehNum - 1)), VehNum, CodeLang, FusionedData, Champ, False)
            Else
                ' Nothing passed to an Integer parameter arrives as 0. The final True marks this
                ' slot as empty.
                GetFaceAutoChamp(FKFicheClient, FKPolice, Sequence, Nothing, VehNum, CodeLang, FusionedData, Champ, True)
            End If
        Next

        ' Runs once, after all four slots are filled, so it sees every key the vehicle helpers
        ' added.
        GetFusionAutoVides(FusionedData)

    End Sub

    ''' <summary>
    ''' Habitation counterpart of GetChampAuto, with three emplacement slots instead of four.
    ''' GetFusionHabiFlottante is the only helper here that does not receive Champ, and
    ''' GetFusionHabiEmplacement is the only one that receives the user.
    ''' </summary>
    Private Shared Sub GetChampHabi(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal pEmpNo As List(Of String), ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, ByVal User As cEmployee)

        'Get Fusion Proprietaire (Pod Script)
        GetFusionHabiProp(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Avenant (Pod Script)
        GetFusionHabiAvenant(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Bateau (Pod Script)
        GetFusionHabiBateau(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Bateau User (Pod Script)
        GetFusionHabiBateauUser(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Creanciers (Pod Script)
        GetFusionHabiCreancier(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Emplacement (Pod Script)
        GetFusionHabiEmplacement(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, User, FusionedData, Champ)

        'Get Fusion Flottante (Pod Script)
        GetFusionHabiFlottante(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData)

        'Get Fusion Rab ou Majoration (Pod Script)
        GetFusionHabiRabMaj(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get Fusion Sinistre (Pod Script)
        GetFusionHabiSinistre(FKFicheClient, FKPolice, Join(pEmpNo.ToArray(), ","), Sequence, CodeLang, FusionedData, Champ)

        'Get All Face Habi
        For NumberEmplacement As Integer = 1 To 3
            ' An empty slot passes Nothing, which arrives as 0, for the client, police, sequence
            ' and emplacement numbers as well. Only the slot number, language, dictionary and
            ' Champ carry real values on that call.
            If pEmpNo.Count >= NumberEmplacement AndAlso pEmpNo(NumberEmplacement - 1) <> "-1" Then
                'Get Face Habi
                GetFaceHabiChamp(FKFicheClient, FKPolice, Sequence, CInt(pEmpNo(NumberEmplacement - 1)), NumberEmplacement, CodeLang, FusionedData, Champ, False)
            Else
                'Get Face Habi
                GetFaceHabiChamp(Nothing, Nothing, Nothing, Nothing, NumberEmplacement, CodeLang, FusionedData, Champ, True)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Loads the field-to-column mapping for 'FusionHabiProp', then runs one query over the
    ''' habitation property and its joined tables. For each mapped field, it copies the column named
    ''' by Display_&lt;CodeLang&gt; from the first result row into FusionedData. When no property
    ''' row exists, it only adds empty entries.
    ''' </summary>
    Private Shared Sub GetFusionHabiProp(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer, ByVal empNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)

        Dim Dt As DataTable ' Data from the SQL
        Dim DtCi As DataTable
        ' DtRow and DtCiRow both walk the mapping table DtCi, in the empty branch and the found
        ' branch respectively.
        Dim DtRow As DataRow
        Dim DtCiRow As DataRow

        ' Stays Nothing when Champ is blank. VB concatenates Nothing as an empty string, so the
        ' mapping query then returns every field.
        Dim SqlWhereInChamp As String

        ' Champ is inserted into the SQL exactly as given, so it must already be a comma list of
        ' quoted names such as '@Rue_App@','@LF@'. A Champ of Nothing would throw on the Trim
        ' call.
        If Not Champ.Trim = "" Then
            SqlWhereInChamp = "AND ChampName IN (" & Champ & ")"
        End If

        ' An empty emplacement list becomes "-1" so that the IN clause below stays valid SQL.
        If empNo.IsNullOrEmpty() Then
            empNo = "-1"
        End If

        ' Each mapping row gives a ChampName key plus one Display_<language> column. The value of
        ' that column is the name of a column in the main query below.
        DtCi = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionHabiProp' " & SqlWhereInChamp, False)
        ' The derived columns are built for the mapping to pick from. Flag columns return 'X' or
        ' ''. DlkRef becomes c<client>p<police> when EvrorenRef is 'non traité', so client 12 with
        ' policy 3 gives 'c12p3'. An effective hour of 09 marks AM, and an hour of 12 or later
        ' marks PM. MontantTaut at a 9% rate on Prm 1000 is 90.00. TotalPlusTaux is 1090 plus
        ' MPFrais, and a NULL MPFrais makes that total NULL. Zero amounts are cast to ''. The
        ' HabiEmplacements join can return one row per emplacement.
        Dt = mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT(IFNULL(HP.Rue, ''),', ',IFNULL(HP.App, '')) AS Rue_App," &
"CONCAT(HP.Ville, ', ', HP.Province) AS Ville_Province," &
"CAST(IF(HP.EvrorenRef = 'non traité',CONCAT('c',HP.FKFicheClient,'p',HP.NoPolice),HP.EvrorenRef) AS CHAR) AS DlkRef," &
"IF(HP.FKLangue = 0, 'X', '') AS LF," &
"IF(HP.FKLangue = 1, 'X', '') AS LE," &
"IF(IFNULL(Nv,0) <> 0, 'X', '   ') AS Nvx," &
"IF(IFNULL(Rn,0) <> 0, 'X', '') AS Rnx," &
"IF(IFNULL(`FA`,0) <> 0, 'X', '') AS FAx," &
"Fax AS TelFax," &
"IF(IFNULL(`FD`,0) <> 0, 'X', '') AS FDx," &
"IF(IFNULL(`PP`,0) <> 0, 'X', '') AS PPx," &
"IF(IFNULL(`CC`,0) <> 0, 'X', '') AS CCx," &
"IF(IFNULL(`CN`,0) <> 0, 'X', '') AS CNx," &
"IF(IFNULL(`AP`,0) <> 0, 'X', '') AS APx," &
"IF(DATE_FORMAT(DateEff, '%H') < 12,'X','') AS HeureEffAMx," &
"IF(DATE_FORMAT(DateEff, '%H') > 11,'X','') AS HeureEffPMx," &
"IF(TRIM(IFNULL(`OldAdr1`, '')) = '','','X') AS OldAdrYx," &
"IF(TRIM(IFNULL(`OldAdr1`, '')) = '','X','') AS OldAdrNx," &
"IF(NOT GarRisque IS NULL AND GarRisque <> 0,'X','') AS GarRisqueYx," &
"IF(GarRisque IS NULL OR GarRisque = 0,'X','') AS GarRisqueNx," &
"IF(NOT RecomSuspens IS NULL AND RecomSuspens <> 0,'X','') AS RecomSuspensYx," &
"IF(RecomSuspens IS NULL OR RecomSuspens = 0,'X','') AS RecomSuspensNx," &
"IF(NOT VisiteProp IS NULL AND VisiteProp <> 0,'X','') AS VisitePropYx," &
"IF(VisiteProp IS NULL OR VisiteProp = 0,'X','') AS VisitePropNx," &
"IF(NOT EtatBon IS NULL AND EtatBon <> 0,'X','') AS EtatBonx," &
"IF(NOT EtatMoyen IS NULL AND EtatMoyen <> 0,'X','') AS EtatMoyenYx," &
"IF(NOT EtatMediocre IS NULL AND EtatMediocre <> 0,'X','') AS EtatMediocreYx," &
"IF((MPNbPaiement IS NULL AND FA > 0) OR MPNbPaiement = '01','X','') AS MPNbPaiement0x," &
"IF(MPNbPaiement = '02', 'X', '') AS MPNbPaiement1x," &
"IF(MPNbPaiement = '03', 'X', '') AS MPNbPaiement2x," &
"IF(MPNbPaiement = 'MO', 'X', '') AS MPNbPaiement3x," &
"IF(MPNbPaiement NOT IN ('01', '02', '03', 'MO'),'X','') AS MPNbPaiement4x," &
"IF(MPNbPaiement NOT IN ('01', '02', '03', 'MO'),IF(MPNbPaiement = 'OT',IFNULL(MPAutre, ''),(SELECT DescFR FROM EvrorenPublic.CodeCSIO WHERE Groupe = 'PAYCD' AND CODE = MPNbPaiement LIMIT 1)),'') AS MPNbPaiemDescr," &
"IF(TAAlarmeVolCode = 1, 'X', '') AS TAAlarmeVolCode1x," &
"IF(TAAlarmeVolCode = 3, 'X', '') AS TAAlarmeVolCode3x," &
"IF(TAAlarmeFeuCode = 1, 'X', '') AS TAAlarmeFeuCode1x," &
"IF(TAAlarmeFeuCode = 3, 'X', '') AS TAAlarmeFeuCode3x," &
"fctDateFormat (DatePrel) AS DatePrel_formated," &
"fctDateFormat (DateEff) AS DateEff_formated," &
"DATE_FORMAT(HeureEff, '%h:%i:%s') AS HeureEff_formated," &
"fctDateFormat (DateSign) AS DateSign_formated," &
"fctDateFormat (Naissance1) AS Naissance1_formated," &
"fctDateFormat (Naissance2) AS Naissance2_formated," &
"fctDateFormat (DateAssDepuis) AS DateAssDepuis_formated," &
"fctDateFormat (ResilDate) AS ResilDate_formated," &
"fctDateFormat (MPDate) AS MPDate_formated," &
"fctDateFormat (DateEch) AS DateEch_formated," &
"fctDateFormat (OldDteEch) AS OldDteEch_formated," &
"fctDateFormat (DateVisite) AS DateVisite_formated," &
"E.`CodeUtil`," &
"CONCAT(E.`Prenom`, ' ', E.`Nom`) AS NomCompProd," &
"ROUND((G.TauxTaxe) / 100 * (IFNULL(Prm, 0)), 2) AS MontantTaut," &
"ROUND((1 + (G.TauxTaxe) / 100) * (IFNULL(Prm, 0)) + HP.MPFrais,2) AS TotalPlusTaux," &
"DATE_FORMAT(NOW(), '%Y-%m-%d') AS DateNow," &
"`DateDlk` (NOW(), 0) AS DLKDateFR," &
"`DateDlk` (NOW(), 1) AS DLKDateEN," &
"Jourtexte (NOW(), 0) AS DayFR," &
"Jourtexte (NOW(), 1) AS DayEN," &
"IF(HP.ResilAss IS NULL OR HP.ResilAss IN ('', 'NON', 'NO', 'non', 'no'),'','X') AS ResilYx," &
"IF(HP.ResilAss IS NULL OR HP.ResilAss IN ('', 'NON', 'NO', 'non', 'no'),'X','') AS ResilNx," &
"CAST(IF(HP.`NbAnneeEmploi1` = 0,'',HP.`NbAnneeEmploi1`) AS CHAR) AS NbAnneeEmploi1Val," &
"CAST(IF(HP.`NbAnneeEmploi2` = 0,'',HP.`NbAnneeEmploi2`) AS CHAR) AS NbAnneeEmploi2Val," &
"CAST(IF(HP.MPTaxe = 0, '', HP.MPTaxe) AS CHAR) AS MPTaxeVal," &
"CAST(IF(HP.MPFrais = 0, '', HP.MPFrais) AS CHAR) AS MPFraisVal," &
"CAST(IF(HP.MPPrimeTotal = 0,'',HP.MPPrimeTotal) AS CHAR) AS MPPrimeTotalVal," &
"CAST(IF(HP.MPPaiemInitial = 0,'',HP.MPPaiemInitial) AS CHAR) AS MPPaiemInitialVal," &
"CAST(IF(HP.MPPaiemTotal = 0,'',HP.MPPaiemTotal) AS CHAR) AS MPPaiemTotalVal," &
"CAST(IF(HP.MPNbMens = 0, '', HP.MPNbMens) AS CHAR) AS MPNbMensVal," &
"CAST(IF(HP.MPMntVersem = 0,'',HP.MPMntVersem) AS CHAR) AS MPMntVersemVal," &
"CAST(IF(HP.AnsPolHab = 0, '', HP.AnsPolHab) AS CHAR) AS AnsPolHabVal," &
"CAST(IF(HP.AnsAss > 0, HP.AnsAss, '') AS CHAR) AS AnsAssVal," &
"CAST(IF(HP.AnsConn > 0, HP.AnsConn, '') AS CHAR) AS AnsConnVal," &
"TRIM(CONCAT(TRIM(IFNULL(CD.Rue,'')), ' ', TRIM(IFNULL(CD.App,'')))) AS RueAppAssureur," &
"TRIM(CONCAT(TRIM(IFNULL(CD.Ville,'')), ' ',TRIM(IFNULL(CD.Province,'')), ' ', TRIM(IFNULL(CD.CPPostal,'')))) AS VilleProvCPAssureur," &
"HP.*," &
"HE.Prm " &
"FROM `HabiProp` HP " &
"LEFT JOIN `Employers` E " &
"  ON HP.`Prod` = E.`PKEmployer` " &
"LEFT JOIN `Polices` P " &
"  ON HP.`FKFicheClient` = P.`FKFicheClient` " &
"  AND HP.`NoPolice` = P.`PoliceNum`  " &
"LEFT JOIN `Genres` G " &
"  ON P.`FKGenre` = G.`PKGenre` " &
" LEFT JOIN HabiEmplacements  AS HE " &
"  ON HP.`FKFicheClient` = HE.FKFicheClient " &
"  AND HP.`NoPolice` = HE.NoPolice " &
"  AND HP.`DlSequence` = HE.DlSequence " &
"LEFT JOIN CieDetails AS CD " &
"  ON CD.PKCieDetail = HP.FKCieDetail " &
"WHERE HP.`FKFicheClient` = " & FKFicheClient & " " &
"  AND HP.`NoPolice` = " & NoPolice & " " &
"  AND HP.`DlSequence` = " & DlSequence & " " &
"  AND NoEmplacement IN (" & empNo.ToString() & ")", False)

        ' Only Dt.Rows(0) is read. When several emplacements match, the extra rows are ignored. If
        ' the column named in Display_<CodeLang> (for example Display_FR) is missing from Dt,
        ' reading it throws.
        If Dt.Rows.Count > 0 Then
            For Each DtCiRow In DtCi.Rows
                ' When a row is found, existing keys are overwritten. This is why the helper order
                ' in GetChampFusion matters.
                If FusionedData.ContainsKey(DtCiRow("ChampName").ToString) Then
                    FusionedData(DtCiRow("ChampName").ToString) = Dt.Rows(0)(DtCiRow("Display_" & CodeLang).ToString).ToString
                Else
                    FusionedData.Add(DtCiRow("ChampName").ToString, Dt.Rows(0)(DtCiRow("Display_" & CodeLang).ToString).ToString)
                End If
            Next
        Else
            ' With no property row, keys are added only if absent with an empty value, so values
            ' already set by earlier helpers are kept.
            For Each DtRow In DtCi.Rows
                If Not FusionedData.ContainsKey(DtRow("ChampName").ToString) Then
                    FusionedData.Add(DtRow("ChampName").ToString, "")
                End If
            Next
        End If

        'Ajout des champs special
        If Champ.Contains("@Naissance#@") Then
            ' The "@Naissance#@" request expands into two keys, @Naissance1@ and @Naissance2@.
            ' Unlike the mapped loop above, they are added only when missing and never overwrite.
            If Dt.Rows.Count > 0 Then
                If Not FusionedData.ContainsKey("@Naissance1@") Then FusionedData.Add("@Naissance1@", Dt.Rows(0)("Naissance1_formated").ToString)
                If Not FusionedData.ContainsKey("@Naissance2@") Then FusionedData.Add("@Naissance2@", Dt.Rows(0)("Naissance2_formated").ToString)
            Else
                If Not FusionedData.ContainsKey("@Naissance1@") Then FusionedData.Add("@Naissance1@", "")
                If Not FusionedData.ContainsKey("@Naissance2@") Then FusionedData.Add("@Naissance2@", "")
            End If
        End If

        ' Both tables are released once their values have been copied into the dictionary as
        ' strings, so nothing in FusionedData refers back to them.
        DtCi.Dispose()
        Dt.Dispose()

    End Sub

End Class
