' Wraps two fixed-width text records, 2TCG and 2TRG, as nested LigneDownload subclasses whose
' field values live in the inherited m_lstChamp list. Each named property reads or writes one list
' index. For 2TRG, a constructor sets m_TypeElement and m_Len, then passes the text to
' Entete.SetData for the header and to SetData, which slices characters 11 to 196 into 31 typed
' field objects in a fixed order. Nearly every index the properties touch has two names, so a
' write through one name is seen through the other. The properties only work once the list has
' been filled in the order SetData uses.
Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_2TCG
        Inherits LigneDownload

        ''' <summary>
        ''' STVNO_n sits at list index 2n and VERNO_n at 2n+1, so STVNO_1 uses 2 and VERNO_19 uses
        ''' 39. The nineteen pairs alternate Svar at even indices and DT2 at odd ones, covering the
        ''' 38 slots from 2 to 39.
        ''' </summary>
        Public Property STVNO_1 As Svar
            Get
                ' The stored element is converted to Svar on return, so the getter fails at
                ' runtime if index 2 holds an object of another type or the list has fewer than
                ' three entries.
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                ' The setter replaces the object in the slot rather than changing it, so a
                ' reference taken from an earlier get still points to the old object.
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' TCGnn maps to index nn minus 1, so TCG04 shares index 3 with VERNO_1. Both names return
        ''' the same DT2 object, and a write through either is visible through the other.
        ''' </summary>
        Public Property TCG04 As DT2
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO_1 and TCG04 must keep the same index if either is moved; otherwise the two names
        ''' no longer describe the same value.
        ''' </summary>
        Public Property VERNO_1 As DT2
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' From here on, STVNO_n equals TCG(2n+1) and VERNO_n equals TCG(2n+2). For n = 2 that
        ''' gives TCG05 at index 4 and TCG06 at index 5.
        ''' </summary>
        Public Property TCG05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' STVNO_2 resolves to index 4, the same Svar slot as TCG05, so assigning either one
        ''' replaces the value both return.
        ''' </summary>
        Public Property STVNO_2 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG06 and VERNO_2 share the DT2 slot at index 5; by the rule nn - 1, TCG06 lands on 5.
        ''' </summary>
        Public Property TCG06 As DT2
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property VERNO_2 As DT2
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 6 belongs to TCG07 and STVNO_3: 2 x 3 = 6 for the STVNO name, and 7 - 1 = 6 for
        ''' the TCG name.
        ''' </summary>
        Public Property TCG07 As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property STVNO_3 As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property TCG08 As DT2
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property VERNO_3 As DT2
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG09 and STVNO_4 both use index 8; any Svar stored here through one name is what the
        ''' other getter hands back.
        ''' </summary>
        Public Property TCG09 As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property STVNO_4 As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property TCG10 As DT2
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property VERNO_4 As DT2
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG11 pairs with STVNO_5 at index 10, following 2n = 10 and 11 - 1 = 10.
        ''' </summary>
        Public Property TCG11 As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property STVNO_5 As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG12 and VERNO_5 share index 11; a DT2 must be stored here, or the conversion in either
        ''' getter fails.
        ''' </summary>
        Public Property TCG12 As DT2
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property VERNO_5 As DT2
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property TCG13 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property STVNO_6 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property TCG14 As DT2
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property VERNO_6 As DT2
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property TCG15 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' STVNO_7 is the second name for TCG15 at index 14, since 2 x 7 = 14 and 15 - 1 = 14.
        ''' </summary>
        Public Property STVNO_7 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG16 and VERNO_7 both read index 15, so reading the pair costs nothing extra: it is the
        ''' same object.
        ''' </summary>
        Public Property TCG16 As DT2
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property VERNO_7 As DT2
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property TCG17 As Svar
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property STVNO_8 As Svar
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property TCG18 As DT2
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property VERNO_8 As DT2
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property TCG19 As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property STVNO_9 As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 19 is shared by TCG20 and VERNO_9, with 2 x 9 + 1 = 19 and 20 - 1 = 19.
        ''' </summary>
        Public Property TCG20 As DT2
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property VERNO_9 As DT2
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG21 and STVNO_10 reach index 20; the pattern continues unchanged through index 39.
        ''' </summary>
        Public Property TCG21 As Svar
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property STVNO_10 As Svar
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property TCG22 As DT2
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property VERNO_10 As DT2
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property TCG23 As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property STVNO_11 As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property TCG24 As DT2
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property VERNO_11 As DT2
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(23) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG25 and STVNO_12 share index 24 (2 x 12 = 24, 25 - 1 = 24).
        ''' </summary>
        Public Property TCG25 As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property STVNO_12 As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property TCG26 As DT2
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(25) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO_12 resolves to index 25, the same DT2 slot as TCG26.
        ''' </summary>
        Public Property VERNO_12 As DT2
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property TCG27 As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property STVNO_13 As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property TCG28 As DT2
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(27) = value
            End Set
        End Property
        Public Property VERNO_13 As DT2
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(27) = value
            End Set
        End Property
        Public Property TCG29 As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        Public Property STVNO_14 As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        ''' <summary>
        ''' TCG30 and VERNO_14 both use index 29; as with every pair, they must keep declaring the
        ''' same type, DT2, since they return the same element.
        ''' </summary>
        Public Property TCG30 As DT2
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property VERNO_14 As DT2
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property TCG31 As Svar
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property
        ''' <summary>
        ''' STVNO_15 shares index 30 with TCG31.
        ''' </summary>
        Public Property STVNO_15 As Svar
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property TCG32 As DT2
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property VERNO_15 As DT2
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property TCG33 As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(32) = value
            End Set
        End Property
        Public Property STVNO_16 As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(32) = value
            End Set
        End Property
        Public Property TCG34 As DT2
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(33) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO_16 is the second name of TCG34 at index 33.
        ''' </summary>
        Public Property VERNO_16 As DT2
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(33) = value
            End Set
        End Property
        Public Property TCG35 As Svar
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(34) = value
            End Set
        End Property
        Public Property STVNO_17 As Svar
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(34) = value
            End Set
        End Property
        Public Property TCG36 As DT2
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(35) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO_17 and TCG36 share index 35.
        ''' </summary>
        Public Property VERNO_17 As DT2
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(35) = value
            End Set
        End Property
        Public Property TCG37 As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property
        Public Property STVNO_18 As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property
        Public Property TCG38 As DT2
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(37) = value
            End Set
        End Property
        Public Property VERNO_18 As DT2
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(37) = value
            End Set
        End Property
        Public Property TCG39 As Svar
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(38) = value
            End Set
        End Property
        ''' <summary>
        ''' STVNO_19 is the last Svar slot, index 38, shared with TCG39.
        ''' </summary>
        Public Property STVNO_19 As Svar
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(38) = value
            End Set
        End Property
        Public Property TCG40 As DT2
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(39) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO_19 at index 39 is the highest slot these properties touch, so reading it needs a
        ''' list of at least 40 entries.
        ''' </summary>
        Public Property VERNO_19 As DT2
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(39) = value
            End Set
        End Property
    End Class

    Partial Public Class ld_2TRG
        Inherits LigneDownload
        ''' <summary>
        ''' This constructor parses no field text unless AutoFill is True; with AutoFill it builds a
        ''' blank record and parses that.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' Both values are set before the AutoFill branch because the padding below uses m_Len
            ' to size the blank record.
            m_TypeElement = "2TRG"
            m_Len = 240

            If AutoFill Then
                ' The ten blank characters form the header part. SetData starts reading at
                ' character 11, so the header and the fields never overlap.
                Dim strEntete As String = "          "
                Me.Entete.SetData(strEntete)
                ' Padding to m_Len with "?" gives a 240-character record, so each field is built
                ' from a run of "?" characters, for example two for TRG01 and eight for TRG02.
                strEntete = strEntete.PadRight(m_Len, "?")
                Me.SetData(strEntete)
                ' These two are assigned after the header was parsed from blanks, so their values
                ' come from ElementType and ElementLen rather than from the text.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses an existing record. Unlike the AutoFill path, the header is read from the first
        ''' characters of data itself, and GroupDesignator and GroupLength are not assigned here.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "2TRG"
            m_Len = 240

            ' A length mismatch shows a modal message box that blocks until it is dismissed;
            ' parsing then continues in either case.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 2TRG (data<>len)")
                ' Only short input is padded: a 200-character string gains 40 "?" characters to
                ' reach 240. A longer string is passed on unchanged, and SetData still reads only
                ' up to character 196.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' The header is parsed first, then the fields; both receive the same string, so the
            ' header and the fields come from the same text.
            Me.Entete.SetData(data)
            Me.SetData(data)
        End Sub
        ''' <summary>
        ''' Returns only the header's CSIOValue text; no value from m_lstChamp enters this string.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return (Me.Entete.CSIOValue())
        End Function
        ''' <summary>
        ''' Each call appends 31 objects to m_lstChamp, while the properties use fixed indices 0 to
        ''' 20. The list must therefore be empty before the call for TRG01 to land at index 0; a
        ''' second call adds another set after the first.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Mid is 1-based, so Mid(data, 11, 2) takes the two characters after the ten-character
            ' header. Each later start equals the previous start plus the previous length, for
            ' example 11 + 2 = 13.
            m_lstChamp.Add(New DT2(Mid(data, 11, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 13, 8), 8))
            m_lstChamp.Add(New Svar(Mid(data, 21, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 22, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 23, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 25, 1), 1))
            ' Index 6 is the only SvarLOBRC slot and covers characters 26 to 30; TRG07 and LOBRC
            ' expect exactly this type at index 6.
            m_lstChamp.Add(New SvarLOBRC(Mid(data, 26, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 34, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 35, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 36, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 37, 1), 1))
            ' The next six entries alternate 10- and 25-character Svar fields from character 38 to
            ' 142. Indices 12, 14 and 16 are 10 long, and indices 13, 15 and 17 are 25 long.
            m_lstChamp.Add(New Svar(Mid(data, 38, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 48, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 73, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 83, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 108, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 118, 25), 25))
            ' Index 18 is an N0 on characters 143 to 146, index 19 a DT6 on 147 to 152, and index
            ' 20 an N0 on 153 to 156. These back TRG19, TRG20 and TRG21.
            m_lstChamp.Add(New N0(Mid(data, 143, 4), 4))
            m_lstChamp.Add(New DT6(Mid(data, 147, 6)))
            m_lstChamp.Add(New N0(Mid(data, 153, 4), 4))
            ' Indices 21 to 30, characters 157 to 196, are filled here but have no named property
            ' among those below, so they can only be reached through m_lstChamp by position.
            m_lstChamp.Add(New Svar(Mid(data, 157, 4), 4))
            m_lstChamp.Add(New DT6(Mid(data, 161, 6)))
            m_lstChamp.Add(New N0(Mid(data, 167, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 168, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 171, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 181, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 186, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 191, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 193, 3), 3))
            ' The last field is a single YN character at 196; characters 197 to 240 of the record
            ' are not read into any field.
            m_lstChamp.Add(New YN(Mid(data, 196, 1)))
        End Sub

        ''' <summary>
        ''' TRGnn maps to index nn minus 1, from TRG01 at 0 through TRG21 at 20, and each TRG name
        ''' has a second name on the same slot, here VERNO.
        ''' </summary>
        Public Property TRG01 As DT2
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' VERNO returns the same DT2 object as TRG01, which SetData built from characters 11 and
        ''' 12.
        ''' </summary>
        Public Property VERNO As DT2
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As DT2)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG02 and SFTLV share index 1, the eight-character Svar taken from characters 13 to 20.
        ''' </summary>
        Public Property TRG02 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property SFTLV As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Indices 2 to 5 hold the one-, one-, two- and one-character fields at 21, 22, 23 to 24
        ''' and 25.
        ''' </summary>
        Public Property TRG03 As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property TRIMG As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property TRG04 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property ATMLV As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property TRG05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property TRCAT As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property TRG06 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property RTGCD As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' Declared as SvarLOBRC, unlike its neighbours, because SetData stores a SvarLOBRC at
        ''' index 6.
        ''' </summary>
        Public Property TRG07 As SvarLOBRC
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As SvarLOBRC)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property LOBRC As SvarLOBRC
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As SvarLOBRC)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG08 and TRFNC use index 7, the three characters 31 to 33. TRG09 to TRG12, which
        ''' follow, each cover one character, 34 to 37.
        ''' </summary>
        Public Property TRG08 As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property TRFNC As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property TRG09 As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property PCYCL As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property TRG10 As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property IMODE As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property TRG11 As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property SPLRO As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property TRG12 As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property ERPOP As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG13/FTADD at index 12 (characters 38 to 47) and TRG14/ITADD at index 13 (48 to 72) are
        ''' followed by TRG15/FTADD_1 and TRG16/ITADD_1 at 14 and 15, with the same 10 and 25
        ''' widths.
        ''' </summary>
        Public Property TRG13 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property FTADD As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property TRG14 As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property ITADD As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property TRG15 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' FTADD_1 has the same width as FTADD but its own slot, index 14 against 12, so the two
        ''' hold independent values.
        ''' </summary>
        Public Property FTADD_1 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property TRG16 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property ITADD_1 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG17/SPHDL and TRG18/ORGRF at indices 16 and 17 repeat the 10 and 25 width pattern on
        ''' characters 108 to 142.
        ''' </summary>
        Public Property TRG17 As Svar
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property SPHDL As Svar
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property TRG18 As Svar
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property ORGRF As Svar
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' Typed N0 because SetData builds an N0 at index 18 from characters 143 to 146.
        ''' </summary>
        Public Property TRG19 As N0
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property TRSEQ As N0
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' The DT6 slot at index 19, built from the six characters 147 to 152.
        ''' </summary>
        Public Property TRG20 As DT6
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property TRDTE As DT6
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' TRSEQ_1 is a separate slot from TRSEQ, index 20 against 18; both are four-character N0
        ''' fields.
        ''' </summary>
        Public Property TRG21 As N0
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property TRSEQ_1 As N0
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As N0)
                ' TRG21 is the highest index these properties touch. SetData adds 31 entries, so
                ' index 20 exists once it has run.
                m_lstChamp(20) = value
            End Set
        End Property
    End Class

End Class
