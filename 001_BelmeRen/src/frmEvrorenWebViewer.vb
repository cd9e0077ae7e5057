''' <summary>
''' Opens a help wiki page in an embedded browser with back and forward buttons. The constructor
''' escapes accented characters in the page name and picks the accounting or the general help host
''' from estComptabilite. It prefixes the 'Site.' group when the name has no dot, then navigates
''' once the designer components exist. The forward button starts disabled and is enabled only after
''' going back.
''' </summary>
Public Class frmEvrorenWebViewer

    Inherits Form
    Public Sub New(ByVal URL As String, ByVal estComptabilite As Boolean)

        ' Maps each accented Latin letter, plus × and ÷, to its percent-escaped form, such as 'é'
        ' to '%C3%A9', so the name can sit in the query string. Characters not listed, spaces
        ' included, pass through unchanged.
        Dim AccentDic = New System.Collections.Generic.Dictionary(Of String, String)()

        AccentDic.Add("À", "%C3%80")
        AccentDic.Add("Á", "%C3%81")
        AccentDic.Add("Â", "%C3%82")
        AccentDic.Add("Ã", "%C3%83")
        AccentDic.Add("Ä", "%C3%84")
        AccentDic.Add("Å", "%C3%85")
        AccentDic.Add("Æ", "%C3%86")
        AccentDic.Add("Ç", "%C3%87")
        AccentDic.Add("È", "%C3%88")
        AccentDic.Add("É", "%C3%89")
        AccentDic.Add("Ê", "%C3%8A")
        AccentDic.Add("Ë", "%C3%8B")
        AccentDic.Add("Ì", "%C3%8C")
        AccentDic.Add("Í", "%C3%8D")
        AccentDic.Add("Î", "%C3%8E")
        AccentDic.Add("Ï", "%C3%8F")
        AccentDic.Add("Ð", "%C3%90")
        AccentDic.Add("Ñ", "%C3%91")
        AccentDic.Add("Ò", "%C3%92")
        AccentDic.Add("Ó", "%C3%93")
        AccentDic.Add("Ô", "%C3%94")
        AccentDic.Add("Õ", "%C3%95")
        AccentDic.Add("Ö", "%C3%96")
        AccentDic.Add("×", "%C3%97")
        AccentDic.Add("Ø", "%C3%98")
        AccentDic.Add("Ù", "%C3%99")
        AccentDic.Add("Ú", "%C3%9A")
        AccentDic.Add("Û", "%C3%9B")
        AccentDic.Add("Ü", "%C3%9C")
        AccentDic.Add("Ý", "%C3%9D")
        AccentDic.Add("Þ", "%C3%9E")
        AccentDic.Add("ß", "%C3%9F")
        AccentDic.Add("à", "%C3%A0")
        AccentDic.Add("á", "%C3%A1")
        AccentDic.Add("â", "%C3%A2")
        AccentDic.Add("ã", "%C3%A3")
        AccentDic.Add("ä", "%C3%A4")
        AccentDic.Add("å", "%C3%A5")
        AccentDic.Add("æ", "%C3%A6")
        AccentDic.Add("ç", "%C3%A7")
        AccentDic.Add("è", "%C3%A8")
        AccentDic.Add("é", "%C3%A9")
        AccentDic.Add("ê", "%C3%AA")
        AccentDic.Add("ë", "%C3%AB")
        AccentDic.Add("ì", "%C3%AC")
        AccentDic.Add("í", "%C3%AD")
        AccentDic.Add("î", "%C3%AE")
        AccentDic.Add("ï", "%C3%AF")
        AccentDic.Add("ð", "%C3%B0")
        AccentDic.Add("ñ", "%C3%B1")
        AccentDic.Add("ò", "%C3%B2")
        AccentDic.Add("ó", "%C3%B3")
        AccentDic.Add("ô", "%C3%B4")
        AccentDic.Add("õ", "%C3%B5")
        AccentDic.Add("ö", "%C3%B6")
        AccentDic.Add("÷", "%C3%B7")
        AccentDic.Add("ø", "%C3%B8")
        AccentDic.Add("ù", "%C3%B9")
        AccentDic.Add("ú", "%C3%BA")
        AccentDic.Add("û", "%C3%BB")
        AccentDic.Add("ü", "%C3%BC")

        ' Replace handles every occurrence of a key. No replacement text contains another key, so
        ' the loop's order does not affect the result.
        For Each kvp As System.Collections.Generic.KeyValuePair(Of String, String) In AccentDic
            URL = URL.Replace(kvp.Key, kvp.Value)
        Next

        Dim FullURL As String

        ' A name with a dot, such as 'Group.Page', is used as given; a bare name 'Page' becomes
        ' 'Site.Page'.
        If (URL.Contains(".")) Then
            If (estComptabilite) Then
                FullURL = "http://comptabilite.helpwiki.example/pmwiki.php?n=" & URL & "&authpw=PASSWORD_PLACEHOLDER"
            Else
                FullURL = "http://aide.helpwiki.example/pmwiki.php?n=" & URL & "&authpw=PASSWORD_PLACEHOLDER"
            End If

        Else
            If (estComptabilite) Then
                FullURL = "http://comptabilite.helpwiki.example/pmwiki.php?n=Site." & URL & "&authpw=PASSWORD_PLACEHOLDER"
            Else
                FullURL = "http://aide.helpwiki.example/pmwiki.php?n=Site." & URL & "&authpw=PASSWORD_PLACEHOLDER"
            End If


        End If

        InitializeComponent()
        ' Navigation waits until after InitializeComponent because the browser control is created
        ' there.
        selberixAideWeb.Navigate(FullURL)
        selberixFroward.Enabled = False

    End Sub

    ''' <summary>
    ''' After GoBack there is a page to return to, so forward is enabled without checking
    ''' CanGoForward.
    ''' </summary>
    Private Sub selberixPrevious_Click(sender As Object, e As EventArgs) Handles selberixPrevious.Click
        selberixAideWeb.GoBack()
        selberixFroward.Enabled = True
    End Sub

    ''' <summary>
    ''' Forward stays enabled until CanGoForward reports no further page after the move.
    ''' </summary>
    Private Sub selberixFroward_Click(sender As Object, e As EventArgs) Handles selberixFroward.Click
        selberixAideWeb.GoForward()
        If (selberixAideWeb.CanGoForward = False) Then
            selberixFroward.Enabled = False
        End If
    End Sub

End Class
