Imports System.Runtime.CompilerServices

Public Module DataRowExtension

    ''' <summary>The column's value, or Defaut when it is null.</summary>
    <Extension()>
    Public Function ItemDefault(ByVal Row As DataRow, ByVal Column As String, ByVal Defaut As Object) As Object
        If IsDBNull(Row(Column)) Then Return Defaut
        Return Row(Column)
    End Function
End Module
