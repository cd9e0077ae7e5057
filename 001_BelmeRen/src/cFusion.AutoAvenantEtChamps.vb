Partial Public Class cFusion

	Private Shared Sub GetFusionAutoAvenant(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
		Dim _Data As DataTable
		Dim _FAQList As String
		Dim _Columns As DataTable
		Dim condChamp As String

		' Champ goes verbatim into IN (...), so it must already be a comma list of quoted names. A
		' field matches with or without its '#'. When Champ is blank, condChamp stays Nothing,
		' adds nothing to the query, and every field of the table is loaded.
		If Champ.Trim <> "" Then
			condChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
		End If

		' Each row gives a field name pattern in ChampName, with '#' standing for the slot number,
		' and in Display_<CodeLang> the result column that supplies its value.
		_Columns = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoAvenant#' " & condChamp, False)

		' VehNo is inserted as is into IN (...), so it is a comma list of vehicle numbers. Rows
		' are ordered by VehNo and capped at 23, one per slot.
		_Data = G_DBConnection.GetDataTable("SELECT * FROM `AutoAvenants`" & vbCrLf &
													"WHERE `FKFicheClient` = " & FKFicheClient & vbCrLf &
													"  AND `NoPolice` = " & NoPolice & vbCrLf &
													"  AND `VehNo` IN (" & VehNo & ")" & vbCrLf &
													"  AND `DlSequence` = " & DlSequence &
													" ORDER by VehNo Limit 23", False)

		' Builds one text such as "FAQ a,FAQ b" from the same rows. It is not capped at 23 and has
		' no ORDER BY, so the order follows the server.
		_FAQList = G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(CONCAT('FAQ ',FAQ)) FROM AutoAvenants " & vbCrLf &
															"WHERE `FKFicheClient` = " & FKFicheClient & vbCrLf &
															"  AND `NoPolice`= " & NoPolice & vbCrLf &
															"  AND `VehNo` IN (" & VehNo & ") " & vbCrLf &
															"  AND `DlSequence`=" & DlSequence).ToString
		' Dictionary.Add throws on a key already present, so @FAQLIST@ must not be set before this
		' call.
		FusionedData.Add("@FAQLIST@", _FAQList)

		For I = 1 To 23
			If _Data.Rows.Count >= I Then
				For Each R1 As DataRow In _Columns.Rows
					' A field whose configured column is missing from the result is skipped in
					' filled slots but still added as "" in empty ones.
					If _Data.Columns.Contains(R1("Display_" & CodeLang).ToString()) Then
						' '#' becomes the slot number without padding, so '@Veh#@' gives '@Veh1@'
						' through '@Veh23@'. Each ".00" in the text is removed, so "150.00" prints
						' as "150".
						FusionedData.Add(R1("ChampName").ToString.Replace("#", I.ToString), _Data.Rows(I - 1).Item(R1("Display_" & CodeLang).ToString()).ToString().Replace(".00", String.Empty))
					End If
				Next
			Else
				For Each R1 As DataRow In _Columns.Rows
					FusionedData.Add(R1("ChampName").ToString.Replace("#", I.ToString), "")
				Next
			End If
		Next
		_Columns.Dispose()
		_Data.Dispose()
	End Sub

	''' <summary>
	''' Same slot scheme as the endorsements, with 18 slots filled from AutoRabMaj rows.
	''' </summary>
	Private Shared Sub GetFusionAutoRabMaj(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
		Dim _Columns As DataTable
		Dim _Data As DataTable
		Dim _Condition As String

		' Same rule for Champ as in GetFusionAutoAvenant. A blank Champ leaves _Condition Nothing
		' and loads every field.
		If Champ.Trim <> "" Then
			_Condition = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
		End If

		_Columns = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName" & vbCrLf &
																	 "WHERE TableName = 'FusionAutoRabMaj#' " & _Condition, False)

		' RABx and MAJx are 'X' when RAB or MAJ is non-zero, giving tick marks, and ARM.* lets the
		' configured columns name any AutoRabMaj column. With no ORDER BY, which rows are kept and
		' their slot order follow the server.
		_Data = G_DBConnection.GetDataTable("SELECT IF (`RAB` <> 0,'X','') AS RABx,IF (`MAJ` <> 0,'X','') AS MAJx,ARM.*" & vbCrLf &
													 "FROM `AutoRabMaj` AS ARM" & vbCrLf &
													 "WHERE `FKFicheClient`=" & FKFicheClient & vbCrLf &
													 "  AND `NoPolice`= " & NoPolice & vbCrLf &
													 "  AND `VehNo` IN (" & VehNo & ")" & vbCrLf &
													 "  AND `DlSequence`=" & DlSequence & vbCrLf &
													 "LIMIT 18", False)

		For I = 1 To 18
			If _Data.Rows.Count >= I Then
				For Each R1 As DataRow In _Columns.Rows
					' Here every configured column must exist in the result, and a key already
					' present makes Add throw.
					FusionedData.Add(R1("ChampName").ToString().Replace("#", I.ToString()), _Data.Rows(I - 1).Item(R1("Display_" & CodeLang).ToString()).ToString())
				Next
			Else
				For Each R1 As DataRow In _Columns.Rows
					' Empty slots only add missing names, so a value already set for that slot is
					' kept.
					If Not FusionedData.ContainsKey(R1("ChampName").ToString().Replace("#", I.ToString())) Then
						FusionedData.Add(R1("ChampName").ToString().Replace("#", I.ToString()), "")
					End If
				Next
			End If
		Next

		_Columns.Dispose()
		_Data.Dispose()
	End Sub

	Private Shared Sub GetFusionAutoVides(ByRef FusionedData As Dictionary(Of String, String))
		Dim i As Integer = 1
		Dim j As Integer = 1

		For i = 1 To 15
			FusionedData.Add("@Formulaire" & i & "@", "")
			FusionedData.Add("@LigneDed" & i & "@", "")
			FusionedData.Add("@Poligne" & i & "@", "")
			FusionedData.Add("@AvMt" & i & "@", "")
			FusionedData.Add("@AvPrime" & i & "@", "")
			FusionedData.Add("@AvV" & i & "@", "")
		Next

		For i = 1 To 3
			FusionedData.Add("@AvPrimeT" & i & "@", "")
			FusionedData.Add("@NoVeh" & i & "@", "")
		Next

		For i = 1 To 3
			For j = 1 To 5
				FusionedData.Add("@V" & i & "F" & j & "@", "")
				FusionedData.Add("@V" & i & "Garantie" & j & "@", "")
				FusionedData.Add("@V" & i & "Prime" & j & "@", "")
				FusionedData.Add("@V" & i & "Montant" & j & "@", "")
				FusionedData.Add("@V" & i & "Franchise" & j & "@", "")
			Next
		Next
	End Sub

	''' <summary>
	''' Fills the SAAQ authorisation fields for one driver (NoCond). Champ is matched here only by
	''' exact field name.
	''' </summary>
	Private Shared Sub GetAuthSaaqChamp(FKFicheClient As Integer, NoPolice As Integer, DlSequence As Integer, NoCond As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
		Dim _Data As DataTable
		Dim _dRowColumn As DataRow
		Dim _Columns As DataTable
		Dim condChamp As String = ""

		If Champ.Trim <> "" Then
			condChamp = "AND ChampName IN (" & Champ & ")"
		End If

		_Columns = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-AutorisationSAAQ' " & condChamp, False)

		' Joins the driver to the AutoProp row of the same client, policy and sequence. CieDetails
		' is a LEFT JOIN, so a missing company row gives NULL CD_ columns. Aliases are prefixed
		' AC_, AP_ and CD_ so Display_<CodeLang> can name them. Some AP amounts become '' when not
		' positive; OCaPr becomes '' when not negative. CD_Addres joins RueSec and AppSec with ",
		' ".
		_Data = G_DBConnection.GetDataTable("SELECT    " &
																	"`AC`.`PKAutoConducteur` AS `AC_PKAutoConducteur`, `AC`.`FKFIcheClient` AS `AC_FKFIcheClient`, `AC`.`NoClient` AS `AC_NoClient`, " &
																	"`AP`.`Polid` AS `AC_NoPolice`, `AC`.`NoCond` AS `AC_NoCond`, `AC`.`Infirm` AS `AC_Infirm`, `AC`.`Cond` AS `AC_Cond`, `AC`.`Sexe` AS `AC_Sexe`, " &
																	"`AC`.`EtCivil` AS `AC_EtCivil`, `AC`.`VhPour1` AS `AC_VhPour1`, `AC`.`VhPour2` AS `AC_VhPour2`, `AC`.`VhPour3` AS `AC_VhPour3`, `AC`.`CoursConduite` AS `AC_CoursConduite`, " &
																	"Date_Format(`AC`.`CondNaissance`,'%Y-%m-%d') AS `AC_CondNaissance`, `AC`.`CondNom` AS `AC_CondNom`, " &
																	"`AC`.`Permis` AS `AC_Permis`, `AC`.`LienAss` AS `AC_LienAss`, `AC`.`DatePermCan` AS `AC_DatePermCan`, `AC`.`DatePermExt` AS `AC_DatePermExt`, `AC`.`CondAdr` AS `AC_CondAdr`, `AC`.`DateCondam1` AS `AC_DateCondam1`, `AC`.`CodeCondam1` AS `AC_CodeCondam1`, `AC`.`DateCondam2` AS `AC_DateCondam2`, `AC`.`CodeCondam2` AS `AC_CodeCondam2`, `AC`.`DateCondam3` AS `AC_DateCondam3`, `AC`.`CodeCondam3` AS `AC_CodeCondam3`, `AC`.`DateCondam4` AS `AC_DateCondam4`, `AC`.`CodeCondam4` AS `AC_CodeCondam4`, `AC`.`CodeProf` AS `AC_CodeProf`, `AC`.`CondProfession` AS `AC_CondProfession`, `AC`.`EmplNom` AS `AC_EmplNom`, `AC`.`EmplAdr` AS `AC_EmplAdr`, `AC`.`DateEmb` AS `AC_DateEmb`, `AC`.`CdAvecDepuis` AS `AC_CdAvecDepuis`, `AC`.`CdAssDepuis` AS `AC_CdAssDepuis`, `AC`.`CdPrincDepuis` AS `AC_CdPrincDepuis`, `AC`.`DlDate` AS `AC_DlDate`, `AC`.`DlSequence` AS `AC_DlSequence`, `AC`.`actif` AS `AC_actif`, `AC`.`DlRmk` AS `AC_DlRmk`, `AC`.`UpdateDate` AS `AC_UpdateDate`, " &
																	"`AP`.`PKAutoProp` AS `AP_PKAutoProp`, `AP`.`FKFicheClient` AS `AP_FKFicheClient`, `AP`.`FKCabinet` AS `AP_FKCabinet`, `AP`.`FKSucc` AS `AP_FKSucc`, `AP`.`FKModule` AS `AP_FKModule`, `AP`.`FKLangue` AS `AP_FKLangue`, `AP`.`NoClient` AS `AP_NoClient`, `AP`.`NoPolice` AS `AP_NoPolice`, `AP`.`Succ` AS `AP_Succ`, `AP`.`Module` AS `AP_Module`, `AP`.`Prod` AS `AP_Prod`, `AP`.`ChkCQ` AS `AP_ChkCQ`, `AP`.`LF` AS `AP_LF`, `AP`.`LE` AS `AP_LE`, `AP`.`FKCieDetail` AS `AP_FKCieDetail`, `AP`.`CieCode` AS `AP_CieCode`, `AP`.`CieIBC` AS `AP_CieIBC`, `AP`.`Cie` AS `AP_Cie`, `AP`.`Polid` AS `AP_Polid`, `AP`.`Nv` AS `AP_Nv`, `AP`.`Rn` AS `AP_Rn`, `AP`.`Remplace` AS `AP_Remplace`, `AP`.`EvrorenRef` AS `AP_EvrorenRef`, `AP`.`AssNom` AS `AP_AssNom`, `AP`.`Rue` AS `AP_Rue`, `AP`.`App` AS `AP_App`, `AP`.`Ville` AS `AP_Ville`, `AP`.`Province` AS `AP_Province`, `AP`.`CPostal` AS `AP_CPostal`, `AP`.`AgtCode` AS `AP_AgtCode`, `AP`.`AgenceNom` AS `AP_AgenceNom`, `AP`.`SuccRue` AS `AP_SuccRue`, `AP`.`SuccVille` AS `AP_SuccVille`, `AP`.`SuccTelFax` AS `AP_SuccTelFax`, `AP`.`SuccWeb` AS `AP_SuccWeb`, `AP`.`TelR` AS `AP_TelR`, `AP`.`TelT` AS `AP_TelT`, `AP`.`Fax` AS `AP_Fax`, `AP`.`Cellulaire` AS `AP_Cellulaire`, `AP`.`Internet` AS `AP_Internet`, `AP`.`FA` AS `AP_FA`, `AP`.`FD` AS `AP_FD`, `AP`.`PP` AS `AP_PP`, `AP`.`CC` AS `AP_CC`, `AP`.`CN` AS `AP_CN`, `AP`.`AP` AS `AP_AP`, `AP`.`APDesc` AS `AP_APDesc`, `AP`.`DatePrel` AS `AP_DatePrel`, `AP`.`DateMAJ` AS `AP_DateMAJ`, `AP`.`DateEff` AS `AP_DateEff`, `AP`.`DateEch` AS `AP_DateEch`, `AP`.`Profess1` AS `AP_Profess1`, `AP`.`Profess2` AS `AP_Profess2`, `AP`.`Naissance1` AS `AP_Naissance1`, `AP`.`Naissance2` AS `AP_Naissance2`, `AP`.`Terme` AS `AP_Terme`, `AP`.`OccDosPD` AS `AP_OccDosPD`, `AP`.`OccDosFM` AS `AP_OccDosFM`, `AP`.`OccVh` AS `AP_OccVh`, `AP`.`OccClasse` AS `AP_OccClasse`, `AP`.`OccDCRC` AS `AP_OccDCRC`, `AP`.`OccColl` AS `AP_OccColl`, IF(`AP`.`OAP` > 0,`AP`.`OAP`,'') AS `AP_OAP`, IF(`AP`.`OB1P` > 0, `AP`.`OB1P`, '') AS `AP_OB1P`, IF(`AP`.`OB2P` > 0, `AP`.`OB2P`, '') AS `AP_OB2P`, IF(`AP`.`OCaPr` < 0, `AP`.`OCaPr`, '') AS `AP_OCaPr`, IF(`AP`.`OIHP` > 0, `AP`.`OIHP`, '') AS `AP_OIHP`, IF(`AP`.`OFAQ` > 0, `AP`.`OFAQ`, '') AS `AP_OFAQ`, IF(`AP`.`OPrm` > 0, `AP`.`OPrm`, '') AS `AP_OPrm`, `AP`.`Immat` AS `AP_Immat`, `AP`.`Reel` AS `AP_Reel`, `AP`.`OldAssCie` AS `AP_OldAssCie`, `AP`.`OldPolid` AS `AP_OldPolid`, `AP`.`OldDteEch` AS `AP_OldDteEch`, `AP`.`NbreAuto` AS `AP_NbreAuto`, `AP`.`NbreCond` AS `AP_NbreCond`, `AP`.`OldAdr1` AS `AP_OldAdr1`, `AP`.`OldAdr2` AS `AP_OldAdr2`, `AP`.`Remq1` AS `AP_Remq1`, `AP`.`Remq2` AS `AP_Remq2`, `AP`.`Poids45Kg` AS `AP_Poids45Kg`, `AP`.`Rayon40Km` AS `AP_Rayon40Km`, `AP`.`DateSign` AS `AP_DateSign`, `AP`.`Remarque1` AS `AP_Remarque1`, `AP`.`Remarque2` AS `AP_Remarque2`, `AP`.`Remarque3` AS `AP_Remarque3`, `AP`.`CkGarY` AS `AP_CkGarY`, `AP`.`CkGarN` AS `AP_CkGarN`, `AP`.`CkNBY` AS `AP_CkNBY`, `AP`.`CkNBN` AS `AP_CkNBN`, `AP`.`CkCertT` AS `AP_CkCertT`, `AP`.`CkCertP` AS `AP_CkCertP`, `AP`.`CkCertA` AS `AP_CkCertA`, `AP`.`CkOrphY` AS `AP_CkOrphY`, `AP`.`CkOrphN` AS `AP_CkOrphN`, `AP`.`AutrePolid` AS `AP_AutrePolid`, `AP`.`DteProp` AS `AP_DteProp`, `AP`.`DteCond` AS `AP_DteCond`, `AP`.`CkAutreInf` AS `AP_CkAutreInf`, `AP`.`AutreInf` AS `AP_AutreInf`, `AP`.`TotPrm` AS `AP_TotPrm`, `AP`.`OccIdent` AS `AP_OccIdent`, `AP`.`NonPaym` AS `AP_NonPaym`, `AP`.`DateNonPaym` AS `AP_DateNonPaym`, `AP`.`Avenant` AS `AP_Avenant`, `AP`.`Objet` AS `AP_Objet`, `AP`.`DateEffPolice` AS `AP_DateEffPolice`, `AP`.`PrimeTotale` AS `AP_PrimeTotale`, `AP`.`DlDate` AS `AP_DlDate`, `AP`.`DlSequence` AS `AP_DlSequence`, `AP`.`actif` AS `AP_actif`, `AP`.`DlRmk` AS `AP_DlRmk`, `AP`.`MajLog` AS `AP_MajLog`, `AP`.`DateAssDepuis` AS `AP_DateAssDepuis`, `AP`.`AssAdditionnel` AS `AP_AssAdditionnel`, `AP`.`AntecedentJud` AS `AP_AntecedentJud`, `AP`.`TextRmk` AS `AP_TextRmk`, `AP`.`Text1` AS `AP_Text1`, `AP`.`UpdateDate` AS `AP_UpdateDate`, `AP`.`FkDownload` AS `AP_FkDownload`, " &
																	"`CD`.`PKCieDetail` AS `CD_PKCieDetail`, `CD`.`FKCabinet` AS `CD_FKCabinet`, `CD`.`FKSuccursale` AS `CD_FKSuccursale`, `CD`.`FKCie` AS `CD_FKCie`, `CD`.`FKMode` AS `CD_FKMode`, `CD`.`FKLangue` AS `CD_FKLangue`, `CD`.`FKRegroupementDeCies` AS `CD_FKRegroupementDeCies`, `CD`.`NomCourtFR` AS `CD_NomCourtFR`, `CD`.`NomCourtEN` AS `CD_NomCourtEN`, `CD`.`NomMoyenFR` AS `CD_NomMoyenFR`, `CD`.`NomMoyenEN` AS `CD_NomMoyenEN`, `CD`.`NomLongFR` AS `CD_NomLongFR`, `CD`.`NomLongEN` AS `CD_NomLongEN`, `CD`.`Code` AS `CD_Code`, `CD`.`CodeAgent` AS `CD_CodeAgent`, `CD`.`Rue` AS `CD_Rue`, `CD`.`Ville` AS `CD_Ville`, `CD`.`CPPostal` AS `CD_CPPostal`, `CD`.`App` AS `CD_App`, `CD`.`Province` AS `CD_Province`, `CD`.`RueSec` AS `CD_RueSec`, `CD`.`VilleSec` AS `CD_VilleSec`, `CD`.`CPPostalSec` AS `CD_CPPostalSec`, `CD`.`AppSec` AS `CD_AppSec`, `CD`.`ProvinceSec` AS `CD_ProvinceSec`, `CD`.`BrovadaNexCenter` AS `CD_BrovadaNexCenter`, `CD`.`AddSecondEmail` AS `CD_AddSecondEmail`, `CD`.`AddSecondFax` AS `CD_AddSecondFax`, `CD`.`AddSecondTel` AS `CD_AddSecondTel`, `CD`.`SinEmail` AS `CD_SinEmail`, `CD`.`SinFax` AS `CD_SinFax`, `CD`.`SinTel` AS `CD_SinTel`, `CD`.`SousEmail` AS `CD_SousEmail`, `CD`.`SousFax` AS `CD_SousFax`, `CD`.`SousTel` AS `CD_SousTel`, `CD`.`AdminEmail` AS `CD_AdminEmail`, `CD`.`AdminFax` AS `CD_AdminFax`, `CD`.`AdminTel` AS `CD_AdminTel`, `CD`.`CodeGL` AS `CD_CodeGL`, `CD`.`PersAutSAAQ` AS `CD_PersAutSAAQ`, `CD`.`TauxAuto` AS `CD_TauxAuto`, `CD`.`TauxAutoPre` AS `CD_TauxAutoPre`, `CD`.`TauxCom` AS `CD_TauxCom`, `CD`.`TauxComPre` AS `CD_TauxComPre`, `CD`.`TauxHabit` AS `CD_TauxHabit`, `CD`.`TauxHabitPre` AS `CD_TauxHabitPre`, `CD`.`UADCreationFicheClient` AS `CD_UADCreationFicheClient`, `CD`.`DefaultHonRenew` AS `CD_DefaultHonRenew`, `CD`.`DefaultHonNew` AS `CD_DefaultHonNew`, `CD`.`DefaultHonAnnulCorrant` AS `CD_DefaultHonAnnulCorrant`, `CD`.`DefaultHonAnullFin` AS `CD_DefaultHonAnullFin`, `CD`.`DefaultHonAnnulRenew` AS `CD_DefaultHonAnnulRenew`, `CD`.`DefaultHonAvenanPos` AS `CD_DefaultHonAvenanPos`, `CD`.`DefaultHonAvenanNeg` AS `CD_DefaultHonAvenanNeg`, `CD`.`ShowInEditor` AS `CD_ShowInEditor`, `CD`.`Tax` AS `CD_Tax`, `CD`.`Active` AS `CD_Active`, `CD`.`UpdateDate` AS `CD_UpdateDate`," &
																	"    CONCAT(`CD`.`RueSec`,', ',`CD`.`AppSec`) AS `CD_Addres`" &
																	" FROM (`AutoConducteurs` AC" &
																	"    INNER JOIN `AutoProp` AP" &
																	"        ON AP.`FKFicheClient` = AC.`FKFIcheClient`" &
																	"        AND AP.`NoPolice` = AC.`NoPolice`" &
																	"        AND AP.`DlSequence`=AC.`DlSequence`)" &
																	"    LEFT JOIN `CieDetails` CD" &
																	"       ON CD.`PKCieDetail` = AP.`FKCieDetail`" &
																	" WHERE AC.`FKFIcheClient`=" & FKFicheClient &
																	"   AND AC.`NoPolice`=" & NoPolice &
																	"   AND AC.`DlSequence` = " & DlSequence &
																	"   AND AC.`NoCond`=" & NoCond & ";", False)

		' Only the first row is used. With no matching driver, every field is added as "".
		For Each _dRowColumn In _Columns.Rows
			If _Data.Rows.Count > 0 Then
				FusionedData.Add(_dRowColumn("ChampName").ToString, _Data.Rows(0).Item(_dRowColumn("Display_" & CodeLang).ToString()).ToString)
			Else
				FusionedData.Add(_dRowColumn("ChampName").ToString, "")
			End If
		Next

		_Columns.Dispose()
		_Data.Dispose()
	End Sub

	Private Shared Sub GetFaceAutoChampsEmpty(CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
		Dim _RowColumn As DataRowView = Nothing
		For I = 1 To m_DefaultNumVeh
		Next
	End Sub

	Private Shared Sub GetChequeChamp(FKFicheClient As Integer, FKPolice As List(Of Integer),
												Sequence As Integer, CodeLang As String,
												ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False)
		Dim _Columns As DataTable
		Dim condChamp As String
		Dim _ColumnCheq As DataRow

		If Champ.Trim <> "" Then
			condChamp = "AND ChampName IN (" & Champ & ")"
		End If

		_Columns = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Cheq' " & condChamp, False)

		' With Empty, each cheque field not yet in the dictionary is added as "", and any value
		' already set is kept.
		If Empty Then
			For Each _ColumnCheq In _Columns.Rows
				If Not FusionedData.ContainsKey(_ColumnCheq("ChampName").ToString()) Then
					FusionedData.Add(_ColumnCheq("ChampName").ToString(), "")
				End If
			Next
		End If

		_Columns.Dispose()
	End Sub

	''' <summary>
	''' Fills the vehicle fields for one vehicle (VehNo), with Run choosing the suffix of the field
	''' names.
	''' </summary>
	Private Shared Sub GetFaceAutoChamp(FKFicheClient As Integer, FKPolice As Integer, Sequence As Integer, VehNo As Integer, Run As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False)
		Dim _Columns As DataTable
		Dim condChamp As String
		Dim _VehicleIndex As String = ""

		' Same rule for Champ as in GetFusionAutoAvenant. A blank Champ leaves condChamp Nothing
		' and loads every field.
		If Champ.Trim <> "" Then
			condChamp = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
		End If

		_Columns = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Veh#' " & condChamp, False)

		' Run sets the text that replaces '#'. Run 1 or less leaves it empty, so '@Veh#@' becomes
		' '@Veh@'. Run 2 gives '@Veh02@' and run 12 gives '@Veh12@', since "00" pads to two
		' digits.
		If Run > 1 Then
			_VehicleIndex = Run.ToString("00")
		End If

		' The Empty case uses Add, so the run's names must not be in the dictionary yet.
		If Empty Then
			Dim _ColumnVeh As DataRow
			For Each _ColumnVeh In _Columns.Rows
				FusionedData.Add(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex), "")
			Next
		Else
			Dim _Vehicle As cEvrorenDataTable
			' The stored procedure takes a ready-made WHERE clause, built by concatenating the
			' numbers. Only its first row is used.
			_Vehicle = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsVehicules", New Dictionary(Of String, Object) From {{"pWhere", " WHERE AV.FKFicheClient =" & FKFicheClient & " and AV.NoPolice =" & FKPolice & " and AV.VehNo =" & VehNo & " and AV.DlSequence =" & Sequence}, {"pOrder", ""}, {"pChamps", ""}, {"pGroup", ""}})
			Dim _ColumnVeh As DataRow
			For Each _ColumnVeh In _Columns.Rows
				' An existing name is overwritten, so blanks added by an earlier Empty call for
				' the same run are filled in here.
				If FusionedData.ContainsKey(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex)) Then
					If _Vehicle.Rows.Count > 0 Then
						' A vehicle that is not found leaves each of its fields as "".
						FusionedData.Item(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex)) = _Vehicle.Rows(0).Item(_ColumnVeh("Display_" & CodeLang).ToString()).ToString
					Else
						FusionedData.Item(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex)) = ""
					End If
				Else
					If _Vehicle.Rows.Count > 0 Then
						FusionedData.Add(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex), _Vehicle.Rows(0).Item(_ColumnVeh("Display_" & CodeLang).ToString()).ToString)
					Else
						FusionedData.Add(_ColumnVeh("ChampName").ToString.Replace("#", _VehicleIndex), "")
					End If
				End If
			Next
			_Vehicle.Dispose()
		End If

		_Columns.Dispose()
	End Sub

End Class
