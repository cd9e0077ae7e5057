' Keeps the policy control's copies of the miscellaneous-fee and professional-fee lines in step
' with their two child editor controls, and hands the fee lines to callers as keyed entries. Each
' ValuesChanges handler ignores events while m_Loading is set. Otherwise it stores the new lists
' and total, raises MyDataChanged unless the control is read-only, and then recalculates the
' policy. GetHonnoraire reads the stored professional-fee lists, or those of a multi-year line,
' and adds per-line entries and a tax-inclusive total to the caller's dictionary. One helper
' disables the fee editor when the client record does not allow professional fees, and another
' tests whether a date range spans a February 29.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    '''  Valeur dans la combo FD
    ''' </summary>
    Private Sub FDValuesChanges(ByVal Pourcent As System.Collections.Generic.List(Of Decimal), ByVal Montant As System.Collections.Generic.List(Of Decimal), ByVal Types As System.Collections.Generic.List(Of Decimal), ByVal Total As Decimal, ByVal Taxes As System.Collections.Generic.List(Of Decimal)) Handles UcFraisDiversCharger1.ValuesChanges
        If Not m_Loading Then
            m_FDMontantTotal = Total
            m_FDPourcents = Pourcent
            m_FDMontants = Montant
            m_FDTypes = Types
            '-- Si le control est en mode Read_Only, déclenche pas l'event de touchée de donnée
            If Not m_Mode = e_Mode.Read_Only Then
                ' The taxes list is stored only after this event is raised, so MyDataChanged
                ' handlers still see the previous m_FDTaxes.
                RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{"FD", m_FDMontantTotal}})
            End If
            m_FDTaxes = Taxes
            RecalculThisPolice()
        End If
    End Sub

    Public Sub GetHonnoraire(ByRef DictioRef As Dictionary(Of String, Object), Optional ByVal ligneMultiAnee As ucPoliceMultiAnnee = Nothing)
        Dim TotalHonTTC As Decimal = 0
        If ligneMultiAnee Is Nothing Then
            ' Each index i produces keys numbered i+1. Dictionary.Add throws if the caller's
            ' dictionary already holds one of them, and m_HonTaxes must have at least as many
            ' items as m_HonMontants. Example: an amount of 100 at a rate of 20 gives a
            ' MontantTaxe of 20 and adds 120 to the total.
            For i As Integer = 0 To m_HonMontants.Count - 1
                TotalHonTTC += m_HonMontants(i) + ((m_HonMontants(i) * m_HonTaxes(i)) / 100)
                DictioRef.Add("Hon" & i + 1 & "Type", i + 1)
                DictioRef.Add("Hon" & i + 1 & "TauxTaxe", m_HonTaxes(i))
                DictioRef.Add("Hon" & i + 1 & "MontantTaxe", (m_HonMontants(i) * m_HonTaxes(i)) / 100)
                DictioRef.Add("Hon" & i + 1 & "Montant", m_HonMontants(i))
            Next
        Else
            For i As Integer = 0 To ligneMultiAnee.m_HonMontants.Count - 1
                ' The amounts and the tax rates both come from ligneMultiAnee.
                TotalHonTTC += ligneMultiAnee.m_HonMontants(i) + ((ligneMultiAnee.m_HonMontants(i) * ligneMultiAnee.m_HonTaxes(i)) / 100)
                DictioRef.Add("Hon" & i + 1 & "Type", i + 1)
                DictioRef.Add("Hon" & i + 1 & "TauxTaxe", ligneMultiAnee.m_HonTaxes(i))
                DictioRef.Add("Hon" & i + 1 & "MontantTaxe", (ligneMultiAnee.m_HonMontants(i) * ligneMultiAnee.m_HonTaxes(i)) / 100)
                DictioRef.Add("Hon" & i + 1 & "Montant", ligneMultiAnee.m_HonMontants(i))
            Next
        End If
        ' The total includes taxes, and with no fee lines it stays 0.
        DictioRef.Add("Honoraire", TotalHonTTC)
    End Sub

    Private Sub HonValuesChanges(ByVal Pourcent As System.Collections.Generic.List(Of Decimal), ByVal Montant As System.Collections.Generic.List(Of Decimal), ByVal Types As System.Collections.Generic.List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As System.Collections.Generic.List(Of Decimal)) Handles ucHonoraireCharger1.ValuesChanges
        If Not m_Loading Then
            m_HonMontantTotal = HonTotal
            m_HonPourcents = Pourcent
            m_HonMontants = Montant
            '-- Si le control est en mode Read_Only, déclenche pas l'event de touchée de donnée
            If Not m_Mode = e_Mode.Read_Only Then
                ' As in the fee handler above, m_HonTaxes is assigned after this event, so its
                ' handlers still see the previous taxes.
                RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{"Hon", m_HonMontantTotal}})
            End If
            m_HonTaxes = Taxes
            RecalculThisPolice()
        End If
    End Sub

    Private Sub IsHonAllowed()
        ' Only the value "Y" leaves the fee editor usable, and nothing here turns it back on once
        ' it has been disabled.
        If Not m_RowFicheClient("HonProf").ToString() = "Y" Then
            ucHonoraireCharger1.txtHonMontant.Value = 0
            ucHonoraireCharger1.Enabled = False
        End If
    End Sub

#Region "Function"

    ''' <summary>
    ''' Calcul si une date start et une date end sont divisée par une année bissextile
    ''' </summary>
    ''' <param name="DateStart"></param>
    ''' <param name="DateEnd"></param>
    Private Function CalculateHasLeapYear(ByRef DateStart As DateTime, ByRef DateEnd As Date) As Boolean
        Dim AnneeBissextile As Boolean = False
        Dim AnneeFin, AnneeStart As Short
        ' A start in January or February still comes before February 29 of its own year, so that
        ' year counts; otherwise checking begins with the next year.
        If DateStart.Month <= 2 Then
            AnneeStart = CShort(DateStart.Year)
        Else
            AnneeStart = CShort(DateStart.Year + 1)
        End If
        ' The end year counts only when the range ends after February. Example: a start in March
        ' of year N and an end in March of year N+1 leaves N+1 as the only year tested.
        If DateEnd.Month > 2 Then
            AnneeFin = CShort(DateEnd.Year)
        Else
            AnneeFin = CShort(DateEnd.Year - 1)
        End If

        Dim i As Short
        ' When the start year is past the end year, the loop does not run and the result is False.
        For i = AnneeStart To AnneeFin
            If DateTime.IsLeapYear(i) Then
                AnneeBissextile = True
            End If
        Next

        Return AnneeBissextile
    End Function

#End Region

End Class
