''' <summary>
''' Returns the employee for the session. If the local ClientLogin table exists, it takes the newest
''' UserID logged within the last 30 minutes, or since midnight when JourComplet is true, and loads
''' that employee. With no table or no match, it shows frmLogin modally with the licensed cabinets
''' listed, returns the user chosen there, and disposes the form. TypeUser only reaches the form.
''' </summary>
Public Class EvrorenLogin
    Public Shared Function GetUser(JourComplet As Boolean, Optional ByVal TypeUser As String = "Normal") As cEmployee
        'vérifie si une autre usager ce serait déjà connecté durant la dernière demi-heure
        Dim DateDebut As Date
        Dim myLoginDate As Object
        Dim myLogin As frmLogin
        Dim UserTemp As cEmployee
        Dim Reponse As cEvrorenDataTable
        If G_DBConnection.TableExistLocale("ClientLogin") Then
            DateDebut = DateTime.Now.AddMinutes(-30)

            If JourComplet Then DateDebut = DateTime.Now.Date
            myLoginDate = G_DBConnection.GetDataScalarLocal("SELECT UserID FROM ClientLogin WHERE LoginDate >= '" & DateDebut.ToMysqlDateTimeString & "' AND LoginDate <= '" & DateTime.Now.ToMysqlDateTimeString & "' ORDER BY LoginDate DESC")
            If myLoginDate IsNot Nothing Then
                UserTemp = New cEmployee
                UserTemp.LoadEmploye(Integer.Parse(myLoginDate.ToString))
            End If
        End If
        If UserTemp Is Nothing Then
            Reponse = G_DBConnection.GetDataTable("SELECT DISTINCT(Cabinets.ID), Cabinets.NomCourtFR FROM Licences, Cabinets WHERE Licences.FKCabinet = Cabinets.ID", False)
            myLogin = New frmLogin(Reponse, TypeUser, False, False, "", "", False, False, "")
            myLogin.ShowDialog()

            GetUser = myLogin.GetUser
            myLogin.Dispose()
        Else
            GetUser = UserTemp
        End If

    End Function

End Class
