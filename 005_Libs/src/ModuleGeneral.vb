' Shared helpers for unique file naming, lock checks, spelling whole amounts in French words, and
' preparing mail through a MAPI wrapper. The PopNewMail overloads form a chain. The client-based
' ones take the client's first address and can collect CC addresses from related clients through a
' query and a checklist dialog. They then pass through the list overload to the one that fills the
' MAPI message and shows it on its own thread. NewMail fills the message the same way but calls
' SendMailDirect on the calling thread.
Imports System.IO
Imports System.Threading
Imports BelmeRen

Public Module ModuleGeneral

  Public Const g_MysqlDateFormat As String = "yyyy-MM-dd"
  Public Const g_MysqlDateTimeFormat As String = "yyyy-MM-dd HH:mm:ss"

  ''' <summary>
  ''' The name is sanitised, the folder is created if missing, and the parts are joined with no
  ''' separator, so path must end with a directory separator. With KeepOldFile a counter goes before
  ''' the extension: if Facture.pdf and Facture0.pdf exist, the result is Facture1.pdf. Otherwise
  ''' the existing file is deleted and its name reused, and the counter advances only when deletion
  ''' throws.
  ''' </summary>
  Public Function GetNextFileName(ByVal path As String, ByVal FileName As String, Optional ByVal Extention As String = ".pdf", Optional KeepOldFile As Boolean = True, Optional KeepSpace As Boolean = False) As String
    FileName = FileName.ValideFileName(KeepSpace) 'remplacer les caracteres inexistant dans une windows Path
    Dim filePath As String() = {path, FileName, "", Extention}
    Dim FileExisted As Boolean = False

    Directory.CreateDirectory(path)
    While FileExisted = False
      If FileIO.FileSystem.FileExists(Join(filePath, "")) Then
        If KeepOldFile Then
          ' The first collision adds suffix 0 rather than 1; later ones parse the suffix and
          ' increment it.
          If filePath(2).ToString = "" Then
            filePath(2) = "0"
          Else
            filePath(2) = (CInt(filePath(2)) + 1).ToString
          End If
        Else
          Try
            Kill(Join(filePath, ""))
            FileExisted = True
          Catch ex As Exception
            If filePath(2).ToString = "" Then
              filePath(2) = "0"
            Else
              filePath(2) = (CInt(filePath(2)) + 1).ToString
            End If
          End Try
        End If
      Else
        FileExisted = True
      End If
    End While
    Return Join(filePath, "")
  End Function

  ''' <summary>
  ''' Handles whole amounts of up to six digits. The text loses .00, spaces and .0, is padded to
  ''' three or six digits, and is read as a thousands group with spaced words (Start False) and then
  ''' a final group with hyphenated words (Start True). For 1234.00 the text becomes 001234; group
  ''' 001 adds only mille and group 234 adds deux cent and trente-quatre, giving Mille deux cent
  ''' trente-quatre.
  ''' </summary>
  Public Function ConvChifLettre(ByVal MyAmount As String) As String

    Dim Unite() As String = {"", "un", "deux", "trois", "quatre", "cinq", _
                             "six", "sept", "huit", "neuf", "dix", "onze", _
                             "douze", "treize", "quatorze", "quinze", "seize", _
                             "dix Sept", "dix huit", "dix neuf", "vingt"}

    Dim Unite02() As String = {"", "un", "deux", "trois", "quatre", "cinq", _
                               "six", "sept", "huit", "neuf", "dix", "onze", _
                               "douze", "treize", "quatorze", "quinze", "seize", _
                               "dix-sept", "dix-huit", "dix-neuf", "vingt"}

    ' Indexed by the tens digit; 7 and 9 reuse soixante and quatre vingt because those tens are
    ' spelled as 60 or 80 plus a word for 10 to 19.
    Dim Dizaine() As String = {"", "dix", "vingt", "trente", "quarante", "cinquante", _
                               "soixante", "soixante", "quatre vingt", "quatre vingt"}

    Dim Dizaine02() As String = {"", "dix", "vingt", "trente", "quarante", "cinquante", _
                                 "soixante", "soixante", "quatre-vingt", "quatre-vingt"}

    Dim Amount, SubAmount, AmountTemp As String
    Dim Start As Boolean

    Amount = ""
    SubAmount = ""
    AmountTemp = ""
    ConvChifLettre = ""

    AmountTemp = Trim(Replace(MyAmount, ".00", ""))
    AmountTemp = Trim(Replace(AmountTemp, " ", ""))
    AmountTemp = Trim(Replace(AmountTemp, ".0", ""))

    If Len(AmountTemp) < 4 Then
      AmountTemp = AmountTemp.PadLeft(3, "0"c)
    Else
      AmountTemp = AmountTemp.PadLeft(6, "0"c)
    End If

    While Len(AmountTemp) > 0

      If Len(AmountTemp) = 6 Then
        Amount = AmountTemp.Substring(0, 3)
        Start = False
      Else
        Amount = AmountTemp.Substring(AmountTemp.Length - 3, 3)
        Start = True
      End If

      While Len(Amount) > 0

        SubAmount = Amount.Substring(Amount.Length - 2, 2)

        ' Hundreds are added only when the group's numeric value has three digits; a leading 1
        ' maps to the empty index 0, so 100 reads cent rather than un cent.
        If Len(Trim(Str(Val(Amount)))) = 3 Then
          ConvChifLettre = ConvChifLettre & " " & Unite(CInt(IIf(Val(left(right(Amount, 3), 1)) = 1, 0, Val(left(right(Amount, 3), 1))))) & " cent"
        End If

        ' Amount is always three characters here, so this leaves an empty string and the inner
        ' loop runs once per group.
        Amount = left(Amount.PadLeft(4, "0"c), Len(Amount) - 3)

        Select Case Len(SubAmount)

          Case 1, 2 ' Positions : 1 - 2

            If Val(right(SubAmount, 2)) < 21 Then

              ' A thousands group equal to 1 adds no word, so 1000 reads mille, not un mille.
              If Len(AmountTemp) = 6 AndAlso Val(left(AmountTemp, 3)) = 1 Then Exit Select

              If Start = True Then
                ConvChifLettre = ConvChifLettre & " " & Unite02(CInt(Val(right(SubAmount, 2))))
              Else
                ConvChifLettre = ConvChifLettre & " " & Unite(CInt(Val(right(SubAmount, 2))))
              End If

            Else

              ' For 75, Dizaine02(7) gives soixante and Unite02(75 - 60) gives quinze, so the
              ' result is soixante-quinze; 91 likewise gives quatre-vingt-onze.
              Select Case Val(left(right(SubAmount, 2), 1))

                Case 7, 9
                  If Start = True Then
                    ConvChifLettre = ConvChifLettre & " " & Dizaine02(CInt(Val(left(right(SubAmount, 2), 1))))
                    ConvChifLettre = ConvChifLettre & "-" & Unite02(CInt(Val(right(SubAmount, 2)) - ((Val(left(right(SubAmount, 2), 1)) - 1) * 10)))
                  Else
                    ConvChifLettre = ConvChifLettre & " " & Dizaine(CInt(Val(left(right(SubAmount, 2), 1))))
                    ConvChifLettre = ConvChifLettre & " " & Unite(CInt(Val(right(SubAmount, 2)) - ((Val(left(right(SubAmount, 2), 1)) - 1) * 10)))
                  End If

                Case Else

                  ' A unit digit of 1 is joined with et, as in vingt et un.
                  If Val(right(right(SubAmount, 2), 1)) = 1 Then
                    ConvChifLettre = ConvChifLettre & " " & Dizaine(CInt(Val(left(right(SubAmount, 2), 1))))
                    ConvChifLettre = ConvChifLettre & " et " & Unite(CInt(Val(right(right(SubAmount, 2), 1))))
                  Else
                    ConvChifLettre = ConvChifLettre & " " & Dizaine(CInt(Val(left(right(SubAmount, 2), 1))))
                    If Start = True AndAlso Val(right(SubAmount, 1)) <> 0 Then
                      ConvChifLettre = ConvChifLettre & "-" & Unite02(CInt(Val(right(right(SubAmount, 2), 1))))
                    ElseIf Start = False Then
                      ConvChifLettre = ConvChifLettre & " " & Unite(CInt(Val(right(right(SubAmount, 2), 1))))
                    End If
                  End If

              End Select

            End If

        End Select

      End While

      ' After the thousands group, mille is appended and the last three digits are kept for the
      ' second pass; after the final group, the text is cleared to end the outer loop.
      If Len(AmountTemp) = 6 Then
        ConvChifLettre = ConvChifLettre & " mille"
        AmountTemp = right(AmountTemp, 3)
      Else
        AmountTemp = ""
      End If

    End While

    ConvChifLettre = Trim(ConvChifLettre)

    ' Empty input or zero produces no words and returns an empty string; otherwise only the first
    ' letter is uppercased.
    If ConvChifLettre <> "" Then
      Return UCase(left(ConvChifLettre, 1)) & Mid(ConvChifLettre, 2, Len(ConvChifLettre) - 1)
    Else
      Return ConvChifLettre
    End If

  End Function

  ''' <summary>
  ''' Within this module, left and right resolve to these Substring helpers, which throw
  ''' ArgumentOutOfRangeException when length exceeds the string, unlike Strings.Left and
  ''' Strings.Right.
  ''' </summary>
  Private Function left(ByVal str As String, ByVal length As Integer) As String
    Return str.Substring(0, length)
  End Function

  Private Function right(ByVal str As String, ByVal length As Integer) As String
    Return str.Substring(str.Length - length, length)
  End Function

  ''' <summary>
  ''' Only the given string changes: every occurrence is replaced and written back through ByRef,
  ''' and a null or empty pattern throws.
  ''' </summary>
  Public Sub RemplaceTextInFile(ByRef str As String, ByVal partern As String, ByVal replacement As String)
    str = str.Replace(partern, replacement)
  End Sub

  ''' <summary>
  ''' An IOException while opening for exclusive read-write access counts as in use; the stream is
  ''' closed at once. A missing file returns False, and other exceptions such as
  ''' UnauthorizedAccessException propagate.
  ''' </summary>
  Public Function FileInUse(ByVal sFile As String) As Boolean

    Dim errorInFileExist As Boolean = False
    If System.IO.File.Exists(sFile) Then
      Try
        Using IsFileInUse = New System.IO.FileStream(sFile, System.IO.FileMode.Open, _
                                                     System.IO.FileAccess.ReadWrite, _
                                                     System.IO.FileShare.None)
        End Using
      Catch ex As System.IO.IOException
        errorInFileExist = True
        Return (errorInFileExist)
      End Try
    End If

    '***the file is not in use
    Return (errorInFileExist)

  End Function

  Public Sub PopNewMail(ByVal CheckForCC As Boolean, ByVal client As Client, ByVal subject As String, ByVal body As String)

    PopNewMail(CheckForCC, client, subject, body, "", String.Empty)


  End Sub

  ''' <summary>
  ''' The To address falls back to EmailBU when the client is Nothing or has no address. With
  ''' CheckForCC, client.ID is read without a null check, so a client is required. The user is asked
  ''' about CC only when the query returns rows, and the checked addresses become the CC list.
  ''' </summary>
  Public Function PopNewMail(ByVal CheckForCC As Boolean, ByVal client As Client, ByVal subject As String, ByVal body As String, ByVal EmailBU As String, ByVal ParamArray pathToAttachementFile As String()) As String
    Dim email As String = String.Empty
    If Not IsNothing(client) Then
      If client.Emails.Any Then
        email = client.Emails.Item(0).Email
      End If
    End If

    Dim lstEmail As New List(Of String)

    If CheckForCC Then
      Dim dtCC As cEvrorenDataTable = CheckIfCC(client.ID)
      If dtCC.Rows.Count > 0 Then
        If cMessageBox.Show("Ajouter des courriel en CC?", MessageBoxButtons.YesNo, e_Langue.Français) = DialogResult.Yes Then
          Dim fPop As New frmPopupCheckListBox("Adresse en CC")
          fPop.chklbChoix.DataSource = dtCC
          fPop.chklbChoix.DisplayMember = "eMail"
          fPop.chklbChoix.ValueMember = "eMail"
          fPop.ShowDialog()
          lstEmail = fPop.chklbChoix.getLstChecked("eMail")
        End If
      End If
    End If
    If email.IsNullOrEmpty Then
      email = EmailBU
    End If
    Return PopNewMail(lstEmail, email, subject, body, pathToAttachementFile)
  End Function

  ''' <summary>
  ''' Lists the addresses of every client sharing the given client's FKFicheClient. For the given
  ''' client itself, the IF drops its Main address, while the related clients' addresses are all
  ''' kept.
  ''' </summary>
  Private Function CheckIfCC(ByVal ClientID As Integer) As cEvrorenDataTable
    Dim sSQL As String = "SELECT EM.eMail" + vbCrLf +
                     "FROM Clients AS C" + vbCrLf +
                     "JOIN Clients AS CO" + vbCrLf +
                     "  ON C.FKFicheClient = CO.FKFicheClient" + vbCrLf +
                     "JOIN eMail AS EM" + vbCrLf +
                     "  ON EM.FKClient = CO.PKClient" + vbCrLf +
                     "WHERE IF(EM.FKClient = C.PKClient, NOT EM.Main, TRUE)" + vbCrLf +
                     " AND C.PKClient = {0}"
    Return mEvroren.G_DBConnection.GetDataTable(String.Format(sSQL, ClientID), False)
  End Function

  Public Function PopNewMail(ByVal lstEMail As List(Of String), ByVal emails As List(Of String), ByVal subject As String, ByVal body As String, ByVal ParamArray pathToAttachementFile As String()) As String
    Dim toAddress As String = String.Empty
    If emails.Any Then
      toAddress = String.Join(";", emails)
    End If
    Return PopNewMail(lstEMail, toAddress, subject, body, pathToAttachementFile)
  End Function

  ''' <summary>
  ''' The message gets the To address, each non-empty attachment path and each non-blank CC address.
  ''' The method returns the To address at once, not a send result.
  ''' </summary>
  Public Function PopNewMail(ByVal lstEMail As List(Of String), ByVal email As String, ByVal subject As String, ByVal body As String, ByVal ParamArray pathToAttachementFile As String()) As String
    Dim mapi As New MAPI
    If Not email.IsNullOrEmpty Then
      mapi.AddRecipientTo(email)
    End If

    For Each path As String In pathToAttachementFile
      If Not String.IsNullOrEmpty(path) Then
        mapi.AddAttachment(path)
      End If
    Next

    For Each address As String In lstEMail
      If Not address.Trim.IsNullOrEmpty Then
        mapi.AddRecipientCC(address)
      End If
    Next
    Dim t As New Thread(New ThreadStart(Sub() mapi.SendMailPopup(subject, body)))
    ' The apartment state must be set before Start; the popup then runs on its own thread, so the
    ' caller is not blocked.
    t.SetApartmentState(ApartmentState.STA)
    t.Start()

    Return email
  End Function

  Public Function NewMail(ByVal emails As List(Of String), ByVal subject As String, ByVal body As String, ByVal ParamArray pathToAttachementFile As String()) As String
    Dim toAddress As String = String.Empty
    If emails.Any Then
      toAddress = String.Join(";", emails)
    End If
    Return NewMail(toAddress, subject, body, pathToAttachementFile)
  End Function

  ''' <summary>
  ''' Same To and attachment handling as the final PopNewMail overload, without CC; it returns only
  ''' after SendMailDirect finishes.
  ''' </summary>
  Public Function NewMail(ByVal email As String, ByVal subject As String, ByVal body As String, ByVal ParamArray pathToAttachementFile As String()) As String
    Dim mapi As New MAPI
    If Not email.IsNullOrEmpty Then
      mapi.AddRecipientTo(email)
    End If

    For Each path As String In pathToAttachementFile
      If Not String.IsNullOrEmpty(path) Then
        mapi.AddAttachment(path)
      End If
    Next

    mapi.SendMailDirect(subject, body)

    Return email
  End Function

End Module
