Public Class CodeSousCode
    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Gets code sous code pk.
    ''' </summary>
    ''' <param name="code">      The code.</param>
    ''' <param name="sousCode">  The sous code.</param>
    ''' <returns>code sous code pk.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Shared Function GetCodeSousCodePK(ByRef code As String, ByRef sousCode As String) As Integer
        ' Both values go into the SQL text after escaping. Integer.Parse throws unless the
        ' scalar's text is an integer.
        Return Integer.Parse(G_DBConnection.GetDataScalar("SELECT PKCodeSousCode FROM LstCodeSousCodes WHERE Code = '" & EscapeSqlValue(code) & "' AND SousCode = '" & EscapeSqlValue(sousCode) & "'").ToString)
    End Function

    Private Shared Function EscapeSqlValue(value As String) As String
        If value Is Nothing Then Return value
        ' Backslashes are doubled and quotes are doubled, so a\'b becomes a\\''b. Nothing is
        ' returned unchanged.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

End Class
