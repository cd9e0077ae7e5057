Imports System.IO
Imports PdfSharp.Fonts

''' <summary>
''' Fonts for PDFsharp's core build, which finds none by itself off Windows: every family is drawn
''' with Debian's Liberation Sans (fonts-liberation2, metric-compatible with Arial) in the style asked.
''' </summary>
Public Class DebianFontResolver
    Implements IFontResolver

    Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo(If(bold Or italic, If(bold, "Bold", "") & If(italic, "Italic", ""), "Regular"))
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes("/usr/share/fonts/truetype/liberation2/LiberationSans-" & faceName & ".ttf")
    End Function
End Class
