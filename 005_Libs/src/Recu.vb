' Creates a receipt for an operation and produces the filled-in document file. GenerateRecu copies
' operation and client keys into a new Recu row, then passes the new key to Fusion. Fusion reads
' the receipt data through a stored procedure, substitutes each placeholder in the template text
' with the matching column in the requested language, and writes the result into the Recu
' subfolder. Both return the file path, or "NotFound" when their lookup yields no row.
Imports System.IO
Imports System.Text
Imports BelmeRen

Public Class Recu

  Const CurrentFolder As String = "Recu\"


  ''' <summary>
  ''' Returns "NotFound" without inserting anything when no operation has that PKOperation; a match
  ''' also needs a FicheClient row because of the inner join.
  ''' </summary>
  Public Overloads Shared Function GenerateRecu(NumOperation As Integer, User As cEmployee, NoCheque As String, Montant As Decimal, Folder As String, File As String, extention As String, Optional CleanFolder As Boolean = False) As String


    Dim dt As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT O.FKCLient AS FKFicheClient, O.FKSuccursale, O.NumOperation, FC.FKClient, O.FKCodeSousCode, O.DateEff FROM Operation AS O JOIN FicheClient AS FC ON FC.PKFicheClient = O.FKClient WHERE O.PKOperation = " & NumOperation, False)

    Dim RecuQueries = New Dictionary(Of String, String)

    If dt.Rows.Count > 0 Then
      RecuQueries.Add("FKFicheClient", dt(0)("FKFicheClient").ToString)
      RecuQueries.Add("FKSuccursale", dt(0)("FKSuccursale").ToString)
      RecuQueries.Add("FKNumOperation", NumOperation.ToString)
      RecuQueries.Add("FKClient", dt(0)("FKClient").ToString)
      RecuQueries.Add("FKCodeSousCode", dt(0)("FKCodeSousCode").ToString)
      RecuQueries.Add("FKEmployer", User.ID.ToString)
      RecuQueries.Add("DateEffective", DateExtension.ToMysqlDateString(CDate(dt(0)("DateEff")))) 'le format dans DB est YMD or c'est le format utilisé dans ws.sendV3
      RecuQueries.Add("DateDemande", DateExtension.ToMysqlDateTimeString(mDeltek.G_DBConnection.GetCurrentDateTime))
      RecuQueries.Add("NoCheque", NoCheque)
      ' Invariant culture keeps a dot as decimal separator, so 12.5 is stored as "12.5" even where
      ' the current culture would give "12,5".
      RecuQueries.Add("Montant", Montant.ToString(System.Globalization.CultureInfo.InvariantCulture))

      Dim NumRecu = mDeltek.G_DBConnection.Insert("Recu", RecuQueries)
      Return Fusion(NumRecu, User.CodeLangueCourrante, Folder, File, extention, CleanFolder)

    End If

    Return "NotFound"

  End Function


  'Création d'un nouveau Recu
  'Parametre PKOperation
  Public Overloads Shared Function Fusion(PKRecu As Integer, Langue As String, folder As String, filestring As String, ByRef extention As String, Optional cleanFolder As Boolean = False) As String

    ' folder is concatenated directly, so it must end with a path separator for Recu\ to become a
    ' subfolder.
    Dim RecuFolder As String = folder & CurrentFolder
    Dim Connexion As cConnectDatabase = mDeltek.G_DBConnection
    Dim InfoStoreProcedure As String = "SP_V_InfoRecu"
    Dim dt = Connexion.GetDataTableFromStoredProcedure(InfoStoreProcedure, New Dictionary(Of String, Object) From {{"pWhere", "WHERE PKRecu = " & PKRecu}})


    If dt.Rows.Count > 0 Then

      ' Each row maps a template placeholder (ChampName) to a column name of the stored
      ' procedure's result per language; Langue must be FR or EN for the Display_ column used
      ' below to exist.
      Dim dtDisplay = mDeltek.G_DBConnection.GetDataTable("SELECT ChampName, Display_FR, Display_EN FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Recu'", False)


      Dim dr = dt.Rows(0)
      Dim Filename = "Receipt_For_Operation-" & dr("FKNumOperation").ToString


      If cleanFolder Then
        System.IO.Directory.CreateDirectory(RecuFolder)

        'On efface l'ensemble des "Recu"
        For Each _file As String In System.IO.Directory.GetFiles(RecuFolder)
          ' Files that cannot be deleted, such as ones still open, are left in place and the loop
          ' continues.
          Try
            System.IO.File.Delete(_file)
          Catch ex As IOException

          End Try
        Next
      End If

      Dim IsAddressRecuSecondaire = mDeltek.G_DBConnection.AddressRecuSecondaire(CInt(mDeltek.G_DBConnection.GetDataScalar("SELECT FKClient FROM Recu WHERE PKRecu = " & PKRecu, 0)))
      'Donner le libelle apres la Balise pour voir la transformation
      Dim ChampSecondaire As New List(Of String) From {"@VILLE@", "@RUE@", "@CPOSTAL@", "@PROVINCE@"}   'ChampSecondaire represente le fait que le champ doit être ajusté s'il possêde une adresse Secondaire... Présentement seulement pour les Evolutifs 
      For Each tmpDR As DataRow In dtDisplay.Rows
        Dim NomChampSecondaire As String = ""
        ' For the four address placeholders, a client with a secondary receipt address gets the
        ' column with Sec appended, so a Display_FR value of Ville reads column VilleSec.
        If IsAddressRecuSecondaire AndAlso ChampSecondaire.Contains(tmpDR("ChampName").ToString) Then NomChampSecondaire = "Sec"
        ' The value is escaped for the output format named by the extension without its dot, so
        ' .rtf becomes rtf.
        RemplaceTextInFile(filestring, tmpDR("ChampName").ToString, dr(tmpDR("Display_" & Langue).ToString & NomChampSecondaire).ToString.FusionEscape(extention.Replace(".", "")))
      Next

      Dim filePath As String = GetNextFileName(RecuFolder, Filename, extention, True, False)

      'Fichiers volumineux qui ne contiennent pas d'image 
      Dim tw As TextWriter
      ' RTF text is written in windows-1252, the flat OpenDocument formats as UTF-8 without a
      ' byte-order mark, and any other extension with the StreamWriter default; the comparison
      ' ignores case.
      If extention.ToUpper = ".RTF" Then
        tw = New StreamWriter(filePath, False, Encoding.GetEncoding("windows-1252"))
      ElseIf extention.ToUpper = ".FODT" Or extention.ToUpper = ".FODS" Then
        Dim utf8 As UTF8Encoding = New UTF8Encoding(False)
        tw = New StreamWriter(filePath, False, utf8)

      Else
        tw = New StreamWriter(filePath)
      End If

      Try
        tw.Write(filestring)
        tw.Flush()
      Finally
        tw.Close()
        tw.Dispose()
      End Try

      Return filePath

    End If

    Return "NotFound"
  End Function


End Class
