' Records time events in the EventTemporel table. Creating an event inserts a row with a start
' date and context IDs and returns the insert's result as the event ID; closing or updating the
' event later changes that row by ID. The text "NULL" marks an absent value everywhere, and it
' becomes DBNull before reaching the database. The overloads chain together: the LogginInformation
' version turns nullable IDs into text or the marker, and the string version then adds
' DateTime.Now as the start time.
Imports System.Collections.Generic
Public Class EvenementTemporel

    ''' <summary>
    ''' Insert columns. CreeNouvelEvenement adds its values by position, so this order and the order
    ''' of the data.Add calls must stay identical or values land in the wrong columns.
    ''' </summary>
    Private Shared ReadOnly _insertFields As New ArrayList From {
        "IDEventTempParent", "IDPersonne", "IDSuccursale", "DateDebut", "IDClient", "IDPolice", "IDFicheClient", "IDTache", "IDModule", "ReportSelectionChoice", "NomForm", "UpdateDate"
    }

    ''' <summary>
    ''' Paired by index with the values list built in UpdateEvenement. The loop reads values(i) for
    ''' each column here, so both must have the same count and order.
    ''' </summary>
    Private Shared ReadOnly _updateCloseFields As New List(Of String) From {
        "IDEventTempParent", "IDPersonne", "IDClient", "IDFicheClient", "IDPolice", "NomForm"
    }
    ''' <summary>
    ''' Paired by position with the three values built in the two-argument FermerEvenement path: the
    ''' event ID, the end date, then the update date.
    ''' </summary>
    Private Shared ReadOnly _updateCloseSimpleFields As New List(Of String) From {
        "IDEventTemporel", "DateFin", "UpdateDate"
    }

    ''' <summary>
    ''' Marker text that callers pass for an absent value. Only an exact match is turned into
    ''' DBNull; "null" or an empty string is stored as given.
    ''' </summary>
    Private Const NullValue As String = "NULL"

    Public Shared Function CreeNouvelEvenement(ByRef connexion As cConnectDatabase, LogInformation As LogginInformation, userID As Integer, nomForm As String) As Long
        ' Each nullable ID becomes its text or the "NULL" marker. PoliceIDs is joined with commas,
        ' so {12, 40} gives "12,40". An empty list gives an empty string rather than the marker,
        ' because only Nothing selects NullValue. ModuleID is passed but IDSuccursale and the
        ' others follow the same rule.
        Return CreeNouvelEvenement(connexion,
                                   IIf(LogInformation.ParentLogginID IsNot Nothing, LogInformation.ParentLogginID.ToString, NullValue).ToString,
                                   userID,
                                   IIf(LogInformation.SuccursaleID IsNot Nothing, LogInformation.SuccursaleID.ToString, NullValue).ToString,
                                   IIf(LogInformation.ClientID IsNot Nothing, LogInformation.ClientID.ToString, NullValue).ToString,
                                   If(LogInformation.PoliceIDs IsNot Nothing, String.Join(",", LogInformation.PoliceIDs), NullValue),
                                   IIf(LogInformation.FicheClientID IsNot Nothing, LogInformation.FicheClientID.ToString, NullValue).ToString,
                                   IIf(LogInformation.TacheID IsNot Nothing, LogInformation.TacheID.ToString, NullValue).ToString,
                                   IIf(LogInformation.ModuleID IsNot Nothing, LogInformation.ModuleID.ToString, NullValue).ToString,
                                   LogInformation.ReportSelectionChoice,
                                   nomForm)
    End Function

    Public Shared Function CreeNouvelEvenement(ByRef connexion As cConnectDatabase, parentEvent As String, userID As Integer,
                                               succursaleID As String, clienID As String,
                                               policeID As String,
                                               ficheClientID As String,
                                               taskID As String, moduleID As String, reportSelectionChoise As String,
                                               nomForm As String) As Long
        ' The start time defaults to the current local time.
        Return CreeNouvelEvenement(connexion, parentEvent, userID, succursaleID, clienID, policeID, ficheClientID, taskID, moduleID, reportSelectionChoise, nomForm, DateTime.Now)
    End Function

    Public Shared Function CreeNouvelEvenement(ByRef connexion As cConnectDatabase, parentEvent As String, userID As Integer,
                                               succursaleID As String, clienID As String,
                                               policeID As String,
                                               ficheClientID As String,
                                               taskID As String, moduleID As String, reportSelectionChoise As String,
                                               nomForm As String, dateDebut As Date) As Long
        Dim idEvenement As Long = 0

        Dim data As New ArrayList
        data.Add(GetDbFrendlyIfNull(parentEvent))
        data.Add(GetDbFrendlyIfNull(userID.ToString))
        data.Add(GetDbFrendlyIfNull(succursaleID))
        ' Start and update dates are sent as text in 24-hour "yyyy-MM-dd HH:mm:ss" form, so 2:05
        ' PM is written with hour 14 and seconds included.
        data.Add(dateDebut.ToString("yyyy-MM-dd HH:mm:ss"))
        data.Add(GetDbFrendlyIfNull(clienID))
        data.Add(GetDbFrendlyIfNull(policeID))
        data.Add(GetDbFrendlyIfNull(ficheClientID))
        data.Add(GetDbFrendlyIfNull(taskID))
        data.Add(GetDbFrendlyIfNull(moduleID))
        data.Add(GetDbFrendlyIfNull(reportSelectionChoise))
        data.Add(GetDbFrendlyIfNull(nomForm))
        ' UpdateDate is always the moment of the call, not dateDebut, so a back-dated start still
        ' records when the row was written.
        data.Add(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))

        ' Whatever Insert returns is passed back as the event ID that the FermerEvenement and
        ' UpdateEvenement overloads take as their key.
        idEvenement = connexion.Insert("EventTemporel", _insertFields, data)
        Return idEvenement
    End Function

    Public Shared Sub FermerEvenement(ByRef connexion As cConnectDatabase, eventId As Long, parentEvent As String, userID As Integer,
                                               clienID As String, policeID As String,
                                               nomForm As String)
        ' The end time defaults to now.
        FermerEvenement(connexion, eventId, parentEvent, userID, clienID, policeID, nomForm, DateTime.Now)
    End Sub

    Public Shared Sub FermerEvenement(ByRef connexion As cConnectDatabase, eventId As Long, parentEvent As String, userID As Integer,
                                               clienID As String, policeID As String,
                                               nomForm As String, dateFin As Date)
        ' Here each column is named with its value, so the order does not matter. Succursale,
        ' fiche client, task, module and report choice are left unchanged.
        Dim data As New Dictionary(Of String, Object)
        data.Add("IDEventTempParent", GetDbFrendlyIfNull(parentEvent))
        data.Add("IDPersonne", GetDbFrendlyIfNull(userID.ToString))
        data.Add("IDClient", GetDbFrendlyIfNull(clienID))
        data.Add("IDPolice", GetDbFrendlyIfNull(policeID))
        data.Add("NomForm", GetDbFrendlyIfNull(nomForm))
        data.Add("DateFin", dateFin.ToString("yyyy-MM-dd HH:mm:ss"))
        data.Add("UpdateDate", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))

        ' Only the row whose IDEventTemporel equals eventId is changed. Because eventId is a Long,
        ' the filter text holds digits only.
        connexion.Update("EventTemporel", data, "IDEventTemporel = " & eventId.ToString, False)
    End Sub


    Public Shared Sub FermerEvenement(ByRef connexion As cConnectDatabase, eventID As Long)
        FermerEvenement(connexion, eventID, DateTime.Now)
    End Sub

    ''' <summary>
    ''' Closes an event by setting only its end and update dates; every context column keeps its
    ''' value.
    ''' </summary>
    Public Shared Sub FermerEvenement(ByRef connexion As cConnectDatabase, eventID As Long, dateFin As Date)
        Dim data As New List(Of String)
        ' The ID is also written to IDEventTemporel as the first listed column. It equals the
        ' WHERE filter, so the key value stays the same.
        data.Add(eventID.ToString)
        data.Add(dateFin.ToString("yyyy-MM-dd HH:mm:ss"))
        data.Add(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        connexion.Update("EventTemporel", _updateCloseSimpleFields, data, "IDEventTemporel = " & eventID.ToString, False)
    End Sub

    ''' <summary>
    ''' Rewrites the six context columns of an existing event without touching its dates.
    ''' </summary>
    Public Shared Sub UpdateEvenement(ByRef connexion As cConnectDatabase, eventID As Long, parentEvent As String, userID As Integer,
                                               clienID As String, ficheClientID As String, policeID As String, nomForm As String)
        Dim data As New Dictionary(Of String, Object)
        Dim values As List(Of String) = New List(Of String)
        ' Values must follow _updateCloseFields: parent, user, client, fiche client, police, form
        ' name.
        values.Add(parentEvent)
        values.Add(userID.ToString)
        values.Add(clienID)
        values.Add(ficheClientID)
        values.Add(policeID)
        values.Add(nomForm)

        For i As Int32 = 0 To _updateCloseFields.Count - 1
            ' Applies the same marker rule as GetDbFrendlyIfNull: "NULL" becomes DBNull, and
            ' anything else, including Nothing, is passed through unchanged.
            data.Add(_updateCloseFields(i), IIf(values(i) = NullValue, DBNull.Value, values(i)))
        Next

        connexion.Update("EventTemporel", data, "IDEventTemporel = " & eventID.ToString, False)
    End Sub

    ''' <summary>
    ''' In VB, a Nothing argument compares equal to "" and not to "NULL", so Nothing is returned as
    ''' is rather than as DBNull.
    ''' </summary>
    Private Shared Function GetDbFrendlyIfNull(parentEvent As String) As Object
        If parentEvent = NullValue Then
            Return DBNull.Value
        End If

        Return parentEvent
    End Function

End Class
