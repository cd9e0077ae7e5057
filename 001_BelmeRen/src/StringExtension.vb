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
End Module
