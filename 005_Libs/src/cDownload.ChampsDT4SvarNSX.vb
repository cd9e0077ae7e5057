' Holds the nested field types of cDownload that turn the fixed-width raw text of a downloaded
' record into typed values and back. Each type keeps its raw characters in the inherited m_Valeur,
' and its getters decode that text. Most getters also add one to m_Utilisation, which works as a
' read counter; setters write new raw text into m_Valeur without counting. Date types store a year
' as two characters: two digits for the 1900s, or a letter plus a digit for 2000 and later.
' Numeric types store digits with an implied decimal point, and the name type reads sub-zones
' chosen by its first character.
Imports BelmeRen

Partial Public Class cDownload
    Implements IDisposable

#Region "Definition des Champs Downloads"
#Region "Les champs Dates"

#Region "Les champs DATE"
    Partial Public Class DT4
        Inherits cDownload.DTX
        ''' <summary>
        ''' Raw layout is a two-character year code followed by a two-digit month. The getter
        ''' rebuilds a Date on the first day of that month, so the day is never kept.
        ''' </summary>
        Public Overrides Property Value() As Date
            Get
                Me.m_Utilisation += 1
                Dim Annee As String = Mid(Me.m_Valeur, 1, 2)
                ' A digit in the first position means a 1900s year, so "87" becomes "1987".
                If IsNumeric(Mid(Annee, 1, 1)) Then
                    Annee = "19" & Annee
                Else
                    ' A letter in the first position counts decades from 2000, with "A" at
                    ' character code 65. For example, "B3" gives 2000 + 10*(66-65) + 3 = 2013. The
                    ' sum is stored in the String variable and converted back to a number by
                    ' DateSerial.
                    Annee = 2000 + (10 * (Asc(Mid(Annee, 1, 1)) - 65)) + CInt(Mid(Annee, 2, 1))
                End If
                Return DateSerial(Annee, Mid(Me.m_Valeur, 3, 2), 1)
            End Get
            Set(ByVal vValue As Date)
                Dim Annee As String = "00"
                With vValue
                    ' Years before 2000 keep their last two digits: 1987 gives "87".
                    If .Year < 2000 Then
                        Annee = .Year.ToString.Substring(2)
                    Else
                        ' The decade index is the floor of (Year-2000)/10, so 2013 gives 1, which
                        ' becomes "B" with the last digit "3", giving "B3". Year 2260 would need a
                        ' letter past "Z".
                        Dim rang As Short = Int((.Year - 2000) / 10)
                        Annee = Chr(rang + 65) & .Year.ToString.Substring(3)
                    End If
                    ' For example, March 2013 is stored as "B303".
                    Me.m_Valeur = Annee & .ToString("MM")
                End With

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Uses the same two-character year code as DT4, with a width of two characters.
    ''' </summary>
    <System.Reflection.DefaultMember("Value")> Public Class DT2
        Inherits cDownload.DTX
        Public Sub New()
            MyBase.MaxSize = 2
        End Sub
        Public Sub New(ByVal val As String)
            MyBase.MaxSize = 2
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Date
            Get
                Me.m_Utilisation += 1
                Dim Annee As String = Mid(Me.m_Valeur, 1, 2)
                If IsNumeric(Mid(Annee, 1, 1)) Then
                    Annee = "19" & Annee
                Else
                    Annee = 2000 + (10 * (Asc(Mid(Annee, 1, 1)) - 65)) + CInt(Mid(Annee, 2, 1))
                End If
                ' The getter reads only the first two characters and always returns January 1 of
                ' the decoded year.
                Return DateSerial(Annee, 1, 1)
            End Get
            Set(ByVal vValue As Date)
                Dim Annee As String = "00"
                With vValue
                    If .Year < 2000 Then
                        Annee = .Year.ToString.Substring(2)
                    Else
                        Dim rang As Short = Int((.Year - 2000) / 10)
                        Annee = Chr(rang + 65) & .Year.ToString.Substring(3)
                    End If
                    ' The setter still appends the two-digit month, so the stored text has four
                    ' characters, but the getter never reads the last two.
                    Me.m_Valeur = Annee & .ToString("MM")
                End With

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Permet d'afficher que l'année de la date
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class DTCY
        Inherits cDownload.DTX
        Public Sub New()
            MyBase.MaxSize = 4
        End Sub
        Public Sub New(ByVal val As String)
            MyBase.MaxSize = 4
            Me.m_Valeur = val
        End Sub
        ''' <summary>
        ''' Stores the year as plain four-digit text, for example "2013", and reads it back as
        ''' January 1 of that year. Non-numeric text makes CInt throw.
        ''' </summary>
        Public Overrides Property Value() As Date
            Get
                Me.m_Utilisation += 1
                Dim Annee As Integer = CInt(Mid(Me.m_Valeur, 1, 4))
                Return DateSerial(Annee, 1, 1)
            End Get
            Set(ByVal vValue As Date)
                ' The Integer year is converted to text when it is assigned to m_Valeur.
                Me.m_Valeur = vValue.Year
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Permet d'afficher que l'année de la date
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class CDYR
        Inherits cDownload.ChampDownload
        ''' <summary>
        ''' The default layout is three characters: one leading character followed by the
        ''' two-character year code used by DT4.
        ''' </summary>
        Public Sub New()
            MyBase.MaxSize = 3
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        ''' <summary>
        ''' Returns True only when removing every "?" and trimming leaves exactly MaxSize
        ''' characters. With MaxSize 3, "X?3" shrinks to two characters, so the result is False.
        ''' </summary>
        Public Overrides ReadOnly Property AvecData() As Boolean
            Get
                Return Me.m_Valeur.Replace("?", String.Empty).Trim.Length = Me.MaxSize
            End Get
        End Property
        ''' <summary>
        ''' Expands the stored year code to four digits and keeps the leading character, so "XB3"
        ''' reads as "X2013" and "X87" as "X1987".
        ''' </summary>
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Dim Annee As String = Mid(Me.m_Valeur, 2, 2)
                If IsNumeric(Mid(Annee, 1, 1)) Then
                    Annee = "19" & Annee
                Else
                    Annee = 2000 + (10 * (Asc(Mid(Annee, 1, 1)) - 65)) + CInt(Mid(Annee, 2, 1))
                End If
                Return Mid(Me.m_Valeur, 1, 1) & Annee
            End Get
            Set(ByVal vValue As String)
                ' A five-character input is taken as one leading character plus a four-digit year
                ' and is encoded back to three characters. For example, "X2013" becomes "X" + "B"
                ' + "3" = "XB3".
                If Len(vValue) = 5 Then
                    Me.m_Valeur = Mid(vValue, 1, 1)

                    ' Characters two to five hold the year. The text is converted to a number for
                    ' this comparison, and a non-numeric year makes it throw.
                    If Mid(vValue, 2, 4) < 2000 Then
                        ' On mets les deux chiffres
                        Me.m_Valeur = Me.m_Valeur & Mid(vValue, 4, 2)
                    Else
                        ' On convertie
                        Me.m_Valeur = Me.m_Valeur & Chr(Int((Mid(vValue, 2, 4) - 2000) / 10) + 65) & CInt(Mid(vValue, 5, 1))
                    End If
                Else
                    ' Any other length is stored as its first three characters without encoding.
                    Me.m_Valeur = Mid(vValue, 1, 3)
                End If
            End Set
        End Property
    End Class

#End Region
#End Region

#Region "Les champs anonymes"

    ''' <summary>
    ''' A 60-character name field whose first character selects the layout. Types "I" and "F" split
    ''' into prefix, first name, last name and suffix zones, while "T" and "O" hold one 51-character
    ''' text at positions 2 to 52.
    ''' </summary>
    <System.Reflection.DefaultMember("Value")> Public Class NM
        Inherits ChampDownload
        Public NomInverser As Boolean = False '-- Changer voir appeller la classe Nom.NomInverser = True ou False
        Public Sub New()
            MyBase.MaxSize = 60
        End Sub
        Public Sub New(ByVal val As String)
            MyBase.MaxSize = 60
            Me.Value = val
        End Sub
#Region "Structure du champ Nom"
        ' I : IndNoIndividu X(08)
        '     Nom individu                X(20)
        '     Prenom                      X(16)
        '     Nom Moyen                   X(11)
        ' 
        ' 2 : T : Titre ou Raison Sociale X(51)
        '     Nom Individu                X(20)

        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur)
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property
        Public Property NameTypeIndicator() As String
            Get
                Me.m_Utilisation += 1
                Return Mid(Me.m_Valeur, 1, 1)
            End Get
            Set(ByVal vValue As String)
                ' The Mid statement overwrites in place and never changes the length of m_Valeur.
                ' A value shorter than the zone replaces only its own length, so "LI" written over
                ' "SMITH" leaves "LIITH". Pad values to the zone width.
                Mid(Me.m_Valeur, 1, 1) = vValue
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Me.m_Utilisation += 1
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F" : Return Mid(Me.m_Valeur, 57, 4)
                    Case Else : Return String.Empty
                End Select
            End Get
            Set(ByVal vValue As String)
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F" : Mid(Me.m_Valeur, 57, 4) = vValue
                End Select
            End Set
        End Property
        Public Property Prefix() As String
            Get
                Me.m_Utilisation += 1
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F" : Return Mid(Me.m_Valeur, 2, 8)
                    Case Else : Return String.Empty
                End Select
            End Get
            Set(ByVal vValue As String)
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F" : Mid(Me.m_Valeur, 2, 8) = vValue
                End Select
            End Set
        End Property
        ''' <summary>
        ''' For I, the first name is 16 characters from position 10. For F it is 27 characters,
        ''' because F has no middle-name zone. For T it is the last word of the text.
        ''' </summary>
        Public Property Prenom() As String
            Get
                Me.m_Utilisation += 1
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I"
                        If Me.NomInverser = False Then
                            Return ExtrairePrenomIF(16)
                        Else
                            Return ExtraireNomIF()
                        End If
                    Case "F"
                        If Me.NomInverser = False Then
                            Return ExtrairePrenomIF(27)
                        Else
                            Return ExtraireNomIF()
                        End If
                    Case "T"
                        If Me.NomInverser = False Then
                            Return ExtrairePrenomT()
                        Else
                            Return ExtraireNomT()
                        End If
                    Case Else
                        Return String.Empty
                End Select
            End Get
            Set(ByVal vValue As String)
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I"
                        Mid(Me.m_Valeur, 10, 16) = vValue
                    Case "F"
                        Mid(Me.m_Valeur, 10, 27) = vValue
                    Case "T"
                        ' Non autorise pour les raison sociale
                End Select
            End Set
        End Property
        Private Function ExtrairePrenomIF(ByVal longueur As Integer) As String
            Return FormatCase(Mid(Me.m_Valeur, 10, longueur).Trim)
        End Function
        ''' <summary>
        ''' Takes the formatted 51-character text, drops everything from the first "(" onward, and
        ''' returns the word after the last space. A one-word text yields an empty string.
        ''' </summary>
        Private Function ExtrairePrenomT() As String
            Dim Pos As Long
            Dim Str As String = Trim(Mid(Me.m_Valeur, 2, 51))
            Dim si As String
            Str = FormatCase(Str)
            ' The search starts at the second character, so a "(" at the very start is not treated
            ' as a cut point.
            Pos = InStr(2, Str, "(", vbBinaryCompare)
            If Pos > 0 Then si = Trim(Microsoft.VisualBasic.Left(Str, Pos - 1)) Else si = Str

            ' Finds the last space through the reversed string. For "Tremblay Jean" (13
            ' characters), the space is 5th from the end, so Pos = 13 - 5 + 1 = 9 and Mid from 10
            ' gives "Jean". With no space, Pos is Len+1 and the result is empty.
            Pos = (Len(si) - InStr(1, StrReverse(si), " ", vbBinaryCompare)) + 1 ' pos derniere occurence
            If Pos > 0 Then Return Trim(Mid$(si, Pos + 1))
            Return String.Empty
        End Function

        Public Property Nom() As String
            Get
                Me.m_Utilisation += 1
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I"
                        If Me.NomInverser = False Then
                            Return ExtraireNomIF()
                        Else
                            Return ExtrairePrenomIF(16)
                        End If

                    Case "F"
                        If Me.NomInverser = False Then
                            Return ExtraireNomIF()
                        Else
                            Return ExtrairePrenomIF(27)
                        End If
                    Case "T"
                        If Me.NomInverser = False Then
                            Return ExtraireNomT()
                        Else
                            Return ExtrairePrenomT()
                        End If
                    Case "O"
                        Return FormatCase(Mid(Me.m_Valeur, 2, 51).Trim)
                    Case Else
                        Return String.Empty
                End Select
            End Get
            Set(ByVal vValue As String)
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F"
                        Mid(Me.m_Valeur, 37, 20) = vValue
                    Case "T", "O"
                        Mid(Me.m_Valeur, 2, 51) = vValue
                End Select
            End Set
        End Property

        Private Function ExtraireNomIF() As String
            Return FormatCase(Mid(Me.m_Valeur, 37, 20).Trim)
        End Function
        ''' <summary>
        ''' Uses the same cut at "(" and the same last-space position as ExtrairePrenomT, but keeps
        ''' the part before the space. "Tremblay Jean" gives "Tremblay", and a one-word text is
        ''' returned whole, because Left with Len+1 takes every character.
        ''' </summary>
        Private Function ExtraireNomT() As String
            Dim Pos As Long
            Dim Str As String = Trim(Mid(Me.m_Valeur, 2, 51))
            Dim si As String
            Str = FormatCase(Str)
            Pos = InStr(2, Str, "(", vbBinaryCompare)
            If Pos > 0 Then si = Trim(Microsoft.VisualBasic.Left(Str, Pos - 1)) Else si = Str

            ' on decoupe et on recupere le premier mot trouver
            ' inverser la chaine on prend le dernier mot, on experime l'espace avant le mot, la longueur du mot on la retire de len
            Pos = (Len(si) - InStr(1, StrReverse(si), " ", vbBinaryCompare)) + 1 ' pos derniere occurence
            If Pos > 0 Then Return Trim(Microsoft.VisualBasic.Left(si, Pos))
            Return Trim(si)
        End Function

        Public Property NomMiddle() As String
            Get
                Me.m_Utilisation += 1
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I" : Return Mid(Me.m_Valeur, 26, 11)
                    Case Else : Return String.Empty
                End Select
            End Get
            Set(ByVal vValue As String)
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I" : Mid(Me.m_Valeur, 26, 11) = vValue
                End Select
            End Set
        End Property

        Public ReadOnly Property NomComplet() As String
            Get
                Me.m_Utilisation += 1
                Dim strF As String
                Select Case Mid(Me.m_Valeur, 1, 1)
                    Case "I", "F" : Return Me.Prenom & " " & Me.Nom
                    Case "T"
                        ' Start 2 Length 51
                        strF = Trim(Mid(Me.m_Valeur, 2, 51))
                        ' The test runs on the uppercased, trimmed text, so a joint name such as
                        ' "Jean et Marie Roy" is returned whole instead of being split into first
                        ' and last name.
                        If strF.ToUpper.Contains(" ET ") Or strF.ToUpper.Contains(" AND ") Then
                            Return FormatCase(strF.Trim)
                        Else
                            Return (Me.Prenom & " " & Me.Nom).Trim
                        End If
                    Case "O" : Return Me.Nom
                    ' Type "?" returns positions 2 to 60 with each "?" turned into a space, then
                    ' passed through FormatCase and trimmed.
                    Case "?"
                        strF = Mid(Me.m_Valeur, 2, 59).Replace("?", " ")
                        strF = FormatCase(strF)
                        Return strF.Trim
                    ' Any unrecognised type returns the raw 60 characters unformatted.
                    Case Else : Return Me.m_Valeur
                End Select
            End Get
        End Property

#End Region

    End Class

#End Region

#Region "Les champs Svar"
    ''' <summary>
    ''' A free-text field of caller-given width. Value passes the text through FormatCase, and
    ''' ValueSans first strips every "?".
    ''' </summary>
    <System.ComponentModel.DefaultProperty("Value")> Public Class Svar
        Inherits cDownload.ChampDownload
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.Value = val
        End Sub
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur)
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property

        Public ReadOnly Property ValueSans() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur.Replace("?", String.Empty))
            End Get
        End Property

    End Class

    Public Class SvarLOBRC
        Inherits cDownload.ChampDownload
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.Value = val
        End Sub
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur)
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property
        ''' <summary>
        ''' Maps the trimmed, uppercased code to one letter: AUTO or CAUTO to "A", HABL to "P", COMM
        ''' to "C". Anything else, including blank, gives "?".
        ''' </summary>
        Public ReadOnly Property ValueAPC() As String
            Get
                Me.m_Utilisation += 1
                Dim Uno As String
                If Me.m_Valeur.ToUpper.Trim = "AUTO" Or Me.m_Valeur.ToUpper.Trim = "CAUTO" Then
                    Uno = "A"
                ElseIf Me.m_Valeur.ToUpper.Trim = "HABL" Then
                    Uno = "P"
                ElseIf Me.m_Valeur.ToUpper.Trim = "COMM" Then
                    Uno = "C"
                Else
                    Uno = "?"
                End If
                Return Uno
            End Get
        End Property
        ''' <summary>
        ''' Uses the same mapping as ValueAPC but returns the matching number from
        ''' mEvroren.g_Config.Classe, or -1 when unrecognised. The number passes through the String
        ''' variable Uno before it is returned as an Integer.
        ''' </summary>
        Public ReadOnly Property ValueAPCNum() As Integer
            Get
                Me.m_Utilisation += 1
                Dim Uno As String
                If Me.m_Valeur.ToUpper.Trim = "AUTO" Or Me.m_Valeur.ToUpper.Trim = "CAUTO" Then
                    Uno = mEvroren.g_Config.Classe.Auto
                ElseIf Me.m_Valeur.ToUpper.Trim = "HABL" Then
                    Uno = mEvroren.g_Config.Classe.Habitation
                ElseIf Me.m_Valeur.ToUpper.Trim = "COMM" Then
                    Uno = mEvroren.g_Config.Classe.Commercial
                Else
                    Uno = -1
                End If
                Return Uno
            End Get
        End Property

        Public ReadOnly Property ValueSans() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur.Replace("?", String.Empty))
            End Get
        End Property
    End Class
    Public Class SvarBLMCD
        Inherits cDownload.ChampDownload
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.Value = val
        End Sub
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur)
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property
        ''' <summary>
        ''' Only a trimmed "A", in either case, yields "A". Every other value, including blank or
        ''' "?", yields "D".
        ''' </summary>
        Public ReadOnly Property ValueAD() As String
            Get
                Me.m_Utilisation += 1
                Dim Uno As String
                If Me.m_Valeur.ToUpper.Trim = "A" Then
                    Uno = "A"
                Else
                    Uno = "D"
                End If
                Return Uno
            End Get
        End Property
        Public ReadOnly Property ValueSans() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur.Replace("?", String.Empty))
            End Get
        End Property
    End Class
    Public Class SvarPOSCD
        Inherits cDownload.ChampDownload
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.Value = val
        End Sub
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur)
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property
        ''' <summary>
        ''' Uppercases the text and inserts a space after the third character only when the length
        ''' is exactly 6, so "h2x1y4" becomes "H2X 1Y4". Untrimmed or longer text is returned
        ''' uppercased as is.
        ''' </summary>
        Public ReadOnly Property ValueFormatter() As String
            Get
                Me.m_Utilisation += 1
                If Len(Me.m_Valeur.ToUpper) = 6 Then
                    Return Me.m_Valeur.ToUpper.Substring(0, 3) & " " & Me.m_Valeur.ToUpper.Substring(3, 3)
                Else
                    Return Me.m_Valeur.ToUpper
                End If
            End Get
        End Property
        Public ReadOnly Property ValueFormatterSans() As String
            Get
                Me.m_Utilisation += 1
                ' Replaces each "?" with a space and trims before the length test. So "H2X1Y4??"
                ' still gives "H2X 1Y4".
                Dim Uno As String = Me.m_Valeur.ToUpper.Replace("?", " ").Trim
                If Len(Uno) = 6 Then
                    Uno = Uno.ToUpper.Substring(0, 3) & " " & Uno.ToUpper.Substring(3, 3)
                Else
                    Uno = Uno.ToUpper
                End If
                Return Uno
            End Get
        End Property
        Public ReadOnly Property ValueSans() As String
            Get
                Me.m_Utilisation += 1
                Return FormatCase(Me.m_Valeur.Replace("?", String.Empty))
            End Get
        End Property
    End Class
#End Region

#Region "Les champs YN"
    ''' <summary>
    ''' Holds one raw character and returns it unchanged.
    ''' </summary>
    <System.Reflection.DefaultMember("Value")> Public Class YN
        Inherits cDownload.ChampDownload
        Public Sub New()
            MyBase.MaxSize = 1
        End Sub
        Public Sub New(ByVal val As String)
            MyBase.MaxSize = 1
            Me.m_Valeur = val
        End Sub
        Public Property Value() As String
            Get
                Me.m_Utilisation += 1
                Return Me.m_Valeur
            End Get
            Set(ByVal vValue As String)
                Me.m_Valeur = vValue
            End Set
        End Property
    End Class
#End Region

#Region "Les champs numeriques"

    ''' <summary>
    ''' Base of the numeric fields, whose digits carry an implied decimal point. Each subclass
    ''' supplies Value and its own count of decimal digits.
    ''' </summary>
    Public MustInherit Class NSX
        Inherits cDownload.ChampDownload

        Protected Sub New()
        End Sub

        Public MustOverride Property Value() As Double

        ''' <summary>
        ''' The field counts as filled only when it has no "?", is not blank, and parses as a
        ''' number.
        ''' </summary>
        Public Overrides ReadOnly Property AvecData() As Boolean
            Get
                If InStr(Me.m_Valeur, "?", vbBinaryCompare) <> 0 Then Return False
                If Me.m_Valeur.Trim.Length <= 0 Then Return False
                If Not IsNumeric(Me.m_Valeur.Trim.ToUpper) Then Return False
                Return True
            End Get
        End Property
        ''' <summary>
        ''' The default indexed property returns Value when the field has data, otherwise the given
        ''' default. In both cases the read adds one to m_Utilisation: through the Value getter, or
        ''' directly here.
        ''' </summary>
        Default Public ReadOnly Property ValueSinon(ByVal DefaultVal As Double) As Double
            Get
                If Me.AvecData Then
                    Return Me.Value
                End If
                Me.m_Utilisation += 1
                Return DefaultVal
            End Get
        End Property

        ''' <summary>
        ''' Accepts any object and sets the field only when the object is numeric. Non-numeric input
        ''' is silently ignored.
        ''' </summary>
        Public WriteOnly Property SetValue() As Object
            Set(ByVal value As Object)
                If IsNumeric(value) Then Me.Value = CDbl(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre sans deciamle
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class N0
        Inherits NSX
        ''' <summary>
        ''' The number of implied decimal digits; zero here.
        ''' </summary>
        Private nlen As Integer = 0
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                Me.m_Utilisation += 1
                ' The stored digits are parsed as a whole number with the current culture.
                Return CDbl(Me.m_Valeur)
            End Get
            Set(ByVal vValue As Double)
                Dim fmt As String
                If nlen > 0 Then
                    ' With no decimals, the format is MaxSize zeros, so the number is left-padded
                    ' to the full width.
                    fmt = ".".PadRight(nlen + 1, "0"c).PadLeft(Me.MaxSize, "0"c)
                Else
                    fmt = String.Empty.PadLeft(Me.MaxSize, "0"c)
                End If
                ' Math.Round rounds a midpoint to the even neighbour. With MaxSize 5, 42.6 is
                ' stored as "00043" and 2.5 as "00002". PadLeft never truncates, so a number with
                ' more digits than MaxSize makes a longer string.
                Me.m_Valeur = Math.Round(vValue, nlen).ToString(fmt).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(Me.MaxSize, "0"c)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre avec 1 decimales
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class N1
        Inherits NSX
        Private nlen As Integer = 1
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                Me.m_Utilisation += 1
                ' Inserts the current culture's decimal separator before the last nlen digits, so
                ' CDbl reads them as the fraction. For example, N2 "012345" reads as 123.45.
                Return CDbl(Mid(Me.m_Valeur, 1, Len(Me.m_Valeur) - nlen) & System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator & Right(Me.m_Valeur, nlen))
            End Get
            Set(ByVal vValue As Double)
                Dim fmt As String
                If nlen > 0 Then
                    ' The format has MaxSize characters including the separator, so it yields only
                    ' MaxSize-1 digits. The final PadLeft restores the full width once the
                    ' separator is removed.
                    fmt = ".".PadRight(nlen + 1, "0"c).PadLeft(Me.MaxSize, "0"c)
                Else
                    fmt = String.Empty.PadLeft(Me.MaxSize, "0"c)
                End If
                ' For N1 with MaxSize 4, 12.34 rounds to 12.3. The format "00.0" gives "12.3",
                ' removing the separator gives "123", and padding gives "0123".
                Me.m_Valeur = Math.Round(vValue, nlen).ToString(fmt).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(Me.MaxSize, "0"c)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre avec 2 decimales
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class N2
        Inherits NSX
        Private nlen As Integer = 2
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                Me.m_Utilisation += 1
                ' Same as N1 with two implied decimals: "012345" reads as 123.45.
                Return CDbl(Mid(Me.m_Valeur, 1, Len(Me.m_Valeur) - nlen) & System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator & Right(Me.m_Valeur, nlen))
            End Get
            Set(ByVal vValue As Double)
                Dim fmt As String
                If nlen > 0 Then
                    fmt = ".".PadRight(nlen + 1, "0"c).PadLeft(Me.MaxSize, "0"c)
                Else
                    fmt = String.Empty.PadLeft(Me.MaxSize, "0"c)
                End If
                ' With MaxSize 6, 123.456 rounds to 123.46, formats with "000.00" as "123.46", and
                ' is stored as "012346".
                Me.m_Valeur = Math.Round(vValue, nlen).ToString(fmt).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(Me.MaxSize, "0"c)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre avec 3 decimales
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class N3
        Inherits NSX
        Private nlen As Integer = 3
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                Me.m_Utilisation += 1
                ' Three implied decimals, so "012345" reads as 12.345.
                Return CDbl(Mid(Me.m_Valeur, 1, Len(Me.m_Valeur) - nlen) & System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator & Right(Me.m_Valeur, nlen))
            End Get
            Set(ByVal vValue As Double)
                Dim fmt As String
                If nlen > 0 Then
                    fmt = ".".PadRight(nlen + 1, "0"c).PadLeft(Me.MaxSize, "0"c)
                Else
                    fmt = String.Empty.PadLeft(Me.MaxSize, "0"c)
                End If
                ' With MaxSize 6, 1.2345 rounds to 1.234 (midpoint to even) and is stored as
                ' "001234".
                Me.m_Valeur = Math.Round(vValue, nlen).ToString(fmt).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(Me.MaxSize, "0"c)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre avec 4 decimales
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Public Class N4
        Inherits NSX
        Private nlen As Integer = 4
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                Me.m_Utilisation += 1
                ' Four implied decimals, so "012345" reads as 1.2345.
                Return CDbl(Mid(Me.m_Valeur, 1, Len(Me.m_Valeur) - nlen) & System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator & Right(Me.m_Valeur, nlen))
            End Get
            Set(ByVal vValue As Double)
                Dim fmt As String
                If nlen > 0 Then
                    fmt = ".".PadRight(nlen + 1, "0"c).PadLeft(Me.MaxSize, "0"c)
                Else
                    fmt = String.Empty.PadLeft(Me.MaxSize, "0"c)
                End If
                ' With MaxSize 6, 1.5 formats with "0.0000" as "1.5000" and is stored as "015000".
                Me.m_Valeur = Math.Round(vValue, nlen).ToString(fmt).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(Me.MaxSize, "0"c)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nombre avec 5 decimales
    ''' </summary>
    ''' <remarks></remarks>
    <System.Reflection.DefaultMember("Value")> Partial Public Class N5
        Inherits NSX
        ''' <summary>
        ''' Five implied decimal digits; the constructors only set the width and the raw text.
        ''' </summary>
        Private nlen As Integer = 5
        Public Sub New(ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, ByVal Longueur As Integer)
            MyBase.MaxSize = Longueur
            Me.m_Valeur = val
        End Sub
    End Class
#End Region

#End Region

End Class
