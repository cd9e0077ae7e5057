' Exposes properties of the company control that switch the language of its lookup lists, return
' the embedded address control, and report validity after running Validating.
Partial Public Class ucCompagnie
    Inherits System.Windows.Forms.UserControl

    Protected Friend WithEvents imgList As System.Windows.Forms.ImageList

#Region "Property"

    Public Property ChangeLanguage() As String
        Get
            Return Langues
        End Get
        Set(ByVal strLang As String)
            If strLang IsNot Nothing Then
                ' Nothing is stored or applied until the profession list exists, so setting a
                ' language before then is ignored.
                If IsNothing(m_ProfessionList) = False Then
                    Langues = strLang

                    ' Sort and display columns are named "Desc" plus the language code, e.g. "FR"
                    ' gives "DescFR".
                    m_ProfessionList.DefaultView.Sort = "Desc" & strLang

                    ' The selected value is saved before re-sorting and restored after, so
                    ' reordering keeps the same choice.
                    Dim iobject As Object = cbSalutation.SelectedValue
                    m_Salutations.DefaultView.Sort = "Desc" & strLang
                    cbSalutation.SelectedValue = iobject

                    iobject = cbCategorie.SelectedValue
                    m_Categories.DefaultView.Sort = "Desc" & strLang
                    cbCategorie.SelectedValue = iobject

                    cbCategorie.DisplayMember = "Desc" & strLang
                    cbSalutation.DisplayMember = "Desc" & strLang

                End If
            End If
        End Set
    End Property

    Public ReadOnly Property getAddress() As ucAddresse
        Get
            Return txtAdresse
        End Get
    End Property

    Public ReadOnly Property Valid() As Boolean
        Get
            ' Validating runs first so m_IsValidated is read only after it has had a chance to
            ' update.
            Validating()
            Return m_IsValidated
        End Get
    End Property
#End Region

End Class
