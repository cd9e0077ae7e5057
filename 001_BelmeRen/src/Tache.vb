' Colours client tasks by how soon they fall due, and fetches task text for tooltips from the
' Taches table. Both GetCouleur overloads use the same rule: due today or earlier is orange, due
' within one month ahead is light green, and later is light blue. A missing date keeps the
' caller's default colour.
Imports System.Data.OleDb

Public Class Tache
        ''' <summary>
        ''' Uses the earliest DatePour among the unarchived tasks of this client and policy. It
        ''' skips tasks whose type and subtype are both the given pkSystem/pkLog pair. MIN always
        ''' gives one row, and that row is NULL when nothing matches, which keeps the default
        ''' colour.
        ''' </summary>
        Public Shared Function GetCouleur(ByRef defaultColor As Color, ByRef fkFicheClient As Integer, ByRef policeNum As Integer, ByRef pkSystem As Integer, ByRef pkLog As Integer) As Color
            Dim tmpColor As Color = defaultColor
            Dim table As cEvrorenDataTable
            Dim dateTache As DateTime

            table = G_DBConnection.GetDataTable("SELECT MIN(DatePour) AS DatePour FROM Taches WHERE FKFicheClient = " + fkFicheClient.ToString + " AND FKPolice = " + policeNum.ToString + " And ArchiveTache = 0 And !( FkType = " + pkSystem.ToString + " AND FkSousType = " + pkLog.ToString + ");", False)

            If Not IsDBNull(table.Rows(0).Item("DatePour")) Then

                dateTache = table.Rows(0).Item("DatePour")

                ' AndAlso binds tighter than Or, so a task due later today is also orange. With
                ' the month test, a task due 20 days ahead is light green and one due 40 days
                ' ahead is light blue.
                If dateTache.Day = DateTime.Now.Day AndAlso dateTache.Month = DateTime.Now.Month AndAlso dateTache.Year = DateTime.Now.Year Or dateTache <= DateTime.Now Then
                    tmpColor = Color.Orange
                Else
                    If dateTache > DateTime.Now AndAlso dateTache <= DateTime.Now.AddMonths(1) Then
                        tmpColor = Color.LightGreen
                    Else
                        tmpColor = Color.LightBlue
                    End If
                End If
            End If
            Return tmpColor
        End Function

        Public Shared Function GetCouleur(ByRef defaultColor As Color, ByRef dateOfTask As DateTime) As Color
            Dim tmpColor As Color = defaultColor
            ' A DateTime compared with Nothing is its zero value, so an unset date keeps the
            ' default colour.
            If dateOfTask <> Nothing Then
                If dateOfTask.Day = DateTime.Now.Day AndAlso dateOfTask.Month = DateTime.Now.Month AndAlso dateOfTask.Year = DateTime.Now.Year Or dateOfTask <= DateTime.Now Then
                    tmpColor = Color.Orange
                Else
                    If dateOfTask > DateTime.Now AndAlso dateOfTask <= DateTime.Now.AddMonths(1) Then
                        tmpColor = Color.LightGreen
                    Else
                        tmpColor = Color.LightBlue
                    End If
                End If
            End If
            Return tmpColor
        End Function


        Public Shared Function GetContenuPourToolTip(ficheClient As String, policeNum As String, dateTache As String) As String
            ' Returns at most the first 1024 characters of one matching task's content. The date
            ' is compared as quoted text, so dateTache must match the stored format.
            Return G_DBConnection.GetDataScalar(String.Format("SELECT SUBSTRING(Contenu,1,1024) FROM Taches WHERE FKFicheClient = {0} AND FKPolice = {1} AND ArchiveTache <> -1 AND DatePour = '{2}' limit 1", ToSqlLiteral(ficheClient), ToSqlLiteral(policeNum), Replace(Replace(dateTache, "\", "\\"), "'", "''")), "").ToString()
        End Function

        ''' <summary>
        ''' Doubles backslashes and single quotes, then wraps the value in quotes, so a'b becomes
        ''' 'a''b'.
        ''' </summary>
        Private Shared Function ToSqlLiteral(value As String) As String
            Return "'" + Replace(Replace(value, "\", "\\"), "'", "''") + "'"
        End Function
    End Class
