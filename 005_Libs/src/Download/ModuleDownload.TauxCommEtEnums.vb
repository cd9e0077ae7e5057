' Helpers for a download import that read a client's birth date and occupation from the shared
' database connection, adjust commission rates, link drivers to vehicles in in-memory tables,
' merge phone strings and test a code against a fixed list. GetProfessionNaissFromClient returns
' its values through ByRef arguments and leaves them untouched when nothing is found. The rate
' functions take the current rate and return either that rate or a replacement. GetTauxCommEchelon
' records a warning on the cDownload object when it changes the rate. ReattribNoCondDansVeh
' rewrites each vehicle's driver numbers from NoCondDownload to NoCond. AttribVehCond matches on
' both numbers, so it finds vehicles whether or not that rewrite has run.
Imports System.Data.SqlClient
Imports BelmeRen
Imports Libs.Download

Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Whether an insurer adjustment (section, key) is enabled for this line of business and
    ''' purpose code: every adjustment is on.
    ''' </summary>
    Private Function logConfig(ByVal section As String, ByVal key As String, ByVal lob As String, ByVal code As String) As String
        ' Returns the text "True", not a Boolean, so callers compare strings.
        Return "True"
    End Function

    ''' <summary>
    ''' Reads the first client row in file FicheClient whose names match Nom and Prenom. Returns
    ''' True if it set at least one of Naiss, Prof or CodeProf. Any exception gives False, and
    ''' outputs already assigned keep their new values.
    ''' </summary>
    Private Function GetProfessionNaissFromClient(ByRef CodeProf As Object, ByRef Prof As Object, ByRef Naiss As Object, FicheClient As Integer, Nom As String, Prenom As String) As Boolean
        Dim result As Boolean
        Dim table As DataTable
        Dim found As Boolean
        Try
            found = False
            ' Nom and Prenom must each appear in either name column, so swapped names still match:
            ' Nom "A" and Prenom "B" find a row stored as Nom "B", Prenom "A".
            table = mDeltek.G_DBConnection.GetDataTable("SELECT DateNaissance FROM Clients WHERE FKFicheClient=" & CStr(FicheClient) & _
                " AND (Nom LIKE '%" & Nom.MySQLEscape() & "%' OR Prenom LIKE '%" & Nom.MySQLEscape() & _
                "%') AND (Nom LIKE '%" & Prenom.MySQLEscape() & "%' OR Prenom LIKE '%" & Prenom.MySQLEscape() & _
                "%') AND NOT ISNULL(DateNaissance); ", False)
            ' Only the first row is used, and only if its value parses as a date.
            If table.Rows.Count > 0 AndAlso IsDate(table.Rows(0)("DateNaissance")) Then
                Naiss = table.Rows(0)("DateNaissance")
                found = True
            End If
            table.Dispose()
            ' The occupation text is matched against the French or English description from either
            ' the EMPCD group of the CSIO code table or the supplementary profession table, giving
            ' CodeProf.
            table = mDeltek.G_DBConnection.GetDataTable("SELECT Occupation, Pr.CodeProf FROM Clients LEFT JOIN (SELECT CAST(CODE AS CHAR) AS CodeProf, DescFR, DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe = 'EMPCD' UNION SELECT CAST(PKProfession AS CHAR) AS CodeProf, DescFR, DescEN FROM ProfessionSupplementaire ) AS Pr ON Pr.DescFR = Clients.Occupation OR Pr.DescEN = Clients.Occupation WHERE FKFicheClient=" & CStr(FicheClient) & _
                " AND (Nom LIKE '%" & Nom.MySQLEscape() & "%' OR Prenom LIKE '%" & Nom.MySQLEscape() & _
                "%') AND (Nom LIKE '%" & Prenom.MySQLEscape() & "%' OR Prenom LIKE '%" & Prenom.MySQLEscape() & _
                "%') AND NOT ISNULL(Occupation); ", False)
            If table.Rows.Count > 0 Then
                ' With no matching description, the LEFT JOIN yields a null CodeProf whose text is
                ' empty, so only Prof is set.
                If table.Rows(0)("CodeProf").ToString() <> String.Empty Then
                    CodeProf = table.Rows(0)("CodeProf").ToString()
                    found = True
                End If
                If table.Rows(0)("Occupation").ToString() <> String.Empty Then
                    Prof = table.Rows(0)("Occupation").ToString()
                    found = True
                End If
            End If
            table.Dispose()
            result = found
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    Private Function GetTauxCommPafco(ByRef trans As cDownload, tauxActuel As Decimal, NoCli As Long, NoPol As Integer) As Decimal
        ' Every argument is ignored; the result is always 15.
        Return 15D
    End Function

    ''' <summary>
    ''' The rate changes only when the MSADD value contains IBM905ECHEL and the line of business is
    ''' AUTO. Otherwise the current rate is returned unchanged.
    ''' </summary>
    Private Function GetTauxCommEchelon(ByRef trans As cDownload, tauxActuel As Decimal, NoCli As Long, NoPol As Integer) As Decimal
        Dim taux As Decimal = tauxActuel
        If trans.Get_1MHG().MSADD.ValueSans.Trim().ToUpper().Contains("IBM905ECHEL") AndAlso trans.Get_5BPI().LOBCD.ValueSans.Trim().ToUpper() = "AUTO" Then
            ' Policies effective before the cutoff keep the rate from the latest N, R, X or A
            ' operation dated before that cutoff.
            If trans.Get_5BPI().EFFDT(Now) < DateSerial(2018, 9, 1) Then
                taux = 15D
                taux = CDec(mDeltek.G_DBConnection.GetDataScalarNumeric("SELECT O.`TauxComiComp` FROM Operation AS O WHERE FKClient=" & CStr(NoCli) & _
                    " AND FkPolice=" & CStr(NoPol) & _
                    " AND O.Code IN ('N','R','X','A') AND O.`DatePeriode`<'2018-09-01' ORDER BY PKOperation DESC LIMIT 1;", 0))
                ' A zero result keeps the incoming rate rather than setting the commission to
                ' zero.
                If taux = 0D Then
                    taux = tauxActuel
                End If
            Else
                ' On or after the cutoff the rate is fixed at 12.5.
                taux = 12.5D
            End If
        End If
        ' For example, an incoming 15 that becomes 12.5 adds a warning naming both rates; an
        ' unchanged rate adds nothing.
        If taux <> tauxActuel Then
            trans.AjoutWarning = "Ajustement du taux de commission de " & CStr(tauxActuel) & " à " & CStr(taux)
        End If
        Return taux
    End Function

    ''' <summary>
    ''' Fills each driver's three slots VhPour1 to VhPour3 with vehicle numbers, prefixed E for
    ''' NoCondSec, P for NoCondPrinc and O for any of the three occasional columns, in that order.
    ''' Matching stops after three.
    ''' </summary>
    Private Sub AttribVehCond(ByRef VehTable As cEvrorenDataTable, ByRef CondTable As cEvrorenDataTable)
        Dim position As Integer = 0
        Dim rows As DataRow()

        For Each cond As DataRow In CondTable.Rows
            ' Counting restarts at slot 1 for each driver. A driver principal on vehicle 2 and
            ' occasional on vehicle 5 gets "P2", "O5", "".
            position = 1
            rows = VehTable.Select(CStr("NoCondSec=" & cond("NoCond")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "E" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondPrinc=" & cond("NoCond")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "P" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc1=" & cond("NoCond")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc2=" & cond("NoCond")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc3=" & cond("NoCond")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
            ' Clears the unused slots so values from an earlier run do not remain.
            If position < 4 Then
                For j As Integer = position To 3
                    cond("VhPour" & CStr(j)) = ""
                Next
            End If
        Next

        ' Repeats the pass keyed on NoCondDownload. It restarts at slot 1 and overwrites only as
        ' many slots as it finds matches; the rest are not cleared.
        For Each cond As DataRow In CondTable.Rows
            position = 1
            rows = VehTable.Select(CStr("NoCondSec=" & cond("NoCondDownload")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "E" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondPrinc=" & cond("NoCondDownload")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "P" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc1=" & cond("NoCondDownload")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc2=" & cond("NoCondDownload")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
            rows = VehTable.Select(CStr("NoCondOcc3=" & cond("NoCondDownload")))
            For Each veh As DataRow In rows
                If position = 4 Then
                    Exit For
                End If
                cond("VhPour" & CStr(position)) = "O" & veh("VehNo")
                position += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each vehicle, replaces any of its five driver columns equal to a driver's NoCondDownload
    ''' with that driver's NoCond. Each column is checked against every driver row.
    ''' </summary>
    Private Sub ReattribNoCondDansVeh(ByRef VehTable As cEvrorenDataTable, ByRef CondTable As cEvrorenDataTable)
        For Each veh As DataRow In VehTable.Rows
            For Each cond As DataRow In CondTable.Rows
                If cond("NoCondDownload") = mDeltek.EvrorenCDec(veh("NoCondSec")) Then
                    veh("NoCondSec") = cond("NoCond")
                End If
                If cond("NoCondDownload") = mDeltek.EvrorenCDec(veh("NoCondPrinc")) Then
                    veh("NoCondPrinc") = cond("NoCond")
                End If
                If cond("NoCondDownload") = mDeltek.EvrorenCDec(veh("NoCondOcc1")) Then
                    veh("NoCondOcc1") = cond("NoCond")
                End If
                If cond("NoCondDownload") = mDeltek.EvrorenCDec(veh("NoCondOcc2")) Then
                    veh("NoCondOcc2") = cond("NoCond")
                End If
                If cond("NoCondDownload") = mDeltek.EvrorenCDec(veh("NoCondOcc3")) Then
                    veh("NoCondOcc3") = cond("NoCond")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Merges two phone strings and returns a String typed as Object. Empty inputs fall back to the
    ''' other value, trimmed. Numbers that differ only by dashes, parentheses or spaces are not
    ''' duplicated.
    ''' </summary>
    Private Function AddNewPhone(TelExistant As String, TelNew As String, MaxLength As Integer) As Object
        Dim result As String = TelExistant
        Try
            If TelExistant.Trim() = "" Then
                result = TelNew.Trim()
            ElseIf TelNew.Trim() = "" Then
                result = TelExistant.Trim()
            ElseIf TelExistant.Replace("-", "").Replace("(", "").Replace(")", "").Replace(" ", "") <> TelNew.Replace("-", "").Replace("(", "").Replace(")", "").Replace(" ", "") Then
                result = TelExistant.Trim() & " " & TelNew.Trim()
            End If
            ' Long results are cut to MaxLength. Any exception, including from this cut, returns
            ' TelExistant unchanged.
            If result.Length > MaxLength Then
                result = result.Trim().Substring(0, MaxLength)
            End If
        Catch ex As Exception
            result = TelExistant
        End Try
        Return result
    End Function

    ''' <summary>
    ''' True only when the trimmed input exactly matches one of the listed codes, with case
    ''' significant.
    ''' </summary>
    Private Function isPromutuel(str As String) As Boolean
        Dim codes As New List(Of String)
        codes.Add("IBM418PROAPP")
        codes.Add("IBM418BEAUCE")
        codes.Add("IBM418PROBEL")
        codes.Add("IBM819FRANCS")
        codes.Add("IBM819SHERBR")
        codes.Add("IBM450PROMUT")
        codes.Add("IBM418PROGAS")
        codes.Add("IBM418LAUREN")
        codes.Add("IBM450STPIER")
        codes.Add("IBM819MONTSR")
        codes.Add("IBM418PROMUT")
        codes.Add("IBM450PROVAL")
        codes.Add("IBM450PROVER")
        codes.Add("IBM450LESPRA")
        codes.Add("IBM819PRODRU")
        codes.Add("IBM450LANAUD")
        codes.Add("IBM418LOTBIN")
        codes.Add("IBM450BAGOT1")
        codes.Add("IBM418MONTMA")
        codes.Add("IBM418PROMS4")
        codes.Add("IBM418PROMBF")
        Return codes.Contains(str.Trim())
    End Function

    ''' <summary>
    ''' Holds six Long values grouped under one formula record.
    ''' </summary>
    Private Structure FormuleGo05
        Public Batiment As Long
        Public Contenu As Long
        Public Dependance As Long
        Public Subsistance As Long
        Public HSL As Long
        Public tmpDWELL As Long
    End Structure

    ''' <summary>
    ''' Has the same member count, eight, as eAutoTable; values start at 0.
    ''' </summary>
    Private Enum eAutoTablePK
        PKAutoAvenants
        PkACC
        PKAutoConducteur
        PKAutoCreancier
        PKAutoProp
        PKRabMaj
        PKAutoVehicules
        PKSinistre
    End Enum

    Private Enum eAutoTable
        AutoAvenants
        AutoConducteurCondamnation
        AutoConducteurs
        AutoCreanciers
        AutoProp
        AutoRabMaj
        AutoVehicules
        Sinistres
    End Enum

    ''' <summary>
    ''' Has the same member count, nine, as eHabiTable; values start at 0.
    ''' </summary>
    Private Enum eHabiTablePK
        PkHabiAvenants
        PKHabiBateaux
        PKHabiBateauxUtilisateurs
        PKHabiCreanciers
        PKHabiEmplacements
        PKHabiFlottantes
        PKHabiProp
        PKHabiRaMaj
        PKSinistre

    End Enum

    Private Enum eHabiTable
        HabiAvenants
        HabiBateaux
        HabiBateauxUtilisateurs
        HabiCreanciers
        HabiEmplacements
        HabiFlottantes
        HabiProp
        HabiRabMaj
        Sinistres
    End Enum

    ''' <summary>
    ''' Selects between the Cies and CQuote modes for CSIO handling.
    ''' </summary>
    Public Enum eCSIOMode
        Cies
        CQuote
    End Enum


End Module
End Namespace
