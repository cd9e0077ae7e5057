' Parses and writes the numeric fixed-width fields of download lines, and lays out two
' 240-character line types, 6ACH and 9ACH. Numeric fields keep their raw digits in m_Valeur with
' an implied decimal point nlen places from the right. S0, S2 and S5 also keep the last character
' for a '+' or '-' sign. LigneDownload holds an ordered list of field objects, and each line
' class's SetData cuts the raw line into fields by fixed column, so list indexes match the field
' properties. GetCSIOValues then rebuilds the line from the header, the subheader and every field
' in list order.
Imports System.Globalization

Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class N5
        Inherits NSX
        ''' <summary>
        ''' Reads and writes the unsigned implied-decimal form: the last nlen characters of m_Valeur
        ''' are the fraction, and no position is kept for a sign.
        ''' </summary>
        Public Overrides Property Value() As Double
            Get
                ' Each read of Value bumps the usage counter, so reads done only for display or
                ' checks are counted too.
                m_Utilisation += 1
                ' Rebuilds a decimal literal by putting the current culture's separator before the
                ' last nlen characters, the same culture CDbl parses with. For instance, with nlen
                ' 2 and m_Valeur '00001230', the text parsed is '000012' + separator + '30',
                ' giving 12.3.
                Return CDbl(Mid(m_Valeur, 1, Len(m_Valeur) - nlen) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + Microsoft.VisualBasic.Right(m_Valeur, nlen))
            End Get
            Set(value As Double)
                Dim DecSep As String
                ' Builds a custom format in which '.' stands for the decimal point. With nlen 2
                ' and MaxSize 8 it is '00000.00', seven digits plus the point; with nlen 0 it is
                ' eight zeros and no point.
                If nlen > 0 Then DecSep = ".".PadRight(nlen + 1, "0").PadLeft(MaxSize, "0") Else DecSep = String.Empty.PadLeft(MaxSize, "0")
                ' The formatted text may carry ',' or '.' depending on the culture, so both are
                ' stripped to leave bare digits. Example, nlen 2, MaxSize 8, value 12.3:
                ' '00012.30' becomes '0001230', then PadLeft gives '00001230'. Math.Round rounds
                ' midpoints to even, and PadLeft never truncates, so a value with too many integer
                ' digits yields a string longer than MaxSize.
                m_Valeur = Math.Round(value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty).PadLeft(MaxSize, "0")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Signed whole-number field of MaxSize characters: the last one is the sign and the rest are
    ''' zero-padded digits, e.g. 1234 in a width of 8 is stored as '0001234+'.
    ''' </summary>
    Public Class S0
        Inherits NSX
        ''' <summary>
        ''' S2 and S5 repeat this class's code and differ only in this value, so a change to the
        ''' parsing or formatting here has to be made in all three classes.
        ''' </summary>
        Private nlen As Integer = 0 'nb de décimales = 0
        ''' <summary>
        ''' Sets only the width; m_Valeur stays as the base class leaves it until Value is assigned.
        ''' </summary>
        Public Sub New(Longueur As Integer)
            MaxSize = Longueur
        End Sub
        ''' <summary>
        ''' Stores the raw column text unchecked; the getter's split assumes val is Longueur
        ''' characters long with the sign last, and a shorter val moves the split.
        ''' </summary>
        Public Sub New(ByVal val As String, Longueur As Integer)
            MaxSize = Longueur
            m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                m_Utilisation += 1
                ' Splits before the last nlen+1 characters, which hold the fraction and the
                ' trailing sign together. With nlen 0 and '0001234+', the text given to CDbl is
                ' '0001234' + separator + '+'. The split uses the stored string's length, not
                ' MaxSize.
                Return CDbl(Mid(m_Valeur, 1, Len(m_Valeur) - nlen - 1) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + Microsoft.VisualBasic.Right(m_Valeur, nlen + 1))
            End Get
            Set(ByVal value As Double)
                Dim DecSep As String
                ' One position is held back for the sign, so the format covers MaxSize-1
                ' characters: for MaxSize 8 and nlen 0 it is '0000000'.
                If nlen > 0 Then DecSep = ".".PadRight(nlen + 1, "0").PadLeft(MaxSize - 1, "0") Else DecSep = String.Empty.PadLeft(MaxSize - 1, "0")
                ' The sign is written separately as a trailing character, so the digits come from
                ' the absolute value. A negative that rounds to zero, such as -0.4 here, is stored
                ' as '0000000-'.
                If value < 0 Then
                    m_Valeur = (Math.Round(-value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "-").PadLeft(MaxSize, "0")
                Else
                    ' Zero and positive values get '+'. 1234 with MaxSize 8 gives '0001234', then
                    ' '0001234+', already 8 long, so the final PadLeft adds nothing.
                    m_Valeur = (Math.Round(value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "+").PadLeft(MaxSize, "0")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Signed field with two implied decimals, same layout as S0: the last character is the sign
    ''' and the two before it are the decimals.
    ''' </summary>
    Public Class S2
        Inherits NSX
        ''' <summary>
        ''' The only difference from S0 and S5; the getter and setter below read it to place the
        ''' decimal point.
        ''' </summary>
        Private nlen As Integer = 2 'nb de décimales = 2
        Public Sub New(Longueur As Integer)
            MaxSize = Longueur
        End Sub
        ''' <summary>
        ''' Keeps the raw column text as given, so its length must equal Longueur for the getter's
        ''' split to land on the decimals.
        ''' </summary>
        Public Sub New(ByVal val As String, Longueur As Integer)
            MaxSize = Longueur
            m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                m_Utilisation += 1
                ' Right takes nlen+1 = 3 characters, the two decimals and the sign: '0001250-'
                ' gives '00012' + separator + '50-' as the text parsed.
                Return CDbl(Mid(m_Valeur, 1, Len(m_Valeur) - nlen - 1) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + Microsoft.VisualBasic.Right(m_Valeur, nlen + 1))
            End Get
            Set(ByVal value As Double)
                Dim DecSep As String
                ' For MaxSize 8 the format is '0000.00', four integer digits and two decimals,
                ' leaving the eighth character for the sign.
                If nlen > 0 Then DecSep = ".".PadRight(nlen + 1, "0").PadLeft(MaxSize - 1, "0") Else DecSep = String.Empty.PadLeft(MaxSize - 1, "0")
                If value < 0 Then
                    ' Example -12.5: the rounded absolute value 12.5 formats as '0012.50',
                    ' stripping the point gives '001250', adding the sign gives '001250-', and
                    ' PadLeft makes '0001250-'.
                    m_Valeur = (Math.Round(-value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "-").PadLeft(MaxSize, "0")
                Else
                    m_Valeur = (Math.Round(value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "+").PadLeft(MaxSize, "0")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Signed field with five implied decimals, otherwise the same code as S0 and S2.
    ''' </summary>
    Public Class S5
        Inherits NSX
        ''' <summary>
        ''' With five decimals, a width of 10 stores 1.5 as '000150000+': the format '000.00000'
        ''' gives '001.50000', the point is removed, the sign is added, and one zero pads the front.
        ''' </summary>
        Private nlen As Integer = 5 'nb de décimales = 5
        Public Sub New(Longueur As Integer)
            MaxSize = Longueur
        End Sub
        Public Sub New(ByVal val As String, Longueur As Integer)
            MaxSize = Longueur
            m_Valeur = val
        End Sub
        Public Overrides Property Value() As Double
            Get
                m_Utilisation += 1
                ' Right takes six characters, five decimals plus the sign: '000150000+' gives
                ' '0001' + separator + '50000+'.
                Return CDbl(Mid(m_Valeur, 1, Len(m_Valeur) - nlen - 1) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + Microsoft.VisualBasic.Right(m_Valeur, nlen + 1))
            End Get
            Set(ByVal value As Double)
                Dim DecSep As String
                If nlen > 0 Then DecSep = ".".PadRight(nlen + 1, "0").PadLeft(MaxSize - 1, "0") Else DecSep = String.Empty.PadLeft(MaxSize - 1, "0")
                If value < 0 Then
                    m_Valeur = (Math.Round(-value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "-").PadLeft(MaxSize, "0")
                Else
                    m_Valeur = (Math.Round(value, nlen).ToString(DecSep).Replace(",", String.Empty).Replace(".", String.Empty) + "+").PadLeft(MaxSize, "0")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Base of every download line: a fixed total length m_Len, a type code, a header and
    ''' subheader, and an ordered list of field objects whose order fixes both the column layout and
    ''' the indexes that the subclasses' properties use.
    ''' </summary>
    Public MustInherit Class LigneDownload
        Public m_Ligne As String
        Public m_TypeElement As String
        Public m_Len As Integer
        ''' <summary>
        ''' Filled in column order by the subclass SetData. The typed properties address fields by
        ''' position here, so inserting or removing an entry shifts every later property.
        ''' </summary>
        Public m_lstChamp As List(Of ChampDownload)
        Public Entete As Entete
        Public SousEntete As SousEntete

        ''' <summary>
        ''' Only creates the empty field list; subclass constructors set m_TypeElement and m_Len and
        ''' load the fields.
        ''' </summary>
        Protected Sub New()
            m_lstChamp = New List(Of ChampDownload)
        End Sub

        Public ReadOnly Property ElementType() As String
            Get
                Return m_TypeElement
            End Get
        End Property

        Public ReadOnly Property ElementLen() As String
            Get
                ' Always at least three digits with leading zeros, e.g. 240 gives '240' and 85
                ' gives '085'.
                Return m_Len.ToString("000")
            End Get
        End Property

        Public ReadOnly Property Champs() As List(Of ChampDownload)
            Get
                Return m_lstChamp
            End Get
        End Property

        ''' <summary>
        ''' Serialises the line: header and subheader text, then every field's CSIOValue in list
        ''' order, so the output reflects any field objects replaced through the properties.
        ''' </summary>
        Public ReadOnly Property GetCSIOValues() As String
            Get
                Dim m_res As String = GetEnteteSousEntete()
                For Each Champ As ChampDownload In m_lstChamp
                    m_res &= Champ.CSIOValue
                Next
                ' Pads a short result to m_Len with '?', the same filler the constructors use for
                ' missing columns. PadRight never truncates, so fields whose text is wider than
                ' expected make the line longer than m_Len.
                Return m_res.PadRight(m_Len, "?")
            End Get
        End Property

        ''' <summary>
        ''' Overridable so a line type can emit different leading text; the default joins the
        ''' header, then the subheader.
        ''' </summary>
        Public Overridable Function GetEnteteSousEntete() As String
            Return Entete.CSIOValue & SousEntete.CSIOValue
        End Function
    End Class

#Region "6ACH"
    ''' <summary>
    ''' 6ACH line of 240 characters: columns 1 to 30 hold the header and subheader, and 25 fields
    ''' fill columns 31 to 240 with no gaps.
    ''' </summary>
    Public Class ld_6ACH
        Inherits LigneDownload

        ''' <summary>
        ''' Builds a blank 6ACH. With AutoFill, the header gets blanks, every field gets '?' filler,
        ''' and the header's designator and length become '6ACH' and '240'. Without AutoFill the
        ''' field list stays empty, so the typed properties throw on an index out of range until
        ''' fields are added.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6ACH"
            m_Len = 240
            If AutoFill Then
                ' Ten blanks for the header; the same string is then widened, so each later step
                ' sees the earlier columns as blanks.
                Dim data As String = "          "
                Entete.SetData(data)
                ' Thirty blanks cover columns 1 to 30 for the subheader; the fields start after
                ' them.
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)
                ' Columns 31 to 240 become '?', which is the text every field receives from
                ' SetData.
                data = data.PadRight(m_Len, "?")
                SetData(data)
                ' Set after SetData so these values replace the blanks the header was loaded with.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses one received 6ACH line; the header, the subheader and the fields are all read
        ''' from the same full string, each taking its own columns.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6ACH"
            m_Len = 240
            ' A length other than 240 only warns the user in a message box; parsing goes on either
            ' way.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6ACH (data<>len)")
                ' Short input is padded with '?' so every Mid below still returns its full width.
                ' Longer input is kept as is, and the fields below read nothing past column 240.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If

            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends the fields, so calling it on a line that already has fields doubles the list and
        ''' leaves the properties pointing at the first set. Mid positions are 1-based, and each
        ''' start equals the previous start plus its width.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4)) 'ACH01
            m_lstChamp.Add(New N0(Mid(data, 35, 3), 3)) 'ACH02
            m_lstChamp.Add(New N0(Mid(data, 38, 4), 4)) 'ACH03
            m_lstChamp.Add(New NM(Mid(data, 42, 60))) 'ACH04
            m_lstChamp.Add(New Svar(Mid(data, 102, 60), 60)) 'ACH05
            m_lstChamp.Add(New YN(Mid(data, 162, 1))) 'ACH06
            m_lstChamp.Add(New YN(Mid(data, 163, 1))) 'ACH07
            m_lstChamp.Add(New YN(Mid(data, 164, 1))) 'ACH08
            m_lstChamp.Add(New YN(Mid(data, 165, 1))) 'ACH09
            m_lstChamp.Add(New YN(Mid(data, 166, 1))) 'ACH10
            m_lstChamp.Add(New YN(Mid(data, 167, 1))) 'ACH11A
            m_lstChamp.Add(New Svar(Mid(data, 168, 1), 1)) 'ACH11B
            m_lstChamp.Add(New Svar(Mid(data, 169, 1), 1)) 'ACH11C
            m_lstChamp.Add(New Svar(Mid(data, 170, 4), 4)) 'ACH11D
            ' Six eight-character signed amounts in a row, at columns 174, 182, 190, 198, 206 and
            ' 214, each with seven digits and a trailing sign.
            m_lstChamp.Add(New S0(Mid(data, 174, 8), 8)) '+8+0 = z,zzz,zz9 'ACH11E
            m_lstChamp.Add(New S0(Mid(data, 182, 8), 8)) 'ACH12
            m_lstChamp.Add(New S0(Mid(data, 190, 8), 8))
            m_lstChamp.Add(New S0(Mid(data, 198, 8), 8))
            m_lstChamp.Add(New S0(Mid(data, 206, 8), 8))
            m_lstChamp.Add(New S0(Mid(data, 214, 8), 8))
            m_lstChamp.Add(New Svar(Mid(data, 222, 1), 1)) 'ACH17
            m_lstChamp.Add(New DT6(Mid(data, 223, 6))) 'ACH18
            m_lstChamp.Add(New N0(Mid(data, 229, 4), 4)) 'ACH19
            m_lstChamp.Add(New Svar(Mid(data, 233, 2), 2)) 'ACH20
            ' The last field ends at column 240 (235 + 6 - 1), exactly m_Len.
            m_lstChamp.Add(New Svar(Mid(data, 235, 6), 6)) 'ACH21
        End Sub

        ''' <summary>
        ''' Each field has two properties, the ACH number and a named alias, over the same list
        ''' slot; setting either replaces the object both return. The getters convert from
        ''' ChampDownload to the declared type, so a slot holding another field type throws
        ''' InvalidCastException at run time.
        ''' </summary>
        Public Property ACH01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property FXID4 As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ACH02() As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property RESPC As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property ACH03() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property FXID4_1 As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property ACH04() As NM
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property DRVNM As NM
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As NM)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property ACH05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property ACDES As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property ACH06() As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property CAGCD As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As YN)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property ACH07() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CAGCD_1 As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As YN)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property ACH08() As YN
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property CAGCD_2 As YN
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As YN)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property ACH09() As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property CAGCD_3 As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(value As YN)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property ACH10() As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property CAGCD_4 As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(value As YN)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property ACH11A() As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property CAGCD_5 As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property ACH11B() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property ACCCD As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property ACH11C() As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property ACCCD_1 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property ACH11D() As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property ZZZZZ() As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 14 is the first of the six S0 amounts; its Value is read and written in the signed
        ''' trailing-sign format.
        ''' </summary>
        Public Property ACH11E() As S0
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property DCAMT As S0
            Get
                Return m_lstChamp(14)
            End Get
            Set(value As S0)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property ACH12() As S0
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property BIAMT As S0
            Get
                Return m_lstChamp(15)
            End Get
            Set(value As S0)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property ACH13() As S0
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property PDAMT As S0
            Get
                Return m_lstChamp(16)
            End Get
            Set(value As S0)
                m_lstChamp(16) = value
            End Set
        End Property

        Public Property ACH14() As S0
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property ACCAP As S0
            Get
                Return m_lstChamp(17)
            End Get
            Set(value As S0)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property ACH15() As S0
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property COLAT As S0
            Get
                Return m_lstChamp(18)
            End Get
            Set(value As S0)
                m_lstChamp(18) = value
            End Set
        End Property

        Public Property ACH16() As S0
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property OPDAT As S0
            Get
                Return m_lstChamp(19)
            End Get
            Set(value As S0)
                m_lstChamp(19) = value
            End Set
        End Property

        Public Property ACH17() As Svar
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property ZZZZZ_1 As Svar
            Get
                Return m_lstChamp(20)
            End Get
            Set(value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property

        ''' <summary>
        ''' The only date field of the line, index 21, six characters from column 223.
        ''' </summary>
        Public Property ACH18() As DT6
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property DTLOS As DT6
            Get
                Return m_lstChamp(21)
            End Get
            Set(value As DT6)
                m_lstChamp(21) = value
            End Set
        End Property

        Public Property ACH19() As N0
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property FXID4_2 As N0
            Get
                Return m_lstChamp(22)
            End Get
            Set(value As N0)
                m_lstChamp(22) = value
            End Set
        End Property

        Public Property ACH20() As Svar
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property ZZZZZ_2 As Svar
            Get
                Return m_lstChamp(23)
            End Get
            Set(value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 24, the last entry added by SetData.
        ''' </summary>
        Public Property ACH21() As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property COCD As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property

    End Class
#End Region

#Region "9ACH"
    Partial Public Class ld_9ACH
        Inherits LigneDownload

        ''' <summary>
        ''' Same construction as ld_6ACH, with the type code '9ACH' and the same 240-character
        ''' length.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "9ACH"
            m_Len = 240
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?")
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses a received 9ACH line with the same length check and '?' padding as ld_6ACH.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "9ACH"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 9ACH (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If

            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Adds 28 fields covering columns 31 to 192. Columns 193 to 240 belong to no field, so
        ''' GetCSIOValues fills those 48 characters with '?' rather than echoing the input.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 20), 20)) 'ACH51
            ' From column 51 to 110, a two-character Svar and an eight-character S0 amount
            ' alternate six times.
            m_lstChamp.Add(New Svar(Mid(data, 51, 2), 2)) 'ACH52
            m_lstChamp.Add(New S0(Mid(data, 53, 8), 8)) 'ACH53
            m_lstChamp.Add(New Svar(Mid(data, 61, 2), 2)) 'ACH54
            m_lstChamp.Add(New S0(Mid(data, 63, 8), 8)) 'ACH55
            m_lstChamp.Add(New Svar(Mid(data, 71, 2), 2)) 'ACH56
            m_lstChamp.Add(New S0(Mid(data, 73, 8), 8)) 'ACH57
            m_lstChamp.Add(New Svar(Mid(data, 81, 2), 2)) 'ACH
            m_lstChamp.Add(New S0(Mid(data, 83, 8), 8)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 91, 2), 2)) 'ACH
            m_lstChamp.Add(New S0(Mid(data, 93, 8), 8)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 101, 2), 2)) 'ACH
            m_lstChamp.Add(New S0(Mid(data, 103, 8), 8)) 'ACH
            m_lstChamp.Add(New YN(Mid(data, 111, 1))) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 112, 1), 1)) 'ACH
            m_lstChamp.Add(New YN(Mid(data, 113, 1))) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 114, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 117, 1), 1)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 118, 25), 25)) 'ACH
            ' The only nine-character signed amount of this line, at columns 143 to 151.
            m_lstChamp.Add(New S0(Mid(data, 143, 9), 9)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 152, 20), 20)) 'ACH
            ' Seven three-character Svar fields follow, ending at column 192.
            m_lstChamp.Add(New Svar(Mid(data, 172, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 175, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 178, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 181, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 184, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 187, 3), 3)) 'ACH
            m_lstChamp.Add(New Svar(Mid(data, 190, 3), 3)) 'ACH
        End Sub

        ''' <summary>
        ''' As in ld_6ACH, each number property and its alias share one list slot.
        ''' </summary>
        Public Property ACH51() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property FILNO As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ACH52() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property ZZZZZ As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property ACH53() As S0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property NLSAM As S0
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As S0)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property ACH54() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property ZZZZZ_1 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property ACH55() As S0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property NLSAM_1 As S0
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As S0)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property ACH56() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property ZZZZZ_2 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property ACH57() As S0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property NLSAM_2 As S0
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As S0)
                m_lstChamp(6) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 7, the two-character Svar at columns 81 to 82.
        ''' </summary>
        Public Property ACH58() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
    End Class
#End Region

End Class
