' Applies the 1.11 set of database and report changes, then records in the Licences table that the
' 1.11 update finished. Changement stores the caller's routine dictionary in a module field and
' runs every step in a fixed order. The step shown here creates the GLDepotAsso table and rewrites
' the column definitions of the Cotation and EtatResultat reports.
Imports mEvroren

Partial Public Module Changement_1_11

    ''' <summary>
    ''' Shared by all steps, and set only by Changement, so AddToDictio fails on a null field if it
    ''' runs before Changement.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, Routine)
    Sub Changement(ByRef dictRout As Dictionary(Of String, Routine))
        ' The module keeps the caller's own dictionary, so routines added by the steps are visible
        ' to the caller afterwards.
        dictioRoutine = dictRout
        AppliquerChangements()
    End Sub

    ''' <summary>
    ''' Adds or replaces: a duplicate key overwrites the existing routine instead of raising an
    ''' error.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub

    Private Sub AppliquerChangements()

        Changement_1_11_01()
        Changement_1_11_05()
        Changement_1_11_06()
        Changement_1_11_10()
        Changement_1_11_12()
        Changement_1_11_15()
        Changement_1_11_23()
        Changement_1_11_32()
        Changement_1_11_36()
        Changement_1_11_37()
        Changement_1_11_43()
        Changement_1_11_52()
        Changement_1_11_53()
        Changement_1_11_59()
        Changement_1_11_61()
        Changement_1_11_66()
        Changement_1_11_69()
        Changement_1_11_72()
        Changement_1_11_74()
        Changement_1_11_80()
        Changement_1_11_84()
        Changement_1_11_89()

        ' Runs only after every step returns, so if a step throws, 1.11 is not marked as finished.
        G_DBConnection.Update("Licences", New Dictionary(Of String, String) From {{"FinishedUpdateFor", "1.11"}}, "", False)
    End Sub

    Private Sub Changement_1_11_01()
        ChangementZenmelia_1_11_1()
        ChangementIxmelix_1_11_1()
    End Sub
    Private Sub ChangementIxmelix_1_11_1()
        UpdateRapportTable.UpdateTable("Cotation", "P.FKFicheClient," & vbCrLf &
"TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, " & vbCrLf &
"TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert," & vbCrLf &
"CI.NomCourtFR  AS CI_NomCourtFR," & vbCrLf &
"CI.NomCourtEN  AS CI_NomCourtEN," & vbCrLf &
"M.CodeFR  AS M_CodeFR," & vbCrLf &
"M.CodeEN  AS M_CodeEN," & vbCrLf &
"P.PoliceNum," & vbCrLf &
"P.DateEffective," & vbCrLf &
"P.NoPolice," & vbCrLf &
"CL.DescCourtFR  AS CL_DescCourtFR," & vbCrLf &
"CL.DescCourtEN  AS CL_DescCourtEN," & vbCrLf &
"Solde*-1 AS Acompte,C.Telephone AS Tel," & vbCrLf &
"E.CodeUtil,CONCAT(E.Prenom,' ',E.Nom) AS E_Nom," & vbCrLf &
"`GetEmailsFormated`(C.Courriel) as Cli_Email", UpdateRapportCol.SelectColumns)
        ' The footer row follows the order of the select list above, with every column blank
        ' except Acompte, which is summed. For example, Solde values of -50 and -30 show Acompte
        ' values of 50 and 30, and the footer shows 80.
        UpdateRapportTable.UpdateTable("Cotation", "'' AS FKFicheClient," & vbCrLf &
" '' AS Cli_Nom," & vbCrLf &
" '' AS Cli_NomInvert," & vbCrLf &
" '' AS CI_NomCourtFR," & vbCrLf &
" '' AS CI_NomCourtEN," & vbCrLf &
" '' AS M_CodeFR," & vbCrLf &
" '' AS M_CodeEN," & vbCrLf &
" '' AS PoliceNum," & vbCrLf &
" '' AS DateEffective," & vbCrLf &
" '' AS NoPolice," & vbCrLf &
" '' AS CL_DescCourtFR," & vbCrLf &
" '' AS CL_DescCourtEN," & vbCrLf &
" SUM(Solde*-1) AS Acompte," & vbCrLf &
" '' AS Tel," & vbCrLf &
" '' AS CodeUtil," & vbCrLf &
" '' AS E_Nom," & vbCrLf &
" '' AS Cli_Email", UpdateRapportCol.FooterSum)
    End Sub

    Private Sub ChangementZenmelia_1_11_1()
        G_DBConnection.CreateTableWhitSql("GLDepotAsso", "CREATE TABLE `GLDepotAsso`(`PKGLDepotAsso` INT(11) NOT NULL AUTO_INCREMENT,`FKOperation` INT(11),`FKGLOperation` INT(11),`DateInsertion` DATETIME,`FKEmployer` INT(11),PRIMARY KEY (`PKGLDepotAsso`));", "0", "DATABASE()")
        ' Codes below 5000 have their summed amount sign-flipped, so a sum of -200 shows as 200,
        ' and IFNULL shows 0 when there are no operations. Type codes 1, 3 and 5 get NULL amounts
        ' and are flagged bold. IncludeInSousTotal decides whether the value goes in AmountST or
        ' in Amount.
        UpdateRapportTable.UpdateTable("EtatResultat", "GC.`Code`, " & vbCrLf &
"CAST(CONCAT(DeepPrequel,NAME) AS CHAR(30)) AS NAME," & vbCrLf &
"IF(NOT FKTypeCode IN (1,3,5),IF(IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS AmountST," & vbCrLf &
"IF(NOT FKTypeCode IN (1,3,5),IF(NOT IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS Amount," & vbCrLf &
"FKTypeCode, " & vbCrLf &
"SousTotalDe, " & vbCrLf &
"SousTotalA, " & vbCrLf &
"IncludeInSousTotal," & vbCrLf &
"(FKTypeCode IN (1,3,5)) AS NeeToBeBold", UpdateRapportCol.SelectColumns)
    End Sub
End Module
