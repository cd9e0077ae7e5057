''' <summary>
''' Dialog for editing a last and first name, gated by a generated confirmation code. On load it
''' derives one code from the clock and a second from the first and shows both. Save returns OK only
''' while the confirmation box still holds that second value, and the caller then reads Nom and
''' Prenom.
''' </summary>
Public Class frmChangeNomUser
    Private Code As String
    Private ConfirmCode As String
    ReadOnly Property Nom As String
        Get
            Return Me.txtNom.Text
        End Get
    End Property
    ReadOnly Property Prenom As String
        Get
            Return Me.txtPrenom.Text
        End Get
    End Property
    Sub New(ByVal Nom As String, ByVal Prenom As String)
        InitializeComponent()
        Me.txtNom.Text = Nom
        Me.txtPrenom.Text = Prenom
    End Sub

    Private Sub frmChangeNomUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ticks change on every opening, so each load yields a new code pair.
        Me.Code = GenerateHash(DateTime.Now.Ticks.ToString).ToUpper()
        Me.txtCode.Text = Me.Code
        Me.ConfirmCode = GenerateHash(Me.Code).ToUpper
        Me.txtConfCode.Text = Me.ConfirmCode
    End Sub
    Private Function GenerateHash(ByVal SourceText As String) As String
        Dim ue As New System.Text.UnicodeEncoding()
        Dim ByteSourceText As Byte() = ue.GetBytes(SourceText)
        Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim ByteHash As Byte() = Md5.ComputeHash(ByteSourceText)

        ' An MD5 digest is 16 bytes, which Base64 turns into 24 characters.
        Return Convert.ToBase64String(ByteHash)
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Under the default binary compare, any edit to the confirmation box, even a change of
        ' case, makes this check fail.
        If ConfirmCode = Me.txtConfCode.Text Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show("Code de confirmation Erroner")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
