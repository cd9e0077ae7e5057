''' <summary>
''' Holds one date value and converts it between Date and text in several day, month and year
''' layouts, in French or English and in one of three letter cases, and also filters keystrokes for
''' a masked edit control while a date is typed. The outer class keeps the date, language, case and
''' current layout type, and hands layout-specific work to one private format object built by
''' fct_Date_Type_Cls. Changing TypeDate or FormatDate replaces that object, so its separator and
''' year length go back to the defaults for the new type. Text and ConvertirStringToDate parse
''' through StringToJour, StringToMois and StringToAn, then DateSerial. Text, ConvertirDateToString
''' and ColMySql2Format go the other way, the last one producing a MySQL expression. Keystroke
''' filtering runs through SaisieDate, which passes the control, the key code and a KeySending flag
''' to the format object's DateValidate.
''' </summary>
Public Class clsDate

    ''' <summary>
    ''' Layout codes in which JJ is the day, MM the month digits, MMM a three-letter month name, and
    ''' AAAA or AA a four- or two-digit year, matching the patterns DateType returns. The last three
    ''' members are aliases that share the values of YAMMJJ, JJMMMAA and JJMMMAAAA, so a Select Case
    ''' on the base members also matches them.
    ''' </summary>
    Public Enum Type_Date
        JJMMMAAAA = 1
        JJMMMAA = 2
        JJMMAAAA = 3
        JJMMAA = 4
        AAAAMMJJ = 5
        AAMMJJ = 6
        YAMMJJ = 7
        MMJJAAAA = 8
        MMJJAA = 9

        DATE_DL_DT6 = Type_Date.YAMMJJ
        DATE_SAISIE = Type_Date.JJMMMAA
        DATE_NAISSANCE = Type_Date.JJMMMAAAA
    End Enum
    ''' <summary>
    ''' The values equal the number of year digits. The format classes use them directly as string
    ''' lengths in Right, Left and Mid, and in the length sums of DateClipLen and DateLen.
    ''' </summary>
    Public Enum LenAnnee_Date
        AA = 2
        AAAA = 4
    End Enum
    ''' <summary>
    ''' The implicit values 0, 1 and 2 are used as the first index of the month-name table in
    ''' clsDateFormat_JJMMMAA. Their order must therefore match the rows LoadNomMois fills: names as
    ''' written, then lower case, then upper case.
    ''' </summary>
    Public Enum Case_Date
        dt_Normal
        dt_LCase
        dt_UCase
    End Enum
    ''' <summary>
    ''' Values 0 and 1 index the language layer of the month-name table, with French first.
    ''' NomMoisComplet treats any value other than dt_Francais as English.
    ''' </summary>
    Public Enum Lang_Date
        dt_Francais
        dt_Anglais
    End Enum
    ''' <summary>
    ''' Groups the layouts by field order only, because the year length is kept separately. The
    ''' FormatDate property maps each pair of Type_Date members onto one of these. YAMMJJ has no
    ''' member of its own and reads back as JJEMMMEAAAA.
    ''' </summary>
    Public Enum Format_Date
        JJEMMMEAAAA = 1
        JJEMMEAAAA = 2
        AAAAEMMEJJ = 3
        MMEJJEAAAA = 4
    End Enum


    ''' <summary>
    ''' The date held by the instance. Until it is set, it keeps the Date default of 1 January of
    ''' year 1. The month and year defaults of LongueurMois and NomMoisComplet read from it, and
    ''' SetADate, Seriale, the part setters and the Text setter overwrite it.
    ''' </summary>
    Private mvarDate_System As Date
    Private mvarDate_Case As Case_Date = Case_Date.dt_UCase
    Private mvarDate_Lang As Lang_Date = Lang_Date.dt_Francais
    Private mvarDate_Type As Type_Date
    ''' <summary>
    ''' Format object for mvarDate_Type. It alone carries the separator and the year length, so
    ''' replacing it through fct_Date_Type resets both.
    ''' </summary>
    Private mvarcls_Date_Format As clsDateFormat

    ''' <summary>
    ''' Starts as JJMMMAAAA with upper-case French names taken from the field initialisers. The
    ''' format object must exist before other members are used, because most of them call through
    ''' it.
    ''' </summary>
    Public Sub New()
        fct_Date_Type(Type_Date.JJMMMAAAA)
    End Sub

    ''' <summary>
    ''' Pairs a layout code with the format object built for it, so that fct_Date_Type_Cls can
    ''' return both, including the JJMMMAAAA code it substitutes for an unknown one.
    ''' </summary>
    Private Structure t_Set_Type
        Dim Type_Date As Type_Date
        Dim Format_Date As clsDateFormat
    End Structure

    ''' <summary>
    ''' Base of the per-layout formatters. It keeps the separator and year length, and parses text
    ''' in StringToDate by calling the three StringTo methods each subclass supplies. Output, SQL
    ''' generation, masks and keystroke handling are left to the subclasses.
    ''' </summary>
    Private MustInherit Class clsDateFormat
        ''' <summary>
        ''' Default separator, which every subclass except clsDateFormat_YAMMJJ keeps. The DateMask
        ''' and DateType strings in the subclasses are fixed literals with a hyphen and do not
        ''' follow this field.
        ''' </summary>
        Protected m_DateSeparateur As String = "-"
        Protected m_LenYear As LenAnnee_Date = LenAnnee_Date.AAAA
        ''' <summary>
        ''' Pads str on the right with underscores up to longueur characters, so that empty slots
        ''' look like the mask placeholders. A string that is already that long or longer is
        ''' returned unchanged. Example: ("5", 2) gives "5_".
        ''' </summary>
        Protected Function MettreSouligne(ByVal str As String, ByVal longueur As Integer) As String
            Dim i As Integer

            MettreSouligne = str
            For i = Len(str) To longueur - 1
                MettreSouligne = MettreSouligne & "_"
            Next i

        End Function
        ''' <summary>
        ''' Works only with the fixed positions the subclass parsers expect. DateSerial normalises
        ''' out-of-range parts instead of failing, so "31-04-2024" in JJ-MM-AAAA gives 1 May 2024.
        ''' The 100 that StringToMois returns for an unknown month name moves the result years
        ''' ahead, and ValidateDate is what rejects such input. Non-numeric day or year text makes
        ''' CType throw InvalidCastException.
        ''' </summary>
        Public Function StringToDate(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Date

            Dim i_Jour, i_Mois, i_Annee As Integer

            i_Jour = StringToJour(str_Date, e_Lang)
            i_Mois = StringToMois(str_Date, e_Lang)
            i_Annee = StringToAn(str_Date, e_Lang)

            Return DateSerial(i_Annee, i_Mois, i_Jour)

        End Function
        Public MustOverride Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
        Public MustOverride Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
        Public MustOverride Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
        Public MustOverride Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
        Public MustOverride Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
        Public MustOverride Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
        Public Property Separateur As String
            Get
                Return m_DateSeparateur
            End Get
            Set(value As String)
                m_DateSeparateur = value
            End Set
        End Property
        ''' <summary>
        ''' Hook run by the YearLen setter so that a subclass can force its own year length. Every
        ''' subclass here returns the value unchanged, except clsDateFormat_YAMMJJ, which always
        ''' answers AA.
        ''' </summary>
        Protected MustOverride Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
        Public Property YearLen As LenAnnee_Date
            Get
                Return m_LenYear
            End Get
            Set(value As LenAnnee_Date)
                m_LenYear = YearLenFormat(value)
            End Set
        End Property
        ''' <summary>
        ''' Keystroke filter called from SaisieDate while the user types into Mask. KeyAscii goes in
        ''' and out: setting it to 0 swallows the key, and any other value is left for the control
        ''' to handle. KeySending is raised while the routine writes into the control itself, and
        ''' the named-month handler checks it to choose between auto-completion and plain
        ''' validation.
        ''' </summary>
        Public MustOverride Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date)

        ''' <summary>
        ''' DateClipLen counts only the typed characters, while DateLen also counts the two
        ''' separators. DateMask is the edit mask pattern, and DateType is the readable pattern for
        ''' the given language.
        ''' </summary>
        Public MustOverride ReadOnly Property DateClipLen As Integer
        Public MustOverride ReadOnly Property DateLen As Integer
        Public MustOverride ReadOnly Property DateMask As String
        Default Public MustOverride ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String

    End Class
    ''' <summary>
    ''' Formatter for day, three-letter month name and year, used for both year lengths. The month
    ''' names come from a table filled in the constructor, and the keystroke handler completes the
    ''' month name as its letters are typed.
    ''' </summary>
    Private Class clsDateFormat_JJMMMAA
        Inherits clsDateFormat

        ''' <summary>
        ''' Month abbreviations indexed as (Case_Date, Lang_Date, month - 1). Row 2 holds the
        ''' upper-case names that StringToMois compares against.
        ''' </summary>
        Private m_MoisText(0 To 2, 0 To 1, 0 To 11) As String

        Public Sub New()
            LoadNomMois()
        End Sub
        ''' <summary>
        ''' Builds a MySQL expression that renders the date column s_Champ the way DateToString
        ''' would, with the month names inlined in a CASE so the database needs no locale. Example
        ''' with upper-case French names, "-" and a four-digit year: a stored 2024-03-05 comes back
        ''' as '05-MAR-2024'. s_Champ is pasted as-is into the text, so it must be a column name or
        ''' an expression.
        ''' </summary>
        Public Overrides Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
            Dim s_Annee As String
            Dim s_Mois As String
            Dim s_Jour As String
            Dim i As Integer

            ' Each pass prepends a WHEN, so the finished CASE lists month 12 first and month 1
            ' last, just before the ELSE. The order does not matter because each WHEN tests a
            ' distinct value. Any month outside 1 to 12 gives '---'.
            s_Mois = " ELSE '---' "
            For i = 1 To 12
                s_Mois = " WHEN " & i & " THEN '" & m_MoisText(e_Case, e_Lang, i - 1) & "' " & s_Mois
            Next i
            s_Mois = "CASE month(" & s_Champ & ") " & s_Mois & " END"

            ' The day gets a leading '0' below 10, so every row has two day characters before the
            ' separator.
            s_Jour = "if(day(" & s_Champ & ")<10, CONCAT('0' , day(" & s_Champ & ")),day(" & s_Champ & ") )"
            ' m_LenYear, cast to 2 or 4, keeps that many trailing digits of the year.
            s_Annee = "right(year(" & s_Champ & "), " & CType(m_LenYear, Integer) & ")"

            Return "CAST(CONCAT(" & s_Jour & " , '" & m_DateSeparateur & "' , " & s_Mois & " , '" & m_DateSeparateur & "' , " & s_Annee & ") AS CHAR)"

        End Function
        ''' <summary>
        ''' Output is the day padded to two digits, then the stored abbreviation in the requested
        ''' language and case, then the last m_LenYear digits of the year. For 5 March 2024 with a
        ''' two-digit year and English lower case, the result is "05-mar-24".
        ''' </summary>
        Public Overrides Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(DateAndTime.Day(dt_Date), "00") & m_DateSeparateur & MonthToString(Month(dt_Date), e_Lang, e_Case) & m_DateSeparateur & Microsoft.VisualBasic.Right(Year(dt_Date).ToString, m_LenYear)
        End Function
        ''' <summary>
        ''' Answers whether typing CarTape after the month prefix MotADate still spells the start of
        ''' some month name in the given language and case. Callers pass the prefix upper-cased, and
        ''' the name side is upper-cased too, so the stored case does not matter. Example in
        ''' English: prefix "J" with key "U" fits "Jun" and "Jul", giving True, while prefix "J"
        ''' with key "X" gives False.
        ''' </summary>
        Private Function EstValideCle(ByVal CarTape As Integer, ByVal MotADate As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As Boolean
            Dim DateS As String
            Dim Monthes As String
            Dim TabNomMois() As String, TabNomMoisAFormer() As String
            Dim LongMot As Integer, j As Integer

            Monthes = ""
            For j = 1 To 12
                If Monthes <> "" Then
                    Monthes = Monthes & vbTab
                End If
                Monthes = Monthes & m_MoisText(e_Case, e_Lang, j - 1)
            Next j

            TabNomMoisAFormer = Split(Monthes, vbTab)
            TabNomMois = Split(Monthes, vbTab)

            LongMot = Len(MotADate)

            For Each DateS In TabNomMois
                If UCase(Mid$(DateS, 1, LongMot)) = MotADate _
                   And UCase(Chr(CarTape)) = UCase(Mid$(DateS, LongMot + 1, 1)) Then
                    EstValideCle = True
                    Exit Function
                End If
            Next
            For Each DateS In TabNomMoisAFormer
                If UCase(Mid$(DateS, 1, LongMot)) = MotADate _
                   And UCase(Chr(CarTape)) = UCase(Mid$(DateS, LongMot + 1, 1)) Then
                    EstValideCle = True
                    Exit Function
                End If
            Next

            EstValideCle = False
        End Function
        ''' <summary>
        ''' Turns the control's text into the caret position just after the last typed character of
        ''' the ##-???-#### layout. Underscores, hyphens, spaces and the separator are removed, then
        ''' one position is added for each separator already passed. Counts 0 and 1 stay as they
        ''' are, counts 6 to 9 gain 2, and the other counts gain 1. Example: "05-JAN-____" leaves
        ''' "05JAN", length 5, which gives 6.
        ''' </summary>
        Private Function LenDate(ByVal Text As String) As Integer
            Text = Replace(Text, "_", "")
            Text = Replace(Text, "-", "")
            Text = Replace(Text, " ", "")
            Text = Replace(Text, m_DateSeparateur, "")

            Select Case Len(Text)
                Case 0, 1
                    LenDate = Len(Text)
                Case 6 To 9
                    LenDate = Len(Text) + 2
                Case Else
                    LenDate = Len(Text) + 1
            End Select
        End Function
        ''' <summary>
        ''' i_Month must be 1 to 12, because it becomes an index from 0 to 11. Other values raise
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Overrides Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return m_MoisText(e_Case, e_Lang, i_Month - 1)
        End Function
        ''' <summary>
        ''' Fills both language layers of m_MoisText with the names as written, in lower case and in
        ''' upper case. UCase keeps the accents, so French upper case gives "FÉV", "AOÛ" and "DÉC".
        ''' </summary>
        Private Sub LoadNomMois()

            Dim Monthes() As String
            Dim i As Integer

            Monthes = {"Jan", "Fév", "Mar", "Avr", "Mai", "Jun",
                        "Jul", "Aoû", "Sep", "Oct", "Nov", "Déc"}

            For i = 0 To 11
                m_MoisText(0, 0, i) = Monthes(i)
                m_MoisText(1, 0, i) = LCase(Monthes(i))
                m_MoisText(2, 0, i) = UCase(Monthes(i))
            Next i

            Monthes = {"Jan", "Feb", "Mar", "Apr", "May", "Jun",
                        "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
            For i = 0 To 11
                m_MoisText(0, 1, i) = Monthes(i)
                m_MoisText(1, 1, i) = LCase(Monthes(i))
                m_MoisText(2, 1, i) = UCase(Monthes(i))
            Next i

        End Sub
        ''' <summary>
        ''' Two-digit years pivot at 80: "81" to "99" become 1981 to 1999, and "00" to "80" become
        ''' 2000 to 2080. Four-digit years are used as read.
        ''' </summary>
        Public Overrides Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Annee As String, i_Annee As Integer
            s_Annee = Right(str_Date, m_LenYear)
            i_Annee = CType(s_Annee, Integer)

            If m_LenYear = LenAnnee_Date.AA Then
                If i_Annee > 80 Then
                    i_Annee = i_Annee + 1900
                Else
                    i_Annee = i_Annee + 2000
                End If
            End If
            Return i_Annee
        End Function
        ''' <summary>
        ''' The day is always the first two characters, so a single-digit day needs a leading zero
        ''' in the text.
        ''' </summary>
        Public Overrides Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Jour As String
            s_Jour = Left(str_Date, 2)
            Return CType(s_Jour, Integer)
        End Function
        Public Overrides Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Mois As String, i_Mois As Integer, c As Integer
            ' Reads the three letters after the day and the separator, for example "MAR" from
            ' "05-MAR-2024". The first loop tries only the requested language. If nothing matches,
            ' the second loop accepts either language, so "AUG" still gives 8 under French. With
            ' no match at all the result stays 100, which LongueurMois and NomMoisComplet treat as
            ' no month and EstValideDate rejects as greater than 12.
            s_Mois = Mid(str_Date, 3 + Len(m_DateSeparateur), 3)
            i_Mois = 100
            For c = 1 To 12
                If UCase(s_Mois) = m_MoisText(2, e_Lang, c - 1) Then
                    i_Mois = c
                    Exit For
                End If
            Next c
            If i_Mois = 0 Or i_Mois = 100 Then
                For c = 1 To 12
                    If UCase(s_Mois) = m_MoisText(2, Lang_Date.dt_Francais, c - 1) _
                       Or UCase(s_Mois) = m_MoisText(2, Lang_Date.dt_Anglais, c - 1) Then
                        i_Mois = c
                        Exit For
                    End If
                Next c
            End If
            Return i_Mois
        End Function
        Protected Overrides Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
            Return value
        End Function
        ''' <summary>
        ''' Forwards to SaisieDate_p, which may call itself while handling a digit followed by a
        ''' letter.
        ''' </summary>
        Public Overrides Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)
            SaisieDate_p(KeyAscii, Mask, KeySending, e_Lang, e_Case)
        End Sub
        ''' <summary>
        ''' Key handler for the JJ-MMM-AAAA and JJ-MMM-AA masks, switched on the caret position
        ''' Mask.SelStart. Positions 0 and 1 are the day digits, 3 to 5 the month letters, and 7 and
        ''' 8 the start of the year. At positions 3 to 5 the routine writes the completed text into
        ''' the control itself, consumes the key and raises KeySending around each write; when
        ''' KeySending is already True, those positions only check the key with EstValideCle. Mask
        ''' is late-bound, so it must expose SelStart, SelLength, SelText, Text, ClipText and Mask.
        ''' </summary>
        Private Sub SaisieDate_p(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)

            Dim TabValDate() As String
            Dim DateS As String
            Dim j As Integer
            Dim S As String
            Dim c As String
            Dim typeControl As Type_Date

            ' The year length picks which of the two Select branches below runs. The two branches
            ' differ only in the year shortcuts at positions 7 and 8.
            If m_LenYear <= LenAnnee_Date.AA Then
                typeControl = BelmeRen.clsDate.Type_Date.JJMMMAA
            Else
                typeControl = BelmeRen.clsDate.Type_Date.JJMMMAAAA
            End If
            Dim Mois As String
            Dim NbrMotADate As Integer
            Dim MotADate As String
            Dim GoodDate As Boolean
            Dim Monthes As String
            Dim TabNomMois() As String
            Dim caracterPresedente As String
            Dim carateresInitiales As String
            Dim tabValeursPorposition() As String = {""}

            'Si c'est une entrée de texte par l'utilisateur alors récuperer la valeur de la taouche entrée
            If Mask.SelStart = 3 _
               Or Mask.SelStart = 4 _
               Or Mask.SelStart = 5 _
               Then

                ' A key typed at a month position is turned to upper case and written back into
                ' KeyAscii, so the control also receives the upper-case letter if the key is let
                ' through.
                c = UCase(Chr(KeyAscii))
                KeyAscii = Asc(c)
            End If

            'Charger la constante Monthes avec tous les mois
            Monthes = ""

            ' TabNomMois holds the twelve names in the instance's language and case. The position
            ' handlers compare the key against these names.
            For j = 0 To 11
                If Monthes <> "" Then
                    Monthes = Monthes & vbTab
                End If
                Monthes = Monthes & m_MoisText(e_Case, e_Lang, j)
            Next j

            'TabNomMois contient tous les mois
            TabNomMois = Split(Monthes, vbTab)

            'Si la touche enfoncée n'est pas valide
            If KeyAscii = 0 Then
                Exit Sub
            End If

            'Si la position n'est ni 7 ni 8 et que la touche enfoncée est la touche 6, on sort
            If Mask.SelStart <> 7 _
                And Mask.SelStart <> 8 _
                And KeyAscii = 6 Then
                Exit Sub
            End If

            ' Key code 2 is handled by the Else branch at the end, and every other code goes
            ' through the position handlers.
            If Chr(KeyAscii) <> Chr(2) Then
                Select Case typeControl
                    Case Type_Date.JJMMMAAAA
                        Select Case Mask.SelStart

                            Case Is = 0 '1er  chiffre JJ
                                ' Position 0 accepts digits only.
                                If Not IsNumeric(Chr(KeyAscii)) Then
                                    KeyAscii = 0
                                End If

                            Case Is = 1 '2eme chiffre JJ

                                ' For the second day digit, a first digit of 4 to 9 blocks any
                                ' further digit, and 0 followed by 0 is refused. After a first
                                ' digit of 0 a letter is refused too, so "0J" cannot start a
                                ' month. The check at the end of this case refuses 32 to 39.
                                If IsNumeric(Chr(KeyAscii)) _
                                    And (Left(Mask.ClipText, 1) Like "[4-9]" _
                                         Or (Left(Mask.ClipText, 1) = "0" _
                                             And CStr(Chr(KeyAscii)) = "0")) Then
                                    KeyAscii = 0
                                End If

                                If Not IsNumeric(Chr(KeyAscii)) _
                                   And Left(Mask.ClipText, 1) = "0" Then
                                    KeyAscii = 0
                                End If

                                ' A letter typed as the second character means the day has one
                                ' digit. The routine rewrites the day with a leading zero, moves
                                ' the caret with LenDate, and calls itself so that the same key is
                                ' handled as the first month letter. Example: "5" then "J" gives
                                ' "05" and caret 3, and the recursive call then treats "J" at
                                ' position 3.
                                If Not KeySending Then
                                    For Each DateS In TabNomMois
                                        If Left(DateS, 1) = UCase(Chr(KeyAscii)) Then
                                            'Simulation de la transformation d'un chiffre en date
                                            carateresInitiales = Mask.Mask
                                            S = Left(Mask.ClipText, 1)
                                            ' The field is emptied with its mask temporarily
                                            ' removed, the mask is put back, and the kept
                                            ' characters are inserted again from position 0. The
                                            ' same sequence recurs in each completion step below.
                                            Mask.Mask = ""
                                            Mask.Text = ""

                                            Mask.Mask = carateresInitiales
                                            Mask.SelStart = 0
                                            KeySending = True
                                            S = "0" & S
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                            KeySending = False

                                            SaisieDate_p(KeyAscii, Mask, KeySending, e_Lang, e_Case)

                                            ' The recursive call has already dealt with the month
                                            ' letter, so the original key is swallowed here.
                                            KeyAscii = 0
                                            Exit Sub
                                        End If
                                    Next
                                End If

                                ' With a first day digit of 3, only 0 and 1 may follow.
                                If Left(Mask.Text, 1) = "3" _
                                   And Chr(KeyAscii) Like "[2-9]" Then
                                    KeyAscii = 0
                                End If

                            Case Is = 3 'Premier Chiffre Mois
                                ' For the first month letter, every month name that begins with
                                ' the key is collected, and the first hit also rewrites the
                                ' control with that letter appended to ClipText. If the key
                                ' matches no name, nothing is written and the key is still
                                ' consumed.
                                If Not KeySending Then
                                    NbrMotADate = 0
                                    For Each DateS In TabNomMois
                                        If Left(DateS, 1) = UCase(Chr(KeyAscii)) Then
                                            If NbrMotADate = 0 Then
                                                caracterPresedente = Mask.Mask 'sauvegarde caractères entrés par l'utilisateurs
                                                S = Mask.ClipText & Left(DateS, 1)
                                                Mask.Mask = "" 'suppression des caratères affichés
                                                Mask.Text = ""

                                                Mask.Mask = caracterPresedente
                                                Mask.SelStart = 0
                                                KeySending = True
                                                Mask.SelText = S
                                                Mask.SelStart = LenDate(Mask.Text)
                                                KeySending = False
                                                'Ajoute la nouvelle valeur au tableau de valeurs
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)

                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            Else
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            End If
                                        End If
                                    Next DateS


                                    ' With several candidates, the second letter is filled in only
                                    ' when all of them share it. Example with French upper case:
                                    ' "M" gives MAR and MAI, both with A, so "A" is added. "J"
                                    ' gives JAN, JUN and JUL, which differ, so the user must type
                                    ' the second letter.
                                    If NbrMotADate > 1 Then 'progression auto si plus d'un mois possible
                                        GoodDate = False
                                        For Each DateS In tabValeursPorposition
                                            If UCase(Mid(DateS, 2, 1)) = UCase(Mid(tabValeursPorposition(LBound(tabValeursPorposition)), 2, 1)) Then 'on compare le deuxieme caractère pour pouvoir detrminer si une valeure respecte
                                                ' la deuxieme valeure de la premiere valeur possible si une valeur ne respecte pas donne la possibilité à l'utilisateur d'entrer un
                                                'autre caractère
                                                GoodDate = True
                                            Else
                                                GoodDate = False
                                                Exit For
                                            End If
                                        Next DateS

                                        If GoodDate Then 'si ok alors ajout du second caractère pour terminer le mois en cours
                                            Mask.SelStart = 4
                                            S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 2, 1)) 'on prend le dernier caractere ajouté pour permettre a l'utilisateur de rentrer à taton
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                        End If
                                    ElseIf NbrMotADate = 1 Then 'nbrmois date =1 si il n'y a qu'une date possible
                                        Mask.SelStart = 4
                                        S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 2, 2))
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text) + 1
                                    End If


                                    KeyAscii = 0
                                    Exit Sub
                                Else

                                    'Contrôle du mois saisi (All/jan/fev/mar/avr/mai.... Jun/feb/dec...)
                                    If Not EstValideCle(KeyAscii, "", e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If

                            Case Is = 4 'Second Chiffre Mois
                                ' For the second month letter, a name qualifies when its first two
                                ' letters are the first month letter already entered (the third
                                ' ClipText character, after the two day digits) followed by the
                                ' key.
                                If Not KeySending Then
                                    NbrMotADate = 0 'variable pour les mois possibles
                                    For Each DateS In TabNomMois
                                        If UCase(Left(DateS, 2)) = UCase(Mid(Mask.ClipText, 3, 1)) _
                                           & UCase(Chr(KeyAscii)) Then
                                            If NbrMotADate = 0 Then
                                                'Simulation de la transformation d'un chiffre en date
                                                carateresInitiales = Mask.Mask
                                                S = Mask.ClipText & Chr(KeyAscii)
                                                Mask.Mask = "" 'suppression des caratères affichés
                                                Mask.Text = ""

                                                Mask.Mask = carateresInitiales
                                                Mask.SelStart = 0
                                                KeySending = True

                                                Mask.SelText = S
                                                Mask.SelStart = LenDate(Mask.Text)
                                                KeySending = False
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS


                                                NbrMotADate = NbrMotADate + 1 'incrementation du nombre de mois possibles
                                            Else
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            End If
                                        End If
                                    Next DateS

                                    ' With several candidates, the third letter is added only when
                                    ' all of them share it; a single candidate gets its third
                                    ' letter directly. Example in English: after "J", the key "A"
                                    ' leaves only Jan and adds "N", while the key "U" leaves Jun
                                    ' and Jul, which differ, so nothing is added.
                                    If NbrMotADate > 1 Then 'progression auto si plus d'un mois possible
                                        GoodDate = True 'variable pour la bonne date
                                        For Each DateS In tabValeursPorposition 'boucle dans le tableau du mois
                                            If UCase(Mid(DateS, 3, 1)) = UCase(Mid(tabValeursPorposition(LBound(tabValeursPorposition)), 3, 1)) Then ' on compare le 3eme caracètre donc le dernier des mois(abv d trois lettres)pour voir si
                                                'il y a une autre valeur possible
                                                GoodDate = True
                                            Else
                                                GoodDate = False
                                                Exit For
                                            End If
                                        Next DateS

                                        If GoodDate Then 'si il y a une autre possibilité alors on lance la progression auto
                                            Mask.SelStart = 5                'passe au dernier champ à traiter
                                            S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 3, 1))
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)    'passe au champ suivant (Année) après le mois
                                        End If
                                    ElseIf NbrMotADate = 1 Then 'lancement de la pronénisation en entierement la date

                                        Mask.SelStart = 5
                                        S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 3, 1))
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                    End If

                                    KeyAscii = 0
                                    Exit Sub
                                Else
                                    'Contrôle du mois saisi
                                    If Not EstValideCle(KeyAscii, UCase(Mid(Mask.Text, 4, 1)), e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If

                            Case Is = 5 'Premier Chiffre Annee
                                ' For the third month letter, only a full three-letter match is
                                ' written back. The key is consumed whether or not it matched, so
                                ' a third letter that fits no month simply disappears.
                                If Not KeySending Then
                                    NbrMotADate = 0
                                    For Each DateS In TabNomMois
                                        If UCase(Left(DateS, 3)) = UCase(Mid(Mask.ClipText, 3, 2)) _
                                           & UCase(Chr(KeyAscii)) Then
                                            'Simulation de la transformation d'un chiffre en date
                                            caracterPresedente = Mask.Mask
                                            S = Mask.ClipText & Chr(KeyAscii)
                                            Mask.Mask = "" 'suppression des caratères affichés
                                            Mask.Text = ""

                                            Mask.Mask = caracterPresedente
                                            Mask.SelStart = 0
                                            KeySending = True
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                            KeySending = False
                                        End If
                                    Next DateS

                                    KeyAscii = 0
                                    Exit Sub
                                Else
                                    'Contrôle du mois saisi
                                    If Not EstValideCle(KeyAscii, UCase(Mid(Mask.Text, 4, 2)), e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If

                            ' At position 7, key code 6 with a complete day and month (5 clip
                            ' characters) writes in the current four-digit year.
                            Case Is = 7 'Fin
                                If KeyAscii = 6 Then
                                    If Len(Mask.ClipText) = 5 Then
                                        KeySending = True
                                        S = CStr((Year(Now())))
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    End If
                                End If

                            ' At position 8, key code 6 acts when the six clip characters end with
                            ' a 0 as the first year digit. The three remaining digits are "000" up
                            ' to the year 2000 and otherwise the last three digits of the current
                            ' year, for example "024" in 2024.
                            Case Is = 8
                                If Not KeySending And KeyAscii = 6 _
                                   And Right(Mask.ClipText, 1) = "0" And Len(Mask.ClipText) = 6 Then
                                    If Year(Now()) <= 2000 Then
                                        KeySending = True
                                        S = "000"
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    Else
                                        KeySending = True
                                        S = Right(CStr(Year(Now())), 3)
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    End If
                                    KeyAscii = 0
                                End If
                        End Select
                    ' Same steps as the four-digit branch. Only the year shortcuts at positions 7
                    ' and 8 differ, writing two digits and one digit.
                    Case Type_Date.JJMMMAA
                        Select Case Mask.SelStart

                            Case Is = 0 '1er  chiffre JJ
                                If Not IsNumeric(Chr(KeyAscii)) Then
                                    KeyAscii = 0
                                End If

                            Case Is = 1 '2eme chiffre JJ

                                If IsNumeric(Chr(KeyAscii)) _
                                    And (Left(Mask.ClipText, 1) Like "[4-9]" _
                                         Or (Left(Mask.ClipText, 1) = "0" _
                                             And CStr(Chr(KeyAscii)) = "0")) Then
                                    KeyAscii = 0
                                End If

                                If Not IsNumeric(Chr(KeyAscii)) _
                                   And Left(Mask.ClipText, 1) = "0" Then
                                    KeyAscii = 0
                                End If

                                If Not KeySending Then
                                    For Each DateS In TabNomMois
                                        If Left(DateS, 1) = UCase(Chr(KeyAscii)) Then
                                            'Simulation de la transformation d'un chiffre en date
                                            carateresInitiales = Mask.Mask
                                            S = Left(Mask.ClipText, 1)
                                            Mask.Mask = ""
                                            Mask.Text = ""

                                            Mask.Mask = carateresInitiales
                                            Mask.SelStart = 0
                                            KeySending = True
                                            S = "0" & S
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                            KeySending = False

                                            SaisieDate_p(KeyAscii, Mask, KeySending, e_Lang, e_Case)

                                            KeyAscii = 0
                                            Exit Sub
                                        End If
                                    Next
                                End If

                                If Left(Mask.Text, 1) = "3" _
                                   And Chr(KeyAscii) Like "[2-9]" Then
                                    KeyAscii = 0
                                End If

                            Case Is = 3 'Premier Chiffre Mois
                                If Not KeySending Then
                                    NbrMotADate = 0
                                    For Each DateS In TabNomMois
                                        If Left(DateS, 1) = UCase(Chr(KeyAscii)) Then
                                            If NbrMotADate = 0 Then
                                                'Simulation de la transformation d'un chiffre en date
                                                carateresInitiales = Mask.Mask
                                                S = Mask.ClipText & Left(DateS, 1)
                                                Mask.Mask = "" 'suppression des caratères affichés
                                                Mask.Text = ""

                                                Mask.Mask = carateresInitiales
                                                Mask.SelStart = 0
                                                KeySending = True
                                                Mask.SelText = S
                                                Mask.SelStart = LenDate(Mask.Text)
                                                KeySending = False

                                                ReDim Preserve tabValeursPorposition(NbrMotADate)

                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            Else

                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            End If
                                        End If
                                    Next DateS

                                    If NbrMotADate > 1 Then 'progression auto si plus d'un mois possible


                                        GoodDate = False
                                        For Each DateS In tabValeursPorposition


                                            If UCase(Mid(DateS, 2, 1)) = UCase(Mid(tabValeursPorposition(LBound(tabValeursPorposition)), 2, 1)) Then 'on compare le deuxieme caractère pour pouvoir detrminer si une valeure respecte
                                                ' la deuxieme valeure de la premiere valeur possible si une valeur ne respecte pas donne la possibilité à l'utilisateur d'entrer un
                                                'autre caractère
                                                GoodDate = True
                                            Else
                                                GoodDate = False
                                                Exit For
                                            End If
                                        Next DateS

                                        If GoodDate Then 'si ok alors ajout du second caractère pour terminer le mois en cours
                                            Mask.SelStart = 4
                                            S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 2, 1)) 'on prend le dernier caractere ajouté pour permettre a l'utilisateur de rentrer à taton
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                        End If
                                    ElseIf NbrMotADate = 1 Then 'nbrmois date =1 si il n'y a qu'une date possible
                                        Mask.SelStart = 4
                                        S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 2, 2))
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text) + 1
                                    End If


                                    KeyAscii = 0
                                    Exit Sub
                                Else
                                    'Contrôle du mois saisi (All/jan/fev/mar/avr/mai.... Jun/feb/dec...)
                                    If Not EstValideCle(KeyAscii, "", e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If


                            Case Is = 4 'Second Chiffre Mois
                                If Not KeySending Then
                                    NbrMotADate = 0 'variable pour les mois possibles
                                    For Each DateS In TabNomMois
                                        If UCase(Left(DateS, 2)) = UCase(Mid(Mask.ClipText, 3, 1)) _
                                           & UCase(Chr(KeyAscii)) Then
                                            If NbrMotADate = 0 Then
                                                'Simulation de la transformation d'un chiffre en date
                                                carateresInitiales = Mask.Mask
                                                S = Mask.ClipText & Chr(KeyAscii)
                                                Mask.Mask = "" 'suppression des caratères affichés
                                                Mask.Text = ""

                                                Mask.Mask = carateresInitiales
                                                Mask.SelStart = 0
                                                KeySending = True

                                                Mask.SelText = S
                                                Mask.SelStart = LenDate(Mask.Text)
                                                KeySending = False
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS


                                                NbrMotADate = NbrMotADate + 1 'incrementation du nombre de mois possibles
                                            Else
                                                ReDim Preserve tabValeursPorposition(NbrMotADate)
                                                tabValeursPorposition(UBound(tabValeursPorposition)) = DateS
                                                NbrMotADate = NbrMotADate + 1
                                            End If
                                        End If
                                    Next DateS

                                    If NbrMotADate > 1 Then 'progression auto si plus d'un mois possible
                                        GoodDate = True 'variable pour la bonne date
                                        For Each DateS In tabValeursPorposition 'boucle dans le tableau du mois
                                            If UCase(Mid(DateS, 3, 1)) = UCase(Mid(tabValeursPorposition(LBound(tabValeursPorposition)), 3, 1)) Then ' on compare le 3eme caracètre donc le dernier des mois(abv d trois lettres)pour voir si
                                                'il y a une autre valeur possible
                                                GoodDate = True
                                            Else
                                                GoodDate = False
                                                Exit For
                                            End If
                                        Next DateS

                                        If GoodDate Then 'si il y a une autre possibilité alors on lance la progression auto
                                            Mask.SelStart = 5                'passe au dernier champ à traiter
                                            S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 3, 1))
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)    'passe au champ suivant (Année) après le mois
                                        End If
                                    ElseIf NbrMotADate = 1 Then 'lancement de la pronénisation en entierement la date

                                        Mask.SelStart = 5
                                        S = UCase(Mid(tabValeursPorposition(UBound(tabValeursPorposition)), 3, 1))
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                    End If

                                    KeyAscii = 0
                                    Exit Sub
                                Else
                                    'Contrôle du mois saisi
                                    If Not EstValideCle(KeyAscii, UCase(Mid(Mask.Text, 4, 1)), e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If

                            Case Is = 5 'Premier Chiffre Annee

                                If Not KeySending Then
                                    NbrMotADate = 0
                                    For Each DateS In TabNomMois
                                        If UCase(Left(DateS, 3)) = UCase(Mid(Mask.ClipText, 3, 2)) _
                                           & UCase(Chr(KeyAscii)) Then
                                            'Simulation de la transformation d'un chiffre en date
                                            carateresInitiales = Mask.Mask
                                            S = Mask.ClipText & Chr(KeyAscii)
                                            Mask.Mask = "" 'suppression des caratères affichés
                                            Mask.Text = ""

                                            Mask.Mask = carateresInitiales
                                            Mask.SelStart = 0
                                            KeySending = True
                                            Mask.SelText = S
                                            Mask.SelStart = LenDate(Mask.Text)
                                            KeySending = False
                                        End If
                                    Next DateS

                                    KeyAscii = 0
                                    Exit Sub
                                Else
                                    'Contrôle du mois saisi
                                    If Not EstValideCle(KeyAscii, UCase(Mid(Mask.Text, 4, 2)), e_Lang, e_Case) Then
                                        KeyAscii = 0
                                    End If
                                End If

                            ' In the two-digit layout, key code 6 at position 7 writes the last
                            ' two digits of the current year, for example "24" in 2024.
                            Case Is = 7 'Fin
                                If KeyAscii = 6 Then
                                    If Len(Mask.ClipText) = 5 Then
                                        KeySending = True
                                        S = Right(CStr(Year(Now())), 2)
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    End If
                                End If

                            ' At position 8, a leading 0 is completed with "0" up to the year
                            ' 2000, and otherwise with the last digit of the current year.
                            Case Is = 8
                                If Not KeySending And KeyAscii = 6 _
                                   And Right(Mask.ClipText, 1) = "0" And Len(Mask.ClipText) = 6 Then
                                    If Year(Now()) <= 2000 Then
                                        KeySending = True
                                        S = "0"
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    Else
                                        KeySending = True
                                        S = Right(CStr(Year(Now())), 1)
                                        Mask.SelText = S
                                        Mask.SelStart = LenDate(Mask.Text)
                                        KeySending = False
                                    End If
                                    KeyAscii = 0
                                End If
                        End Select

                End Select
            Else
                ' Key code 2 acts only at position 7. The first seven positions are selected and
                ' overwritten with the first two characters of the text, and the caret is set to
                ' 3, the first month position.
                If Mask.SelStart = 7 Then
                    KeySending = True
                    Mask.SelStart = 4
                    Mask.SelStart = 0
                    Mask.SelLength = 7
                    Mask.SelText = Left(Mask.Text, 2)
                    Mask.SelStart = 3
                    KeyAscii = 0
                    KeySending = False
                End If
            End If
        End Sub
        ''' <summary>
        ''' 5 for the day and month letters plus the year digits, giving 7 or 9. DateLen adds the
        ''' two separators, so "05-JAN-2024" counts 11.
        ''' </summary>
        Public Overrides ReadOnly Property DateClipLen As Integer
            Get
                Return 5 + m_LenYear
            End Get
        End Property

        Public Overrides ReadOnly Property DateLen As Integer
            Get
                Return 5 + m_LenYear + 2 * Len(m_DateSeparateur)
            End Get
        End Property


        ''' <summary>
        ''' English patterns use D, M and Y, French ones J, M and A. The year part shrinks to two
        ''' letters whenever m_LenYear is AA.
        ''' </summary>
        Default Public Overrides ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String
            Get
                If e_Lang = Lang_Date.dt_Anglais Then
                    If m_LenYear <= LenAnnee_Date.AA Then
                        Return "DD-MMM-YY"
                    End If
                    Return "DD-MMM-YYYY"
                End If
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "JJ-MMM-AA"
                End If
                Return "JJ-MMM-AAAA"
            End Get
        End Property
        ''' <summary>
        ''' The three middle slots take the month letters, and the year part has as many slots as
        ''' m_LenYear.
        ''' </summary>
        Public Overrides ReadOnly Property DateMask As String
            Get
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "##-???-##"
                End If
                Return "##-???-####"
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Formatter for a two-digit day, a two-digit month and the year. Parsing relies on fixed
    ''' positions, so every field must carry its leading zero.
    ''' </summary>
    Private Class clsDateFormat_JJMMAA
        Inherits clsDateFormat

        ''' <summary>
        ''' Same shape as the named-month version but with a zero-padded month number, so 2024-03-05
        ''' becomes '05-03-2024' with the defaults.
        ''' </summary>
        Public Overrides Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
            Dim s_Annee As String
            Dim s_Mois As String
            Dim s_Jour As String

            ' s_Jour is the zero-padded day and s_Annee the year; month and day are padded the same
            ' way.
            s_Jour = "if(day(" & s_Champ & ")<10, CONCAT('0' , day(" & s_Champ & ")),day(" & s_Champ & ") )"
            s_Annee = "right(year(" & s_Champ & "), " & CType(m_LenYear, Integer) & ")"
            s_Mois = "if(month(" & s_Champ & ")<10, CONCAT('0' , month(" & s_Champ & ")),month(" & s_Champ & ") )"

            Return "CAST(CONCAT(" & s_Jour & " , '" & m_DateSeparateur & "' , " & s_Mois & " , '" & m_DateSeparateur & "' , " & s_Annee & ") AS CHAR)"

        End Function
        ''' <summary>
        ''' MonthToString here returns the two-digit number, so the output is, for example,
        ''' "05-03-24" with a two-digit year. Language and case have no effect.
        ''' </summary>
        Public Overrides Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(DateAndTime.Day(dt_Date), "00") & m_DateSeparateur & MonthToString(Month(dt_Date), e_Lang, e_Case) & m_DateSeparateur & Microsoft.VisualBasic.Right(Year(dt_Date).ToString, m_LenYear)
        End Function
        Public Overrides Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(i_Month, "00").ToString
        End Function
        ''' <summary>
        ''' Uses the same pivot at 80 as the named-month layout: "80" gives 2080 and "81" gives
        ''' 1981.
        ''' </summary>
        Public Overrides Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Annee As String, i_Annee As Integer
            s_Annee = Microsoft.VisualBasic.Right(str_Date, m_LenYear)
            i_Annee = CType(s_Annee, Integer)

            If m_LenYear = LenAnnee_Date.AA Then
                If i_Annee > 80 Then
                    i_Annee = i_Annee + 1900
                Else
                    i_Annee = i_Annee + 2000
                End If
            End If
            Return i_Annee

        End Function
        Public Overrides Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Jour As String
            s_Jour = Microsoft.VisualBasic.Left(str_Date, 2)
            Return CType(s_Jour, Integer)
        End Function
        Public Overrides Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Mois As String
            ' The month sits right after the two day digits and the separator, at position 4 in
            ' "05-03-2024".
            s_Mois = Mid(str_Date, 3 + Len(m_DateSeparateur), 2)
            Return CType(s_Mois, Integer)
        End Function
        Protected Overrides Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
            Return value
        End Function
        ''' <summary>
        ''' Rebuilds the whole text on each digit instead of letting the control insert it. The key
        ''' is appended to ClipText, the digits are split into day, month and year by position,
        ''' padded and range-checked, and written back with underscores in empty slots; the caret is
        ''' then placed after the last filled part. Non-digit keys and key code 6 leave the routine
        ''' with KeyAscii unchanged, so the control handles them itself.
        ''' </summary>
        Public Overrides Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)
            If KeyAscii = 0 Then Exit Sub
            If KeyAscii = 6 Then Exit Sub
            If Not IsNumeric(Chr(KeyAscii)) Then Exit Sub
            Dim ClipText As String

            ClipText = Mask.ClipText & Chr(KeyAscii)

            ' With the caret at 0 and no empty slot left, a full date is being overwritten, so
            ' typing starts again from this one digit.
            If Mask.SelStart = 0 _
               And InStr(Mask.Text, "_") = 0 _
               Then
                ClipText = Chr(KeyAscii)
            End If

            Dim SaisieAnnee As String
            Dim SaisieMois As String
            Dim SaisieJour As String
            Dim Position As Integer

            ' The positions assume a two-digit day and month before the year: "12051" splits into
            ' day "12", month "05" and year "1".
            SaisieAnnee = Mid(ClipText, 5, m_LenYear)
            SaisieMois = Mid(ClipText, 3, 2)
            SaisieJour = Mid(ClipText, 1, 2)

            ' A lone month digit above 1 cannot start 10 to 12, so it becomes "0" plus the digit
            ' ("5" gives "05"). Two digits above 12 reject the key and leave the control as it
            ' was. "00" passes here.
            Select Case Len(SaisieMois)
                Case 0 'Si pas de mois on attend
                Case 1 '1 saisie on complete le mois par 0
                    If CInt(SaisieMois) > 1 Then SaisieMois = "0" & SaisieMois
                Case 2 'Deux saisie on vérifie que le mois est plus petit que 12
                    If CInt(SaisieMois) > 12 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            ' A lone day digit above 3 is padded the same way ("7" gives "07"), and two digits
            ' above 31 reject the key. The day is not checked against the month length here;
            ' ValidateDate does that.
            Select Case Len(SaisieJour)
                Case 0 'Si pas de jour on attend
                Case 1 '1 saisie on complete le jour par 0
                    If CInt(SaisieJour) > 3 Then SaisieJour = "0" & SaisieJour
                Case 2 'Deux saisie on vérifie que le jour est plus petit que 31
                    If CInt(SaisieJour) > 31 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            ' Example: existing "12" and key "5" give "12-05-____" with a four-digit year.
            Mask.Text = MettreSouligne(SaisieJour, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieMois, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieAnnee, m_LenYear)

            ' The caret stops at the end of the first incomplete field. In the example above it is
            ' 2 + 1 + 2 + 1 + 0 = 6, the first year position. After a padded day "07" it is 2 + 1
            ' + 0 = 3.
            If Len(SaisieJour) >= 2 Then
                If Len(SaisieMois) >= 2 Then
                    Position = Len(SaisieJour) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieAnnee)
                Else
                    Position = Len(SaisieJour) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois)

                End If
            Else
                Position = Len(SaisieJour)
            End If

            Mask.SelStart = Position
            KeyAscii = 0
        End Sub

        ''' <summary>
        ''' Digits only, giving 6 or 8. DateLen adds the two separators, so "05-03-2024" counts 10.
        ''' </summary>
        Public Overrides ReadOnly Property DateClipLen As Integer
            Get
                Return 4 + m_LenYear
            End Get
        End Property

        Public Overrides ReadOnly Property DateLen As Integer
            Get
                Return 4 + m_LenYear + 2 * Len(m_DateSeparateur)
            End Get
        End Property

        Default Public Overrides ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String
            Get
                If e_Lang = Lang_Date.dt_Anglais Then
                    If m_LenYear <= LenAnnee_Date.AA Then
                        Return "DD-MM-YY"
                    End If
                    Return "DD-MM-YYYY"
                End If
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "JJ-MM-AA"
                End If
                Return "JJ-MM-AAAA"
            End Get
        End Property

        Public Overrides ReadOnly Property DateMask As String
            Get
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "##-##-##"
                End If
                Return "##-##-####"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Formatter with the year first, then the month and the day, each zero-padded. The year takes
    ''' m_LenYear characters, so when parsing, the month starts at 1 + m_LenYear + the separator
    ''' length.
    ''' </summary>
    Private Class clsDateFormat_AAMMJJ
        Inherits clsDateFormat

        ''' <summary>
        ''' Only the order of the parts differs from the day-first version, so 2024-03-05 comes back
        ''' as '2024-03-05' with the defaults.
        ''' </summary>
        Public Overrides Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
            Dim s_Annee As String
            Dim s_Mois As String
            Dim s_Jour As String

            ' The year leads and the day comes last.
            s_Jour = "if(day(" & s_Champ & ")<10, CONCAT('0' , day(" & s_Champ & ")),day(" & s_Champ & ") )"
            s_Annee = "right(year(" & s_Champ & "), " & CType(m_LenYear, Integer) & ")"
            s_Mois = "if(month(" & s_Champ & ")<10, CONCAT('0' , month(" & s_Champ & ")),month(" & s_Champ & ") )"

            Return "CAST(CONCAT(" & s_Annee & " , '" & m_DateSeparateur & "' , " & s_Mois & " , '" & m_DateSeparateur & "' , " & s_Jour & ") AS CHAR)"

        End Function

        Public Overrides Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Microsoft.VisualBasic.Right(Year(dt_Date).ToString, m_LenYear) & m_DateSeparateur & MonthToString(Month(dt_Date), e_Lang, e_Case) & m_DateSeparateur & Format(DateAndTime.Day(dt_Date), "00")
        End Function

        Public Overrides Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(i_Month, "00")
        End Function

        Public Overrides Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Annee As String, i_Annee As Integer
            ' The year is the leading m_LenYear characters, and two-digit years use the same pivot
            ' at 80.
            s_Annee = Microsoft.VisualBasic.Left(str_Date, m_LenYear)
            i_Annee = CType(s_Annee, Integer)

            If m_LenYear = LenAnnee_Date.AA Then
                If i_Annee > 80 Then
                    i_Annee = i_Annee + 1900
                Else
                    i_Annee = i_Annee + 2000
                End If
            End If
            Return i_Annee

        End Function

        Public Overrides Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Jour As String
            s_Jour = Microsoft.VisualBasic.Right(str_Date, 2)
            Return CType(s_Jour, Integer)

        End Function

        Public Overrides Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Mois As String

            ' In "2024-03-05", Mid from position 6 gives the month "03", and StringToJour's Right
            ' gives the day "05".
            s_Mois = Mid(str_Date, 1 + m_LenYear + Len(m_DateSeparateur), 2)
            Return CType(s_Mois, Integer)

        End Function

        Protected Overrides Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
            Return value
        End Function

        ''' <summary>
        ''' Same rebuild-and-place scheme as the day-first layout, with the year digits taken first.
        ''' Example with a four-digit year: "2024" plus the key "7" gives month "07", text
        ''' "2024-07-__" and caret 4 + 1 + 2 + 1 + 0 = 8, the first day position.
        ''' </summary>
        Public Overrides Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)
            If KeyAscii = 0 Then Exit Sub
            If KeyAscii = 6 Then Exit Sub
            If Not IsNumeric(Chr(KeyAscii)) Then Exit Sub
            Dim ClipText As String
            ClipText = Mask.ClipText & Chr(KeyAscii)
            Dim SaisieAnnee As String
            Dim SaisieMois As String
            Dim SaisieJour As String
            Dim Position As Integer

            If Mask.SelStart = 0 _
               And InStr(Mask.Text, "_") = 0 _
               Then
                ClipText = Chr(KeyAscii)
            End If

            SaisieAnnee = Mid(ClipText, 1, m_LenYear)
            SaisieMois = Mid(ClipText, 1 + m_LenYear, 2)
            SaisieJour = Mid(ClipText, 3 + m_LenYear, 2)

            Select Case Len(SaisieMois)
                Case 0 'Si pas de mois on attend
                Case 1 '1 saisie on complete le mois par 0
                    If CInt(SaisieMois) > 1 Then SaisieMois = "0" & SaisieMois
                Case 2 'Deux saisie on vérifie que le mois est plus petit que 12
                    If CInt(SaisieMois) > 12 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Select Case Len(SaisieJour)
                Case 0 'Si pas de jour on attend
                Case 1 '1 saisie on complete le jour par 0
                    If CInt(SaisieJour) > 3 Then SaisieJour = "0" & SaisieJour
                Case 2 'Deux saisie on vérifie que le jour est plus petit que 31
                    If CInt(SaisieJour) > 31 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Mask.Text = MettreSouligne(SaisieAnnee, m_LenYear) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieMois, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieJour, 2)

            If Len(SaisieAnnee) >= m_LenYear Then
                If Len(SaisieMois) >= 2 Then
                    Position = Len(SaisieAnnee) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieJour)
                Else
                    Position = Len(SaisieAnnee) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois)

                End If
            Else
                Position = Len(SaisieAnnee)
            End If

            Mask.SelStart = Position
            KeyAscii = 0
        End Sub

        Public Overrides ReadOnly Property DateClipLen As Integer
            Get
                Return 4 + m_LenYear
            End Get
        End Property

        Public Overrides ReadOnly Property DateLen As Integer
            Get
                Return 4 + m_LenYear + 2 * Len(m_DateSeparateur)
            End Get
        End Property

        Default Public Overrides ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String
            Get
                If e_Lang = Lang_Date.dt_Anglais Then
                    If m_LenYear <= LenAnnee_Date.AA Then
                        Return "YY-MM-DD"
                    End If
                    Return "YYYY-MM-DD"
                End If
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "AA-MM-JJ"
                End If
                Return "AAAA-MM-JJ"
            End Get
        End Property

        Public Overrides ReadOnly Property DateMask As String
            Get
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "##-##-##"
                End If
                Return "####-##-##"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Formatter with the month first, then the day, then the year, as in "03-05-2024" for 5 March
    ''' 2024.
    ''' </summary>
    Private Class clsDateFormat_MMJJAA
        Inherits clsDateFormat

        Public Overrides Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
            Dim s_Annee As String
            Dim s_Mois As String
            Dim s_Jour As String

            ' The month leads, then the day, then the year.
            s_Jour = "if(day(" & s_Champ & ")<10, CONCAT('0' , day(" & s_Champ & ")),day(" & s_Champ & ") )"
            s_Annee = "right(year(" & s_Champ & "), " & CType(m_LenYear, Integer) & ")"
            s_Mois = "if(month(" & s_Champ & ")<10, CONCAT('0' , month(" & s_Champ & ")),month(" & s_Champ & ") )"

            Return "CAST(CONCAT(" & s_Mois & " , '" & m_DateSeparateur & "' , " & s_Jour & " , '" & m_DateSeparateur & "' , " & s_Annee & ") AS CHAR)"

        End Function

        Public Overrides Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return MonthToString(Month(dt_Date), e_Lang, e_Case) & m_DateSeparateur & Format(DateAndTime.Day(dt_Date), "00") & m_DateSeparateur & Microsoft.VisualBasic.Right(Year(dt_Date).ToString, m_LenYear)
        End Function

        Public Overrides Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(i_Month, "00")
        End Function

        Public Overrides Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Annee As String, i_Annee As Integer
            s_Annee = Microsoft.VisualBasic.Right(str_Date, m_LenYear)
            i_Annee = CType(s_Annee, Integer)

            If m_LenYear = LenAnnee_Date.AA Then
                If i_Annee > 80 Then
                    i_Annee = i_Annee + 1900
                Else
                    i_Annee = i_Annee + 2000
                End If
            End If
            Return i_Annee

        End Function

        Public Overrides Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Jour As String
            ' The day is read from after the month and the separator, and the month from the first
            ' two characters.
            s_Jour = Mid(str_Date, 3 + Len(m_DateSeparateur), 2)
            Return CType(s_Jour, Integer)
        End Function

        Public Overrides Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Mois As String
            s_Mois = Microsoft.VisualBasic.Left(str_Date, 2)
            Return CType(s_Mois, Integer)

        End Function

        Protected Overrides Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
            Return value
        End Function

        ''' <summary>
        ''' Same rebuild scheme with the month digits first. A lone "1" stays "1" with the caret at
        ''' 1, because 10 to 12 are still possible. A following "3" makes "13", which is above 12,
        ''' so that key is refused and the control keeps "1".
        ''' </summary>
        Public Overrides Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)
            If KeyAscii = 0 Then Exit Sub
            If KeyAscii = 6 Then Exit Sub
            If Not IsNumeric(Chr(KeyAscii)) Then Exit Sub
            Dim ClipText As String
            Dim SaisieAnnee As String
            Dim SaisieMois As String
            Dim SaisieJour As String
            Dim Position As Integer

            ClipText = Mask.ClipText & Chr(KeyAscii)

            If Mask.SelStart = 0 _
               And InStr(Mask.Text, "_") = 0 _
               Then
                ClipText = Chr(KeyAscii)
            End If

            SaisieAnnee = Mid(ClipText, 5, m_LenYear)
            SaisieMois = Mid(ClipText, 1, 2)
            SaisieJour = Mid(ClipText, 3, 2)

            Select Case Len(SaisieMois)
                Case 0 'Si pas de mois on attend
                Case 1 '1 saisie on complete le mois par 0
                    If CInt(SaisieMois) > 1 Then SaisieMois = "0" & SaisieMois
                Case 2 'Deux saisie on vérifie que le mois est plus petit que 12
                    If CInt(SaisieMois) > 12 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Select Case Len(SaisieJour)
                Case 0 'Si pas de jour on attend
                Case 1 '1 saisie on complete le jour par 0
                    If CInt(SaisieJour) > 3 Then SaisieJour = "0" & SaisieJour
                Case 2 'Deux saisie on vérifie que le jour est plus petit que 31
                    If CInt(SaisieJour) > 31 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Mask.Text = MettreSouligne(SaisieMois, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieJour, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieAnnee, m_LenYear)

            If Len(SaisieMois) >= 2 Then
                If Len(SaisieJour) >= 2 Then
                    Position = Len(SaisieMois) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieJour) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieAnnee)
                Else
                    Position = Len(SaisieMois) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieJour)

                End If
            Else
                Position = Len(SaisieMois)
            End If

            Mask.SelStart = Position
            KeyAscii = 0
        End Sub

        Public Overrides ReadOnly Property DateClipLen As Integer
            Get
                Return 4 + m_LenYear
            End Get
        End Property

        Public Overrides ReadOnly Property DateLen As Integer
            Get
                Return 4 + m_LenYear + 2 * Len(m_DateSeparateur)
            End Get
        End Property

        Public Overrides ReadOnly Property DateMask As String
            Get
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "##-##-##"
                End If
                Return "##-##-####"
            End Get
        End Property
        Default Public Overrides ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String
            Get
                If e_Lang = Lang_Date.dt_Anglais Then
                    If m_LenYear <= LenAnnee_Date.AA Then
                        Return "MM-DD-YY"
                    End If
                    Return "MM-DD-YYYY"
                End If
                If m_LenYear <= LenAnnee_Date.AA Then
                    Return "MM-JJ-AA"
                End If
                Return "MM-JJ-AAAA"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Formatter for a compact six-character form: a two-character year code, then the month and
    ''' the day, with no separator. For years before 2000 the code is the last two digits, so 5
    ''' March 1999 becomes "990305". Later years use the character scheme of FormaterAnnee.
    ''' </summary>
    Private Class clsDateFormat_YAMMJJ
        Inherits clsDateFormat
        ''' <summary>
        ''' No separator and a fixed two-character year. YearLenFormat keeps the year length from
        ''' being changed later through YearLen.
        ''' </summary>
        Public Sub New()
            m_DateSeparateur = ""
            m_LenYear = LenAnnee_Date.AA
        End Sub
        ''' <summary>
        ''' The SQL mirrors FormaterAnnee. Years before 2000 keep their last two digits. Later years
        ''' turn the first three digits, minus 200, plus 44, into a character with MySQL CHAR ...
        ''' USING utf8, and then append the last digit.
        ''' </summary>
        Public Overrides Function ColMySql2Format(s_Champ As String, ByVal e_Lang As Lang_Date, e_Case As Case_Date) As String
            Dim s_Annee As String
            Dim s_Mois As String
            Dim s_Jour As String

            s_Jour = "if(day(" & s_Champ & ")<10, CONCAT('0' , day(" & s_Champ & ")),day(" & s_Champ & ") )"
            s_Annee = "if(year(" & s_Champ & ")<2000,right(year(" & s_Champ & "),2),CONCAT(UCase(Char(44 + Left(year(" & s_Champ & "), 3) - 200 USING utf8)) , Right(year(" & s_Champ & "), 1)) )"
            s_Mois = "if(month(" & s_Champ & ")<10, CONCAT('0' , month(" & s_Champ & ")),month(" & s_Champ & ") )"

            Return "CAST(CONCAT(" & s_Annee & " , '" & m_DateSeparateur & "' , " & s_Mois & " , '" & m_DateSeparateur & "' , " & s_Jour & ") AS CHAR)"

        End Function
        ''' <summary>
        ''' A two-digit code is read as 19xx. Otherwise the first character gives Asc - 44 + 200 as
        ''' the first three digits. Example: "/1" gives 47 - 44 + 200 = 203, so the year is 2031.
        ''' </summary>
        Private Function ConvertirAnnee(s_Annee As String) As Integer
            Dim i_Annee As Integer

            If s_Annee Like "##" Then
                ConvertirAnnee = CInt("19" & s_Annee)
            Else
                i_Annee = Asc(Left(s_Annee, 1)) - 44 + 200
                ConvertirAnnee = CInt(i_Annee & Microsoft.VisualBasic.Right(s_Annee, 1))
            End If
        End Function

        ''' <summary>
        ''' With the empty separator, 5 March 1999 becomes "990305".
        ''' </summary>
        Public Overrides Function DateToString(ByVal dt_Date As Date, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return FormaterAnnee(Year(dt_Date)) & m_DateSeparateur & MonthToString(Month(dt_Date), e_Lang, e_Case) & m_DateSeparateur & Format(DateAndTime.Day(dt_Date), "00")
        End Function

        ''' <summary>
        ''' Inverse of ConvertirAnnee. Example: 2024 gives 202 - 200 = 2, so Chr(46) followed by
        ''' "4"; 1987 gives "87".
        ''' </summary>
        Private Function FormaterAnnee(i_Year As Integer) As String
            Dim i_Annee As Integer

            If i_Year < 2000 Then
                FormaterAnnee = Format(Microsoft.VisualBasic.Right(i_Year.ToString, 2), "00")
            Else
                i_Annee = CInt(Microsoft.VisualBasic.Left(i_Year.ToString, 3)) - 200
                FormaterAnnee = UCase(Chr(44 + i_Annee)) & Microsoft.VisualBasic.Right(i_Year.ToString, 1)
            End If
        End Function

        Public Overrides Function MonthToString(ByVal i_Month As Integer, ByVal e_Lang As Lang_Date, ByVal e_Case As Case_Date) As String
            Return Format(i_Month, "00")
        End Function

        ''' <summary>
        ''' m_LenYear is 2 here, so the first two characters are decoded by ConvertirAnnee rather
        ''' than by the pivot at 80 used in the other layouts. Two digits always mean 19xx: "85" is
        ''' 1985 and "05" is 1905.
        ''' </summary>
        Public Overrides Function StringToAn(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Annee As String
            s_Annee = Microsoft.VisualBasic.Left(str_Date, m_LenYear)
            Return ConvertirAnnee(s_Annee)
        End Function

        ''' <summary>
        ''' The day is the last two characters, and the month is the two characters after the year
        ''' code: "990305" gives month 03 and day 05.
        ''' </summary>
        Public Overrides Function StringToJour(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Jour As String
            s_Jour = Microsoft.VisualBasic.Right(str_Date, 2)
            Return CType(s_Jour, Integer)
        End Function

        Public Overrides Function StringToMois(ByVal str_Date As String, ByVal e_Lang As Lang_Date) As Integer
            Dim s_Mois As String
            s_Mois = Mid(str_Date, 1 + m_LenYear + Len(m_DateSeparateur), 2)
            Return CType(s_Mois, Integer)
        End Function

        Protected Overrides Function YearLenFormat(ByVal value As LenAnnee_Date) As LenAnnee_Date
            Return LenAnnee_Date.AA
        End Function

        ''' <summary>
        ''' Same rebuild scheme with the year code first. Only digit keys get past the first checks,
        ''' so a non-digit year code character is left to the control untouched. The upper-casing
        ''' below applies to whatever the control already holds in the year slots.
        ''' </summary>
        Public Overrides Sub DateValidate(ByRef KeyAscii As Integer, ByVal Mask As Object, ByRef KeySending As Boolean, ByVal e_Lang As Lang_Date, e_Case As Case_Date)
            If KeyAscii = 0 Then Exit Sub
            If KeyAscii = 6 Then Exit Sub
            If Not IsNumeric(Chr(KeyAscii)) Then Exit Sub
            Dim ClipText As String
            Dim SaisieAnnee As String
            Dim SaisieMois As String
            Dim SaisieJour As String
            Dim Position As Integer

            ClipText = Mask.ClipText & Chr(KeyAscii)
            If Mask.SelStart = 0 _
               And InStr(Mask.Text, "_") = 0 _
               Then
                ClipText = Chr(KeyAscii)
            End If

            SaisieAnnee = UCase(Mid(ClipText, 1, m_LenYear))
            SaisieMois = Mid(ClipText, 1 + m_LenYear, 2)
            SaisieJour = Mid(ClipText, 3 + m_LenYear, 2)


            Select Case Len(SaisieMois)
                Case 0 'Si pas de mois on attend
                Case 1 '1 saisie on complete le mois par 0
                    If CInt(SaisieMois) > 1 Then SaisieMois = "0" & SaisieMois
                Case 2 'Deux saisie on vérifie que le mois est plus petit que 12
                    If CInt(SaisieMois) > 12 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Select Case Len(SaisieJour)
                Case 0 'Si pas de jour on attend
                Case 1 '1 saisie on complete le jour par 0
                    If CInt(SaisieJour) > 3 Then SaisieJour = "0" & SaisieJour
                Case 2 'Deux saisie on vérifie que le jour est plus petit que 31
                    If CInt(SaisieJour) > 31 Then
                        KeyAscii = 0
                        Exit Sub
                    End If
            End Select

            Mask.Text = MettreSouligne(SaisieAnnee, m_LenYear) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieMois, 2) _
                        & m_DateSeparateur _
                        & MettreSouligne(SaisieJour, 2)

            If Len(SaisieAnnee) >= m_LenYear Then
                If Len(SaisieMois) >= 2 Then
                    Position = Len(SaisieAnnee) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieJour)
                Else
                    Position = Len(SaisieAnnee) _
                                   + Len(m_DateSeparateur) _
                                   + Len(SaisieMois)
                End If
            Else
                Position = Len(SaisieAnnee)
            End If

            Mask.SelStart = Position
            KeyAscii = 0
        End Sub

        Public Overrides ReadOnly Property DateClipLen As Integer
            Get
                Return 4 + m_LenYear
            End Get
        End Property

        Public Overrides ReadOnly Property DateLen As Integer
            Get
                Return 4 + m_LenYear + 2 * Len(m_DateSeparateur)
            End Get
        End Property

        ''' <summary>
        ''' There is no separator, so the patterns have none either. DateMask gives one leading slot
        ''' marked A for the year code, followed by five # slots.
        ''' </summary>
        Default Public Overrides ReadOnly Property [DateType](ByVal e_Lang As Lang_Date) As String
            Get
                If e_Lang = Lang_Date.dt_Anglais Then
                    Return "ZYMMDD"
                End If
                Return "YAMMJJ"
            End Get
        End Property
        Public Overrides ReadOnly Property DateMask As String
            Get
                Return "A#####"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Uses the current format object with the instance's language and case. The SQL follows the
    ''' separator and year length that object holds.
    ''' </summary>
    Public Function ColMySql2Format(s_Champ As String) As String
        Return mvarcls_Date_Format.ColMySql2Format(s_Champ, mvarDate_Lang, mvarDate_Case)
    End Function
    ''' <summary>
    ''' -1 stands for the instance's current type or language. The current format object is used
    ''' only when the requested type equals the current one. Any other type gets a fresh object from
    ''' fct_Date_Type_Cls with that type's default separator and year length, so a separator set on
    ''' the current object does not carry over. The case is always the instance's own.
    ''' </summary>
    Public Function ConvertirDateToString(dt_Date As Date,
                                          Optional ByVal e_Type As Type_Date = -1,
                                          Optional ByVal e_Lang As Lang_Date = -1) As String

        If e_Type = -1 Then
            e_Type = mvarDate_Type
        End If
        If e_Lang = -1 Then
            e_Lang = mvarDate_Lang
        End If

        If IsNothing(dt_Date) Then
            Return "-----"
        End If

        If Not IsDate(dt_Date) Then
            Return "-----"
        End If

        If e_Type = mvarDate_Type Then
            Return mvarcls_Date_Format.DateToString(dt_Date, e_Lang, mvarDate_Case)
        End If
        Return fct_Date_Type_Cls(e_Type).Format_Date.DateToString(dt_Date, e_Lang, mvarDate_Case)
    End Function

    ''' <summary>
    ''' Selects the format object the same way as ConvertirDateToString. CType errors from
    ''' non-numeric parts reach the caller, and out-of-range parts are normalised by DateSerial.
    ''' </summary>
    Public Function ConvertirStringToDate(dt_Date As String,
                                          Optional ByVal e_Type As Type_Date = -1,
                                          Optional ByVal e_Lang As Lang_Date = -1) As Date
        If e_Type = -1 Then
            e_Type = mvarDate_Type
        End If
        If e_Lang = -1 Then
            e_Lang = mvarDate_Lang
        End If

        If e_Type = mvarDate_Type Then
            ConvertirStringToDate = mvarcls_Date_Format.StringToDate(dt_Date, e_Lang)
        Else
            ConvertirStringToDate = fct_Date_Type_Cls(e_Type).Format_Date.StringToDate(dt_Date, e_Lang)
        End If

    End Function
    ''' <summary>
    ''' Gregorian rule: 2024 and 2000 are leap years, while 1900 and 2023 are not.
    ''' </summary>
    Private Function EstBisextileAnnee(an As Integer) As Boolean
        If (an Mod 4 = 0) And (an Mod 100 <> 0 Or an Mod 400 = 0) Then
            EstBisextileAnnee = True
        Else
            EstBisextileAnnee = False
        End If
    End Function
    ''' <summary>
    ''' Arguments are year, month, day, in that order. Years before 1900 and a day or month of 0 are
    ''' invalid. The month length is looked up only once the month is in range.
    ''' </summary>
    Public Function EstValideDate(ByVal an As Integer, ByVal Mois As Integer, ByVal Jour As Integer) As Boolean
        Dim bValid As Boolean

        bValid = True
        If Jour = 0 Then bValid = False
        If Mois > 12 Then bValid = False
        If Mois = 0 Then bValid = False
        If an < 1900 Then bValid = False
        ' Example: (2023, 2, 29) fails because LongueurMois(2, 2023) is 28, while (2024, 2, 29)
        ' passes.
        If bValid AndAlso Jour > LongueurMois(Mois, an) Then bValid = False

        EstValideDate = bValid

    End Function
    ''' <summary>
    ''' Factory for the format object of a layout code. Each call builds a new object, so the
    ''' separator starts from the subclass default and the year length is set here. An unknown code,
    ''' such as 0, falls back to JJMMMAAAA, and the returned Type_Date is corrected to match.
    ''' </summary>
    Private Function fct_Date_Type_Cls(ByVal vdata As Type_Date) As t_Set_Type

        fct_Date_Type_Cls.Type_Date = vdata

        Select Case vdata

            Case Type_Date.JJMMMAAAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_JJMMMAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AAAA

            Case Type_Date.JJMMMAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_JJMMMAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AA

            Case Type_Date.JJMMAAAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_JJMMAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AAAA


            Case Type_Date.JJMMAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_JJMMAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AA

            Case Type_Date.YAMMJJ
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_YAMMJJ
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AA

            Case Type_Date.AAAAMMJJ
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_AAMMJJ
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AAAA

            Case Type_Date.AAMMJJ
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_AAMMJJ
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AA

            Case Type_Date.MMJJAAAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_MMJJAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AAAA

            Case Type_Date.MMJJAA
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_MMJJAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AA

            Case Else
                fct_Date_Type_Cls.Format_Date = New clsDateFormat_JJMMMAA
                fct_Date_Type_Cls.Format_Date.YearLen = LenAnnee_Date.AAAA
                fct_Date_Type_Cls.Type_Date = Type_Date.JJMMMAAAA

        End Select

    End Function
    ''' <summary>
    ''' The layout is switched first, keeping the current year length, and then the requested length
    ''' is applied to the resulting format object. With YAMMJJ active, requesting JJEMMMEAAAA
    ''' changes nothing, because FormatDate already reports that value and YearLenFormat forces two
    ''' digits.
    ''' </summary>
    Public Sub FormatLenAnnee(ByVal e_Format As Format_Date, ByVal e_LenAnnee As LenAnnee_Date)
        FormatDate = e_Format
        LenAnnee = e_LenAnnee
    End Sub
    ''' <summary>
    ''' Defaults of -1 take the month and year of the held date. Month 100, the no-match code of
    ''' StringToMois, gives 0 days, and month 0 is read as January; other months outside 1 to 12
    ''' raise IndexOutOfRangeException. Example: (2, 2024) gives 29.
    ''' </summary>
    Public Function LongueurMois(Optional ByVal Mois As Integer = -1,
                                 Optional ByVal an As Integer = -1) As Integer
        Dim FebNotAzGo(0 To 11) As Integer
        Dim FebAzGo(0 To 11) As Integer
        Dim i_Return As Integer

        FebNotAzGo(0) = 31 : FebNotAzGo(1) = 28 : FebNotAzGo(2) = 31 : FebNotAzGo(3) = 30
        FebNotAzGo(4) = 31 : FebNotAzGo(5) = 30 : FebNotAzGo(6) = 31 : FebNotAzGo(7) = 31
        FebNotAzGo(8) = 30 : FebNotAzGo(9) = 31 : FebNotAzGo(10) = 30 : FebNotAzGo(11) = 31

        FebAzGo(0) = 31 : FebAzGo(1) = 29 : FebAzGo(2) = 31 : FebAzGo(3) = 30
        FebAzGo(4) = 31 : FebAzGo(5) = 30 : FebAzGo(6) = 31 : FebAzGo(7) = 31
        FebAzGo(8) = 30 : FebAzGo(9) = 31 : FebAzGo(10) = 30 : FebAzGo(11) = 31

        If Mois = -1 Then
            Mois = Month(mvarDate_System)
        End If

        If an = -1 Then
            an = Year(mvarDate_System)
        End If

        If Mois = 100 Then
            i_Return = 0
        Else
            If Mois = 0 Then
                Mois = 1
            End If
            If EstBisextileAnnee(an) Then
                i_Return = FebAzGo(Mois - 1)
            Else
                i_Return = FebNotAzGo(Mois - 1)
            End If

        End If

        Return i_Return

    End Function
    ''' <summary>
    ''' Returns the full month name rather than the three-letter form. Defaults of -1 take the held
    ''' date's month and the instance's language and case. Month 100 gives an empty string, 0 counts
    ''' as January, and anything else outside 1 to 12 gives "Impossible". Only dt_Francais selects
    ''' French, and dt_Normal keeps the names as written.
    ''' </summary>
    Public Function NomMoisComplet(Optional ByVal Mois As Integer = -1,
                                   Optional ByVal e_Lang As Lang_Date = -1,
                                   Optional ByVal e_Case As Case_Date = -1) As String

        If Mois = -1 Then
            Mois = Month(mvarDate_System)
        End If

        If e_Case = -1 Then
            e_Case = mvarDate_Case
        End If
        If e_Lang = -1 Then
            e_Lang = mvarDate_Lang
        End If

        Dim FrMonthes() As String, EnMonthes() As String, Monthes() As String

        If Mois = 100 Then
            NomMoisComplet = ""
        Else
            If Mois = 0 Then
                Mois = 1
            End If

            If Mois < 1 Or Mois > 12 Then
                NomMoisComplet = "Impossible"
                Exit Function
            End If

            If e_Lang = Lang_Date.dt_Francais Then
                FrMonthes = {"Janvier", "Février", "Mars", "Avril", "Mai", "Juin",
                                    "Juillet", "Août", "Septembre", "Octobre", "Novembre", "Décembre"}
                Monthes = FrMonthes
            Else
                EnMonthes = {"January", "February", "March", "April", "May", "June",
                             "July", "August", "September", "October", "November", "December"}
                Monthes = EnMonthes
            End If

            Select Case e_Case
                Case Case_Date.dt_LCase
                    NomMoisComplet = LCase(Monthes(Mois - 1))
                Case Case_Date.dt_UCase
                    NomMoisComplet = UCase(Monthes(Mois - 1))
                Case Else
                    NomMoisComplet = Monthes(Mois - 1)
            End Select
        End If

    End Function
    ''' <summary>
    ''' Shortcut keys that set the held date relative to the current moment, keeping the current
    ''' time of day. For such a key, keyA is set to 0 and True is returned; any other key is left as
    ''' it was and gives False. Example: "/" moves the date 18 months ahead, and "2" moves it three
    ''' years ahead.
    ''' </summary>
    Public Function SetADate(ByRef keyA As Integer) As Boolean
        Dim Dt_Aujourdhui As Date

        Dt_Aujourdhui = Now

        SetADate = True
        Select Case keyA

            Case Asc("?") '63
                mvarDate_System = Dt_Aujourdhui
                keyA = 0
            Case Asc(",") '44
                mvarDate_System = DateAdd("D", 14, Dt_Aujourdhui)
                keyA = 0
            Case Asc("-") '45
                mvarDate_System = DateAdd("m", 1, Dt_Aujourdhui)
                keyA = 0
            Case Asc(".") '46
                mvarDate_System = DateAdd("m", 6, Dt_Aujourdhui)
                keyA = 0
            Case Asc("/") '47
                mvarDate_System = DateAdd("m", 18, Dt_Aujourdhui)
                keyA = 0

            Case Asc("0") '48
                mvarDate_System = DateAdd("YYYY", 1, Dt_Aujourdhui)
                keyA = 0
            Case Asc("1") '49
                mvarDate_System = DateAdd("YYYY", 2, Dt_Aujourdhui)
                keyA = 0
            Case Asc("2") '50
                mvarDate_System = DateAdd("YYYY", 3, Dt_Aujourdhui)
                keyA = 0
            Case Asc("3") '51
                mvarDate_System = DateAdd("YYYY", 4, Dt_Aujourdhui)
                keyA = 0

            Case Asc("E") '69
                mvarDate_System = DateAdd("m", 11, Dt_Aujourdhui)
                keyA = 0

            Case Else
                SetADate = False

        End Select
    End Function
    ''' <summary>
    ''' Replaces the format object and the stored type together from the factory result. The
    ''' separator and year length on the old object are dropped.
    ''' </summary>
    Private Sub fct_Date_Type(ByVal vdata As Type_Date)

        Dim t_Data As t_Set_Type

        mvarcls_Date_Format = Nothing

        t_Data = fct_Date_Type_Cls(vdata)
        mvarDate_Type = t_Data.Type_Date
        mvarcls_Date_Format = t_Data.Format_Date

    End Sub
    ''' <summary>
    ''' Entry point for the edit control's key handler. Language and case come from the instance,
    ''' and the three ByRef arguments carry the filter's decisions back to the caller.
    ''' </summary>
    Public Sub SaisieDate(ByRef KeyAscii As Integer,
                          ByRef Mask As Object,
                          ByRef KeySending As Boolean)

        mvarcls_Date_Format.DateValidate(KeyAscii, Mask, KeySending, mvarDate_Lang, mvarDate_Case)

    End Sub
    ''' <summary>
    ''' DateSerial normalises overflow, so (2024, 13, 1) gives 1 January 2025, and the time of day
    ''' becomes midnight.
    ''' </summary>
    Public Sub Seriale(ByVal i_Year As Integer, ByVal i_Month As Integer, ByVal i_Day As Integer)
        mvarDate_System = DateSerial(i_Year, i_Month, i_Day)
    End Sub
    ''' <summary>
    ''' Parses with the current format and checks the parts with EstValideDate. On failure it shows
    ''' a message in the instance's language and sets Cancel to True. On success Cancel is left
    ''' untouched, so the caller's earlier value stays. Text that CType cannot read as a number
    ''' raises an exception before any message appears.
    ''' </summary>
    Public Sub ValidateDate(ByRef Cancel As Boolean, ByVal strDate As String)

        Dim ok As Boolean
        Dim Annee As Integer, Mois As Integer, Jour As Integer
        Annee = mvarcls_Date_Format.StringToAn(strDate, mvarDate_Lang)
        Mois = mvarcls_Date_Format.StringToMois(strDate, mvarDate_Lang)
        Jour = mvarcls_Date_Format.StringToJour(strDate, mvarDate_Lang)

        ok = EstValideDate(Annee, Mois, Jour)

        If Not ok Then
            If mvarDate_Lang = Lang_Date.dt_Francais Then
                MsgBox("Format de Date invalide")
            Else
                MsgBox("Improper  Date Format")
            End If
            Cancel = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The part setters rebuild the date with DateSerial, which drops the time and rolls invalid
    ''' combinations forward. For example, 29 February 2024 with Annee set to 2023 becomes 1 March
    ''' 2023.
    ''' </summary>
    Public Property Annee() As Integer
        Get
            Return Year(mvarDate_System)
        End Get
        Set(ByVal data As Integer)
            mvarDate_System = DateSerial(data, Month(mvarDate_System), DateAndTime.Day(mvarDate_System))
        End Set
    End Property
    ''' <summary>
    ''' Returns the plain last two or four digits of the year, following the current year length. It
    ''' does not apply the year code used by the YAMMJJ layout.
    ''' </summary>
    Public ReadOnly Property AnneeTxt() As String
        Get
            Return Microsoft.VisualBasic.Right(Year(mvarDate_System).ToString, mvarcls_Date_Format.YearLen)
        End Get
    End Property
    Public Property CaseDate() As Case_Date
        Get
            Return mvarDate_Case
        End Get
        Set(ByVal data As Case_Date)
            mvarDate_Case = data
        End Set
    End Property
    ''' <summary>
    ''' Reads the current type as a field order. YAMMJJ, and any type not listed, report
    ''' JJEMMMEAAAA.
    ''' </summary>
    Public Property FormatDate() As Format_Date
        Get
            Select Case mvarDate_Type
                Case Type_Date.JJMMAAAA, Type_Date.JJMMAA
                    Return Format_Date.JJEMMEAAAA

                Case Type_Date.AAAAMMJJ, Type_Date.AAMMJJ
                    Return Format_Date.AAAAEMMEJJ

                Case Type_Date.MMJJAAAA, Type_Date.MMJJAA
                    Return Format_Date.MMEJJEAAAA

                Case Else
                    Return Format_Date.JJEMMMEAAAA
            End Select

        End Get
        Set(ByVal data As Format_Date)
            ' Setting the format that is already reported does nothing. Otherwise the new type
            ' keeps the current two- or four-digit choice: JJMMAA with FormatDate set to
            ' AAAAEMMEJJ becomes AAMMJJ.
            If data = FormatDate Then Exit Property

            Select Case data
                Case Format_Date.JJEMMEAAAA
                    If mvarcls_Date_Format.YearLen = LenAnnee_Date.AA Then
                        fct_Date_Type(Type_Date.JJMMAA)
                    Else
                        fct_Date_Type(Type_Date.JJMMAAAA)
                    End If

                Case Format_Date.AAAAEMMEJJ
                    If mvarcls_Date_Format.YearLen = LenAnnee_Date.AA Then
                        fct_Date_Type(Type_Date.AAMMJJ)
                    Else
                        fct_Date_Type(Type_Date.AAAAMMJJ)
                    End If

                Case Format_Date.MMEJJEAAAA
                    If mvarcls_Date_Format.YearLen = LenAnnee_Date.AA Then
                        fct_Date_Type(Type_Date.MMJJAA)
                    Else
                        fct_Date_Type(Type_Date.MMJJAAAA)
                    End If

                Case Else
                    If mvarcls_Date_Format.YearLen = LenAnnee_Date.AA Then
                        fct_Date_Type(Type_Date.JJMMMAA)
                    Else
                        fct_Date_Type(Type_Date.JJMMMAAAA)
                    End If

            End Select

        End Set
    End Property
    ''' <summary>
    ''' The day is set through DateSerial, so Jour = 31 in April gives 1 May.
    ''' </summary>
    Public Property Jour() As Integer
        Get
            Return DateAndTime.Day(mvarDate_System)
        End Get
        Set(ByVal data As Integer)
            mvarDate_System = DateSerial(Year(mvarDate_System), Month(mvarDate_System), data)
        End Set
    End Property
    Public ReadOnly Property JourTxt() As String
        Get
            Return Format(DateAndTime.Day(mvarDate_System), "00")
        End Get
    End Property
    Public Property Langue() As Lang_Date
        Get
            Return mvarDate_Lang
        End Get
        Set(ByVal data As Lang_Date)
            mvarDate_Lang = data
        End Set
    End Property
    ''' <summary>
    ''' Changes the year length of the current format object in place without updating
    ''' mvarDate_Type. After setting AA on JJMMMAAAA, TypeDate still reports JJMMMAAAA while the
    ''' text has two-digit years. For the YAMMJJ object the request is ignored and the length stays
    ''' AA.
    ''' </summary>
    Public Property LenAnnee() As LenAnnee_Date
        Get
            Return mvarcls_Date_Format.YearLen
        End Get
        Set(ByVal data As LenAnnee_Date)
            mvarcls_Date_Format.YearLen = data
        End Set
    End Property
    Public ReadOnly Property LenClip() As Integer
        Get
            Return mvarcls_Date_Format.DateClipLen
        End Get
    End Property
    Public ReadOnly Property LenDate() As Integer
        Get
            Return mvarcls_Date_Format.DateLen
        End Get
    End Property
    Public ReadOnly Property Mask() As String
        Get
            Return mvarcls_Date_Format.DateMask
        End Get
    End Property
    ''' <summary>
    ''' 31 January 2024 with Mois = 2 becomes 2 March 2024, because DateSerial counts the excess
    ''' days into the next month.
    ''' </summary>
    Public Property Mois() As Integer
        Get
            Return Month(mvarDate_System)
        End Get
        Set(ByVal data As Integer)
            mvarDate_System = DateSerial(Year(mvarDate_System), data, DateAndTime.Day(mvarDate_System))
        End Set
    End Property
    ''' <summary>
    ''' Month text from the current format: a three-letter name for the named-month layouts, and two
    ''' digits otherwise.
    ''' </summary>
    Public ReadOnly Property MoisTxt() As String
        Get
            Return mvarcls_Date_Format.MonthToString(Month(mvarDate_System), mvarDate_Lang, mvarDate_Case)
        End Get
    End Property
    ''' <summary>
    ''' Gives direct access to the held date, including its time of day, with no normalisation or
    ''' check.
    ''' </summary>
    <Global.System.ComponentModel.DefaultValue(0)>
    <Global.System.ComponentModel.Description("Changes the background color of clock")>
    <Global.System.ComponentModel.Category("My Controls Properties")>
    <Global.System.ComponentModel.DisplayName("Property Name")>
    Public Property [System]() As Date
        Get
            Return mvarDate_System
        End Get
        Set(ByVal data As Date)
            mvarDate_System = data
        End Set
    End Property
    ''' <summary>
    ''' The getter formats the held date with the current format. The setter parses with that format
    ''' and replaces the whole date, including the time, so an unknown month name or non-numeric
    ''' text has the effects described at StringToDate.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mvarcls_Date_Format.DateToString(mvarDate_System, mvarDate_Lang, mvarDate_Case)
        End Get
        Set(ByVal data As String)
            mvarDate_System = mvarcls_Date_Format.StringToDate(data, mvarDate_Lang)

        End Set
    End Property
    Public ReadOnly Property TextDate() As String
        Get
            Return Text
        End Get
    End Property
    ''' <summary>
    ''' Appends the time with the hour unpadded and the minutes and seconds on two digits, for
    ''' example "05-MAR-2024 9:07:03".
    ''' </summary>
    Public ReadOnly Property TextDateHeure() As String
        Get
            Return Text & " " & mvarDate_System.Hour & ":" & Format(mvarDate_System.Minute, "00") & ":" & Format(mvarDate_System.Second, "00")
        End Get
    End Property
    ''' <summary>
    ''' Setting rebuilds the format object, which resets its separator and year length to the
    ''' defaults for the new type.
    ''' </summary>
    Public Property TypeDate() As Type_Date
        Get
            Return mvarDate_Type
        End Get
        Set(ByVal data As Type_Date)
            fct_Date_Type(data)
        End Set
    End Property
    ''' <summary>
    ''' Readable pattern of the current layout in the instance's language, such as "JJ-MMM-AAAA" in
    ''' French.
    ''' </summary>
    Public ReadOnly Property TypeText() As String
        Get
            Return mvarcls_Date_Format.DateType(mvarDate_Lang)
        End Get
    End Property

End Class
