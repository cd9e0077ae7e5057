''' <summary>
''' Lists a client's policies as ucInfoPolices stacked in pnlPolices, and forwards policy clicks and
''' new-policy button clicks as events.
''' </summary>
Public Class ucCallCenterPolice
    ''' <summary>
    ''' Evenement apellé lorsqu'une police est cliquer
    ''' </summary>
    ''' <param name="FKPolice">Numero de la police</param>
    Public Event PoliceChoosen(ByVal FKPolice As Integer)
    ''' <summary>
    ''' Evenement apellé lorsqu'on veux créer une nouvelle police
    ''' </summary>
    ''' <param name="Value">Le type de police a créer</param>
    Public Event CreateNewPol(ByVal Value As QuestionnaireType)
    'Cette variable est utiliser pour faire une vérification si on chage pour le même FC que la dernière fois
    'Si c'est le même FC et qu'on veux laoder on fait rien. Comme ça encore quand quelqu'un ouvre une fiche
    'mais fait des switch de tab entre questionnaire et info FC et questionnaire et info Cconference
    'donc ça va éviter de flasher.
    Private lastFCLoaded As Integer
    'Numéro de police de la police que l'on vient de cliquer pour vérifier que l'on raise pas plusieurs foie le même event 
    'et pour avoir la derniere police a avoir ete cliquer (test utilise pour savoir si on doit envoye un email ou non si on clic sur une police. si c'st la meme on envoit pas de mail) 
    Private m_FKPolice As Integer
    ''' <summary>
    ''' Cette function permet de charger toute les polices qui sont associé a un Client
    ''' </summary>
    ''' <param name="FKFicheClient">Identifiant unique du client</param>
    ''' <param name="Langue">La langue dans la quel les différentes informations des polices : se provient de la classe</param>
    Public Sub LoadPolices(ByRef FKFicheClient As Integer, ByRef Langue As String, Optional Overide As Boolean = False)

        'Est ce que la dernière fiche chargé est la même que celle demander.
        'Si oui pas la peine de recharger
        If lastFCLoaded <> FKFicheClient Or Overide = True Then
            'On nettoie
            CleanSolution()

            ' Reached only when the client differs from the last one loaded or Overide is True.
            ' lastFCLoaded starts at 0, so a first call for client 0 does nothing without Overide.
            lblTitle.Text = "Polices du client " & FKFicheClient

            'On met a jour le numéro de la dernier fiche
            lastFCLoaded = FKFicheClient

            ' Returns one row per policy, excludes status 2, and orders by status then by policy
            ' number descending. Vehicles and locations come only from the highest DLSequence of
            ' that policy and are joined with "||". Any literal brace added here must be doubled,
            ' since the text goes through String.Format.
            Dim QPolice As String = "SELECT P.NoPolice,
P.PoliceNum,
P.FKStatusPolice,
DATE(P.DateEffective) AS DateEff,
DateDlk(P.DateEffective,0) AS DateEffDLK,
DateDlk(P.DateEcheance,0) AS DateEchDLK,
Cl.DescCourtFR,
Cl.DescCourtEN,
GROUP_CONCAT(IFNULL(AV.Marque,'') SEPARATOR '||') AS Marque,
GROUP_CONCAT(IFNULL(AV.Serie,'') SEPARATOR '||') AS Serie,
GROUP_CONCAT(TRIM(CONCAT(TRIM(IFNULL(HE.Rue,'')),' ',TRIM(IFNULL(HE.Ville,'')),' ',TRIM(IFNULL(HE.Province,'')),' ',TRIM(IFNULL(HE.CPostal,'')))) SEPARATOR '||') AS Emplacement,
LSP.NomCourtFR,
LSP.NomCourtEN
FROM Polices AS P
JOIN Clients AS C
  ON C.PKClient = P.FKAssure
JOIN Classes AS Cl
  ON Cl.PKClasse = P.FKClasse
LEFT JOIN (SELECT MAX(DLSequence) AS DlSequence, FKFicheClient, NoPolice
            FROM AutoProp
            WHERE FKFicheClient = {0}
            GROUP BY FKFicheClient, NoPolice) AS ASeq
  ON ASeq.NoPolice = P.PoliceNum  
LEFT JOIN AutoProp AS AP
  ON AP.FKFicheClient = P.FKFicheClient
  AND AP.NoPolice = P.PoliceNum
  AND AP.DlSequence = ASeq.DlSequence
LEFT JOIN AutoVehicules AS AV
  ON AV.FKFicheClient = P.FKFicheClient
  AND AV.NoPolice = P.PoliceNum
  AND AV.DlSequence = AP.DlSequence
LEFT JOIN (SELECT MAX(DLSequence) AS DlSequence, FKFicheClient, NoPolice
            FROM HabiProp
            WHERE FKFicheClient = {0}
            GROUP BY FKFicheClient, NoPolice) AS HSeq
  ON HSeq.NoPolice = P.PoliceNum  
LEFT JOIN HabiProp AS HP
  ON HP.FKFicheClient = P.FKFicheClient
  AND HP.NoPolice = P.PoliceNum
  AND HP.DlSequence = HSeq.DlSequence
LEFT JOIN HabiEmplacements AS HE
  ON HE.FKFicheClient = HP.FKFicheClient
  AND HE.NoPolice = HP.NoPolice
  AND HE.DlSequence = HP.DlSequence
JOIN `lstStatusPolice` AS LSP
  ON LSP.`PKStatusPolice` = P.FKStatusPolice
WHERE P.FKFicheClient  = {0}
  AND FKStatusPolice <> 2
GROUP BY P.FKFicheClient, P.PoliceNum
ORDER BY P.FKStatusPolice, P.PoliceNum DESC;"

            ' All three {0} placeholders receive the same client id.
            Dim CurDT As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(QPolice, FKFicheClient), False)

            Dim CurHeight As Integer = 0
            ' Boxes leave room for the auto-scroll margin and are anchored so they follow later
            ' width changes.
            Dim NewWidth As Integer = pnlPolices.Width - pnlPolices.AutoScrollMargin.Width
            For Each Curdr As DataRow In CurDT.Rows
                Dim infoPolice As New ucInfoPolices
                infoPolice.SetPoliceInfo(Curdr, Langue)
                infoPolice.Width = NewWidth
                infoPolice.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                infoPolice.Location = New Point(0, CurHeight)
                Me.pnlPolices.Controls.Add(infoPolice)

                ' Unhooked by handlerRemover before the panel is cleared.
                AddHandler infoPolice.PoliceSelected, AddressOf PoliceSelected

                ' Boxes are stacked with a 1 pixel gap; heights of 40 and 40 give tops of 0 and
                ' 41.
                CurHeight += infoPolice.Height + 1
            Next
        End If
    End Sub

    Private Sub PoliceSelected(ByVal FKPolice As Integer)
        'Vérification pour être sur qu'on déclenche l'evenment uniquement si c'est une police différente
        If FKPolice <> m_FKPolice Then
            m_FKPolice = FKPolice
            RaiseEvent PoliceChoosen(m_FKPolice)
        End If
    End Sub
    ''' <summary>
    ''' Cette fonction permet de nettoyer tout ce que contient le control
    ''' </summary>
    Public Sub CleanSolution()
        'Premierement on enleve tous les eventHandler
        handlerRemover()

        ' Must come after handlerRemover, which walks these same controls. Clear removes the
        ' controls, which are then disposed.
        Dim removed(Me.pnlPolices.Controls.Count - 1) As Control
        Me.pnlPolices.Controls.CopyTo(removed, 0)
        Me.pnlPolices.Controls.Clear()
        For Each ctrl As Control In removed
            ctrl.Dispose()
        Next

        lblTitle.Text = ""
    End Sub
    ''' <summary>
    ''' Cette fonction enleve tout les eventHandler qui sont liées a la classe
    ''' </summary>
    Private Sub handlerRemover()
        'Enleve les evenmentHandlers alloués au aux différents Infopolice
        For Each infoPolice As ucInfoPolices In Me.pnlPolices.Controls
            ' Every control in pnlPolices must be a ucInfoPolices, or the cast in this loop fails.
            RemoveHandler infoPolice.PoliceSelected, AddressOf PoliceSelected
        Next
    End Sub

    Private Sub btAuto_Click(sender As Object, e As EventArgs) Handles btAuto.Click
        RaiseEvent CreateNewPol(QuestionnaireType.PoliceAuto)
    End Sub
    Private Sub btHabi_Click(sender As Object, e As EventArgs) Handles btHabi.Click
        RaiseEvent CreateNewPol(QuestionnaireType.PoliceHabi)
    End Sub
    Private Sub btCom_Click(sender As Object, e As EventArgs) Handles btCom.Click
        RaiseEvent CreateNewPol(QuestionnaireType.PoliceCommercial)
    End Sub
End Class
