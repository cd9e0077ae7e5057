Imports MySql.Data.MySqlClient

''' <summary>
''' The MariaDB that .ci/run starts on 127.0.0.1:3308, with the user the tests connect as.
''' Each test takes a fresh database of its own through Create.
''' </summary>
Public Module TestDb
    Public Const Host As String = "127.0.0.1;port=3308"
    Public Const User As String = "evroren"
    Public Const Password As String = "evroren"

    ''' <summary>A new empty database, with the settings pointing at it.</summary>
    Public Function Create(ByVal Name As String) As String
        Using cn As New MySqlConnection("Server=" & Host & ";Uid=" & User & ";Pwd=" & Password & ";SSL Mode=none")
            cn.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`; CREATE DATABASE `" & Name & "`", cn).ExecuteNonQuery()
        End Using
        mEvroren.g_Settings.Clear()
        mEvroren.g_Settings("CurrentIP") = Host
        mEvroren.g_Settings("CurrentDBName") = Name
        mEvroren.g_Settings("CurrentDBUserName") = User
        mEvroren.g_Settings("CurrentDBUserPass") = Password
        Return Name
    End Function

    Public Function Connect(ByVal Name As String) As cConnectDatabase
        Return New cConnectDatabase(Host, User, Password, Name, False, 3308)
    End Function
End Module
