Imports System.Text.RegularExpressions

''' <summary>
''' Extension class for the String class.
''' The class StringExtension regroups extensions method for the String class like the IsNullOrEmpty, IsCalculatedField and Clean methods.
''' </summary>
Public Module StringExtension

    ''' <summary>
    ''' Check if the string is equals to an empty or nothing.
    ''' </summary>
    ''' <param name="str">The string that we want to check.</param>
    ''' <returns>true if the string is nothing or empty, false elsewhere.</returns>
    <Runtime.CompilerServices.Extension> _
    Public Function IsNullOrEmpty(ByVal str As String) As Boolean
        Return String.IsNullOrEmpty(str)
    End Function

    ''' <summary>
    ''' Check if the string is a calculated field. (Starting with a #).
    ''' </summary>
    ''' <param name="str">The string that we want to check.</param>
    ''' <returns>True if the string is a calculated field false elsewhere.</returns>
    <Runtime.CompilerServices.Extension> _
    Public Function IsCalculatedField(ByVal str As String) As Boolean
        If Not String.IsNullOrEmpty(str) Then
            str = str.TrimStart
            Return (str.StartsWith("#") OrElse str.StartsWith("=")) AndAlso Not Regex.Match(str, "#([1-9,[a-z]*]+)", RegexOptions.IgnoreCase).Success()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clean the string from all the unwanted characters.
    ''' </summary>
    ''' <param name="str">The string that we want to clean.</param>
    ''' <returns>Return the string without special characters.</returns>
    <Runtime.CompilerServices.Extension> _
    Public Function Clean(ByVal str As String) As String
        Return Regex.Replace(str, "[\x00-\x1F]+", String.Empty)
    End Function

    ''' <summary>The text escaped for a MySQL string literal.</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function MySQLEscape(ByVal str As String) As String
        Return MySql.Data.MySqlClient.MySqlHelper.EscapeString(If(str, ""))
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function NumberOnly(ByVal str As String) As String
        Return Regex.Replace(If(str, ""), "[^0-9]", String.Empty)
    End Function

    ''' <summary>The first ten digits: the number without its extension.</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function PhoneNumber(ByVal str As String) As String
        Dim Digits As String = str.NumberOnly
        Return If(Digits.Length > 10, Digits.Substring(0, 10), Digits)
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function IsValidPhoneNumber(ByVal str As String) As Boolean
        Return str.NumberOnly.Length >= 10
    End Function

    ''' <summary>(450) 555-1234, with the extension after " #".</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function FormatedPhoneNumber(ByVal str As String) As String
        Dim Digits As String = str.NumberOnly
        If Digits.Length < 10 Then Return If(str, "")
        Dim Formated As String = "(" & Digits.Substring(0, 3) & ") " & Digits.Substring(3, 3) & "-" & Digits.Substring(6, 4)
        If Digits.Length > 10 Then Formated &= " #" & Digits.Substring(10)
        Return Formated
    End Function

    ''' <summary>The number as an SMS gateway takes it: 1 and the ten digits.</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function FormatedSMSNumber(ByVal str As String) As String
        Return "1" & str.PhoneNumber
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function RemoveDiactrics(ByVal str As String) As String
        Dim Decomposed As String = If(str, "").Normalize(System.Text.NormalizationForm.FormD)
        Return New String(Decomposed.Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark).ToArray).Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>A merge value escaped for the template format: RTF, FODT (XML) or a spreadsheet cell.</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function FusionEscape(ByVal str As String, ByVal Format As String) As String
        str = If(str, "")
        Select Case Format.ToUpper
            Case "RTF"
                Dim Result As New System.Text.StringBuilder
                For Each c As Char In str.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
                    If AscW(c) > 127 Then
                        Result.Append("\u" & AscW(c).ToString & "?")
                    ElseIf c = vbLf Then
                        Result.Append("\par ")
                    ElseIf c <> vbCr Then
                        Result.Append(c)
                    End If
                Next
                Return Result.ToString
            Case "FODT", "FODS", "ODT"
                Return Security.SecurityElement.Escape(str).Replace(vbCrLf, "<text:line-break/>").Replace(vbLf, "<text:line-break/>")
            Case Else
                Return str.Clean
        End Select
    End Function

    ''' <summary>The name without the characters a Windows path refuses (and its spaces unless KeepSpace).</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ValideFileName(ByVal str As String, Optional ByVal KeepSpace As Boolean = True) As String
        Dim Name As String = Regex.Replace(If(str, ""), "[\\/:*?""<>|\x00-\x1F]", "_")
        If Not KeepSpace Then Name = Name.Replace(" ", "_")
        Return Name
    End Function
End Module
