' Defines fixed-width 240-character record lines for four element types, each a LigneDownload that
' splits one input string into a header, a sub-header and a list of typed fields. A constructor
' sets the type code and length, checks or builds the text, then passes the whole string in turn
' to Entete.SetData, SousEntete.SetData and the class's own SetData. SetData appends one field
' object per slice, taking body slices from character 31 onward. Each field is then reached by its
' position in m_lstChamp through two properties, a numbered one and a mnemonic one, so both names
' read and replace the same list slot.
Partial Public Class cDownload
    Implements IDisposable

#Region "Table de données"

    Partial Public Class ld_6CAF
        Inherits LigneDownload

        ''' <summary>
        ''' Appends seventeen field objects in a fixed order, and the properties below read slots 0
        ''' to 16 by that order. The properties therefore line up with these fields only if
        ''' m_lstChamp was empty when this ran and the Add order is kept. Mid is 1-based, so
        ''' Mid(data, 31, 8) takes characters 31 to 38. The slices run back to back from 31 to 184,
        ''' and characters 185 to 240 of a 240-character line are not read here.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Where a field takes a width, it matches the slice length. With short input, Mid
            ' returns fewer characters, or an empty string once the start position passes the end
            ' of data.
            m_lstChamp.Add(New N0(Mid(data, 31, 8), 8))  ' 96
            ' Single-character slice at 39, right after the 8-character slice 31-38.
            m_lstChamp.Add(New YN(Mid(data, 39, 1)))  ' 97
            m_lstChamp.Add(New Svar(Mid(data, 40, 2), 2))  ' 98
            ' Two 30-character slices, 42-71 and 73-102, are separated by the single character at
            ' 72.
            m_lstChamp.Add(New Svar(Mid(data, 42, 30), 30))  ' 99
            m_lstChamp.Add(New YN(Mid(data, 72, 1)))  ' 100
            m_lstChamp.Add(New Svar(Mid(data, 73, 30), 30))  ' 101
            ' Three one-character slices in a row, at 103, 104 and 105.
            m_lstChamp.Add(New YN(Mid(data, 103, 1)))  ' 102
            m_lstChamp.Add(New YN(Mid(data, 104, 1)))  ' 103
            m_lstChamp.Add(New YN(Mid(data, 105, 1)))  ' 104
            ' Characters 106 to 129. The four date slices that follow start at 130, 138, 146 and
            ' 154, each 8 long, with no width argument.
            m_lstChamp.Add(New Svar(Mid(data, 106, 24), 24))  ' 105
            m_lstChamp.Add(New DT8(Mid(data, 130, 8)))  ' 106
            m_lstChamp.Add(New DT8(Mid(data, 138, 8)))  ' 107
            m_lstChamp.Add(New DT8(Mid(data, 146, 8)))  ' 108
            m_lstChamp.Add(New DT8(Mid(data, 154, 8)))  ' 109
            ' Last three slices: 162-171, 172-181 and the 3-character field at 182-184.
            m_lstChamp.Add(New Svar(Mid(data, 162, 10), 10))  ' 110
            m_lstChamp.Add(New Svar(Mid(data, 172, 10), 10))  ' 111
            m_lstChamp.Add(New Svar(Mid(data, 182, 3), 3))  ' 112
        End Sub

        ' Champs obligatoires
        Public Property CAF01() As N0  ' 96
            Get
                ' CAF01 and LIABI both cast m_lstChamp(0) to N0. A value set through one name is
                ' therefore returned by the other.
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal value As N0)
                ' The setter replaces the object in the slot rather than changing the existing
                ' field. A reference taken earlier from either getter keeps pointing at the old
                ' object.
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property LIABI() As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property CAF02() As YN  ' 97
            Get
                ' CType throws InvalidCastException if slot 1 holds something other than a YN.
                ' Through these typed setters only a YN can be stored there.
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property NAME() As YN
            Get
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property CAF03() As Svar  ' 98
            Get
                ' Slot 2 is the 2-character slice at 40-41, shared with STATE.
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property STATE() As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property CAF04() As Svar  ' 99
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property STTRA() As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property CAF05() As YN  ' 100
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property STCOM() As YN
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property CAF06() As Svar  ' 101
            Get
                ' Slot 5 is the second 30-character slice, 73-102, shared with STRFL.
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property STRFL() As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property CAF07() As YN  ' 102
            Get
                Return CType(m_lstChamp(6), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property ICCFM() As YN
            Get
                Return CType(m_lstChamp(6), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CAF08() As YN  ' 103
            Get
                Return CType(m_lstChamp(7), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property FORME() As YN
            Get
                Return CType(m_lstChamp(7), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property CAF09() As YN  ' 104
            Get
                Return CType(m_lstChamp(8), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property HAULI() As YN
            Get
                Return CType(m_lstChamp(8), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property CAF10() As Svar  ' 105
            Get
                ' Slot 9 holds characters 106-129, shared with PROV.
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property CAF11() As DT8  ' 106
            Get
                ' Slot 10 is the first of the four 8-character date slices (130-137). Slots 11, 12
                ' and 13 follow at 138, 146 and 154.
                Return CType(m_lstChamp(10), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property EFFDT() As DT8
            Get
                Return CType(m_lstChamp(10), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property CAF12() As DT8  ' 107
            Get
                Return CType(m_lstChamp(11), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property EXPDT() As DT8
            Get
                Return CType(m_lstChamp(11), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property CAF13() As DT8  ' 108
            Get
                Return CType(m_lstChamp(12), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property CANCL() As DT8
            Get
                Return CType(m_lstChamp(12), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property CAF14() As DT8  ' 109
            Get
                Return CType(m_lstChamp(13), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property STAMP() As DT8
            Get
                Return CType(m_lstChamp(13), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property CAF15() As Svar  ' 110
            Get
                ' Slot 14 is the 10-character slice 162-171, shared with DOCKE.
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property DOCKE() As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property CAF16() As Svar  ' 111
            Get
                Return CType(m_lstChamp(15), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property FILIN() As Svar
            Get
                Return CType(m_lstChamp(15), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property CAF17() As Svar  ' 112
            Get
                ' Slot 16 is the final field, parsed from 182 to 184. A new field after it would
                ' need a new Add in SetData, a slot 17 and matching properties.
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One 240-character line whose body holds nine fields from character 31 to 77. Both names of
    ''' each field share a single slot in m_lstChamp.
    ''' </summary>
    Public Class ld_6CDI
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill False, only the type code and length are set, and no header, sub-header or
        ''' field is parsed.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code and length are set first because m_Len drives the padding and the
            ' length check below.
            m_TypeElement = "6CDI"
            m_Len = 240
            If AutoFill Then
                ' Ten blanks, passed as they are to Entete.SetData.
                Dim myData As String = "          "
                Me.Entete.SetData(myData)
                ' PadRight extends the 10 blanks to 30, so SousEntete receives characters 1 to 30
                ' as spaces.
                myData = myData.PadRight(30, " "c)
                Me.SousEntete.SetData(myData)
                ' Padding from 30 to 240 with '?' makes every body slice read as question marks;
                ' for example, Mid(myData, 31, 4) gives "????".
                myData = myData.PadRight(m_Len, "?"c)
                ' The body fields are built from the '?' filler, not from blanks.
                SetData(myData)
                'fill the extra information
                Entete.GroupDesignator = ElementType
                ' Set after all parsing, so these values replace the blank header values.
                ' ElementType and ElementLen are read after m_TypeElement and m_Len were assigned
                ' above.
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' Parses one received line, expected to be exactly 240 characters.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6CDI"
            m_Len = 240
            ' Any other length shows a modal message box, and construction then continues.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6CDI (data<>len)")
                ' Only short input is padded; for example, a 200-character line gets 40 '?'
                ' characters. A longer line is kept whole, and SetData never reads past character
                ' 77.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If

            End If

            ' All three parsers get the same full string, in this order, and each picks its own
            ' positions. The body starts at 31.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Nine fields in contiguous slices: 31-34, 35, 36-43, 44-45, 46-70, 71-72, 73, 74 and
        ''' 75-77. The properties below assume this Add order and an empty list beforehand.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))  ' 129
            m_lstChamp.Add(New Svar(Mid(data, 35, 1), 1))  ' 130
            ' The date field takes no width, only its 8-character slice 36-43.
            m_lstChamp.Add(New DT8(Mid(data, 36, 8)))  ' 131
            m_lstChamp.Add(New Svar(Mid(data, 44, 2), 2))  ' 132
            ' The longest field in this record: 25 characters, 46-70.
            m_lstChamp.Add(New Svar(Mid(data, 46, 25), 25))  ' 133
            m_lstChamp.Add(New Svar(Mid(data, 71, 2), 2))  ' 134
            m_lstChamp.Add(New YN(Mid(data, 73, 1)))  ' 135
            m_lstChamp.Add(New YN(Mid(data, 74, 1)))  ' 136
            ' Last slice, 75-77. Characters 78 to 240 are not read by this method.
            m_lstChamp.Add(New N0(Mid(data, 75, 3), 3))  ' 137
        End Sub

        ' Champs obligatoires
        Public Property CDI01() As N0  ' 129
            Get
                ' CDI01 and FXDID are two names for slot 0, so both return the same object.
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property FXDID() As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property CDI02() As Svar  ' 130
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property DRACD() As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property CDI03() As DT8  ' 131
            Get
                ' Slot 2 is the date slice 36-43, shared with BIRDT.
                Return CType(m_lstChamp(2), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property BIRDT() As DT8
            Get
                Return CType(m_lstChamp(2), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property CDI04() As Svar  ' 132
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property CDI05() As Svar  ' 133
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property LICNO() As Svar
            Get
                ' Slot 4 holds the 25-character slice, shared with CDI05.
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property CDI06() As Svar  ' 134
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property DRLEC() As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property CDI07() As YN  ' 135
            Get
                Return CType(m_lstChamp(6), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property OCDRI() As YN
            Get
                Return CType(m_lstChamp(6), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CDI08() As YN  ' 136
            Get
                Return CType(m_lstChamp(7), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property EXDRI() As YN
            Get
                Return CType(m_lstChamp(7), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property CDI09() As N0  ' 137
            Get
                ' Slot 8 is the last field; PCFLT reads the same object.
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property PCFLT() As N0
            Get
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One 240-character line whose body holds fifteen fields from character 31 to 125, each with a
    ''' numbered and a mnemonic property over one slot.
    ''' </summary>
    Public Class ld_5CHG
        Inherits LigneDownload

        ''' <summary>
        ''' Same AutoFill sequence as the other types: 10 blanks to the header, 30 to the
        ''' sub-header, '?' filler for the body, then the header designator and length.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5CHG"
            m_Len = 240
            If AutoFill Then
                Dim myData As String = "          "
                Me.Entete.SetData(myData)
                myData = myData.PadRight(30, " "c)
                Me.SousEntete.SetData(myData)
                ' The filler makes, for example, the 12-character slice at 43 read as twelve '?'
                ' characters.
                myData = myData.PadRight(m_Len, "?"c)
                SetData(myData)
                'fill the extra information
                Entete.GroupDesignator = ElementType
                ' Assigned last so the values set at construction are not overwritten by the blank
                ' header parse.
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' Parses one received 5CHG line. The type code and length must be set before the length
        ''' check uses m_Len.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5CHG"
            m_Len = 240
            ' A wrong length raises a message box but does not stop construction.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5CHG (data<>len)")
                If Len(data) < m_Len Then
                    ' Short input is padded with '?' up to 240. Longer input is passed on
                    ' unchanged.
                    data = data.PadRight(m_Len, "?"c)
                End If

            End If

            ' The header, sub-header and body all read from the same full string, and the body
            ' slices start at 31.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Fifteen contiguous slices: 31-32, 33-38, 39-42, 43-54, four of 6 characters from 55 to
        ''' 78, 79-82, 83-85, 86-89, 90-101, 102-109, 110-121 and 122-125. Characters 126 to 240 are
        ''' not read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))  ' 116
            ' The DT6 and DT4 fields take only text, with widths fixed by their slices: 33-38 and
            ' 39-42.
            m_lstChamp.Add(New DT6(Mid(data, 33, 6)))  ' 117
            m_lstChamp.Add(New DT4(Mid(data, 39, 4)))  ' 118
            m_lstChamp.Add(New S2(Mid(data, 43, 12), 12))  ' 119
            ' Four 6-character slices back to back, starting at 55, 61, 67 and 73, each with width
            ' 6.
            m_lstChamp.Add(New N4(Mid(data, 55, 6), 6))  ' 120
            m_lstChamp.Add(New N4(Mid(data, 61, 6), 6))  ' 121
            m_lstChamp.Add(New N4(Mid(data, 67, 6), 6))  ' 122
            m_lstChamp.Add(New N4(Mid(data, 73, 6), 6))  ' 123
            ' Two number slices of different widths: 79-82 (4) and 83-85 (3).
            m_lstChamp.Add(New N0(Mid(data, 79, 4), 4))  ' 124
            m_lstChamp.Add(New N0(Mid(data, 83, 3), 3))  ' 125
            m_lstChamp.Add(New Svar(Mid(data, 86, 4), 4))  ' 126
            ' Two 12-character slices, 90-101 and 110-121, around the 8-character date slice at
            ' 102-109.
            m_lstChamp.Add(New S2(Mid(data, 90, 12), 12))  ' 127
            m_lstChamp.Add(New DT8(Mid(data, 102, 8)))  ' 128
            m_lstChamp.Add(New S2(Mid(data, 110, 12), 12))  ' 129
            ' Last slice, 122-125, with width 4.
            m_lstChamp.Add(New N2(Mid(data, 122, 4), 4))  ' 130
        End Sub

        ' Champs obligatoires
        Public Property CHG01() As Svar  ' 116
            Get
                ' CHG01 and CHGCD share slot 0. A set through either replaces the object both
                ' return.
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property CHGCD() As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property CHG02() As DT6  ' 117
            Get
                Return CType(m_lstChamp(1), DT6)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property EFFDT() As DT6
            Get
                Return CType(m_lstChamp(1), DT6)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property CHG03() As DT4  ' 118
            Get
                Return CType(m_lstChamp(2), DT4)
            End Get
            Set(ByVal value As DT4)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property ACCMO() As DT4
            Get
                Return CType(m_lstChamp(2), DT4)
            End Get
            Set(ByVal value As DT4)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property CHG04() As S2  ' 119
            Get
                ' Slot 3 is the first 12-character slice, 43-54, shared with AMNT.
                Return CType(m_lstChamp(3), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property AMNT() As S2
            Get
                Return CType(m_lstChamp(3), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property CHG05() As N4  ' 120
            Get
                Return CType(m_lstChamp(4), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' COMRT is slot 4. COMRT_1 and COMRT_2 below are separate slots 6 and 7, not aliases of
        ''' it.
        ''' </summary>
        Public Property COMRT() As N4
            Get
                Return CType(m_lstChamp(4), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property CHG06() As N4  ' 121
            Get
                Return CType(m_lstChamp(5), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property COMSA() As N4
            Get
                Return CType(m_lstChamp(5), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property CHG07() As N4  ' 122
            Get
                Return CType(m_lstChamp(6), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property COMRT_1() As N4
            Get
                ' Slot 6 is the 6-character slice 67-72.
                Return CType(m_lstChamp(6), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CHG08() As N4  ' 123
            Get
                Return CType(m_lstChamp(7), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property COMRT_2() As N4
            Get
                ' Slot 7 is the 6-character slice 73-78.
                Return CType(m_lstChamp(7), N4)
            End Get
            Set(ByVal value As N4)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property CHG09() As N0  ' 124
            Get
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property FXID4() As N0
            Get
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property CHG10() As N0  ' 125
            Get
                Return CType(m_lstChamp(9), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property VKHNO() As N0
            Get
                Return CType(m_lstChamp(9), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property CHG11() As Svar  ' 126
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property GRPIC() As Svar
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property CHG12() As S2  ' 127
            Get
                ' Slot 11 is the 12-character slice 90-101, shared with COMAT.
                Return CType(m_lstChamp(11), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property COMAT() As S2
            Get
                Return CType(m_lstChamp(11), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property CHG13() As DT8  ' 128
            Get
                ' Slot 12 is the only 8-character date in this record, 102-109, shared with POSDT.
                Return CType(m_lstChamp(12), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property POSDT() As DT8
            Get
                Return CType(m_lstChamp(12), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property CHG14() As S2  ' 129
            Get
                Return CType(m_lstChamp(13), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property NTAMT() As S2
            Get
                ' Slot 13 is the last 12-character slice, 110-121.
                Return CType(m_lstChamp(13), S2)
            End Get
            Set(ByVal value As S2)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property CHG15() As N2  ' 130
            Get
                Return CType(m_lstChamp(14), N2)
            End Get
            Set(ByVal value As N2)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property ACPCT() As N2
            Get
                ' Slot 14 is the final field, 122-125. Any added field would take slot 15 and need
                ' a new Add in SetData.
                Return CType(m_lstChamp(14), N2)
            End Get
            Set(ByVal value As N2)
                m_lstChamp(14) = value
            End Set
        End Property

    End Class

    Partial Public Class ld_6CIE
        Inherits LigneDownload

        ''' <summary>
        ''' Builds a blank 6CIE line using the same sequence as the other types, calling this
        ''' class's SetData on the '?'-filled body.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6CIE"
            m_Len = 240
            If AutoFill Then
                Dim myData As String = "          "
                Me.Entete.SetData(myData)
                myData = myData.PadRight(30, " "c)
                Me.SousEntete.SetData(myData)
                ' The header and sub-header keep their blanks, and characters 31 to 240 become
                ' '?'.
                myData = myData.PadRight(m_Len, "?"c)
                SetData(myData)
                'fill the extra information
                Entete.GroupDesignator = ElementType
                ' Applied after parsing, so the designator and length replace the blank header
                ' values.
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' Parses one received 6CIE line. It pads short input but keeps long input whole.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6CIE"
            m_Len = 240
            ' A wrong length shows a modal message box, then continues.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6CIE (data<>len)")
                If Len(data) < m_Len Then
                    ' For example, a 230-character line gets 10 '?' characters to reach 240.
                    data = data.PadRight(m_Len, "?"c)
                End If

            End If

            ' Header, sub-header and body parsing run in this order on the same string.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

    End Class

#End Region

End Class
