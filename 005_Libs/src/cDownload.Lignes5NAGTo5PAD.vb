' Each nested class in cDownload models one fixed-width download record of 240 characters, built
' on LigneDownload. The shown constructors set a four-character type code and the length, then
' fill the header objects Entete and SousEntete. SetData cuts the body, from position 31 on, into
' typed field objects with Mid and appends them to m_lstChamp in layout order. Most fields are
' reachable through two properties, a numbered one and a mnemonic one, that read and write the
' same list slot. Those slot numbers therefore have to stay in step with the order of the Add
' calls.
Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_5NAG
        Inherits LigneDownload
#Region "Champs"
        ''' <summary>
        ''' PHONE_1 reads slot 11 of m_lstChamp. This part of ld_5NAG only adds accessors, so slots
        ''' 11 to 13 must match the order in which the record's fields are appended when it is
        ''' parsed.
        ''' </summary>
        Public Property PHONE_1() As Libs.cDownload.N0
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' NAG13 and BIRDT both map slot 12. Assigning through either one replaces the single
        ''' object that the other one returns.
        ''' </summary>
        Public Property NAG13() As Libs.cDownload.DT8
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Libs.cDownload.DT8)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' This is the mnemonic twin of NAG13. It has the same slot and the same DT8 object, so a
        ''' change made through one name shows through the other.
        ''' </summary>
        Public Property BIRDT() As Libs.cDownload.DT8
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Libs.cDownload.DT8)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' NAG14 and CNTRY share slot 13 in the same way. The setter stores the passed object
        ''' itself in the list.
        ''' </summary>
        Public Property NAG14() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other aliases, CNTRY has no storage of its own. It only indexes m_lstChamp, so
        ''' it fails at run time if the list holds fewer than 14 entries.
        ''' </summary>
        Public Property CNTRY() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(13) = value
            End Set
        End Property

#End Region
    End Class
End Class

Partial Public Class cDownload
    Implements IDisposable

    ''' <summary>
    ''' A "6NTL" record with thirteen fields that run without gaps from position 31 to 113.
    ''' Positions 114 to 240 are not parsed into any field.
    ''' </summary>
    Public Class ld_6NTL
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill False, only the type code and the length are set. SetData is not called,
        ''' so no fields are added to m_lstChamp here.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "6NTL"
            ' m_Len is assigned before the AutoFill branch because the padding below reads it to
            ' size the blank record.
            m_Len = 240

            If AutoFill Then
                Dim str As String
                ' Entete receives ten blanks, while SousEntete, on the next step, receives the
                ' same blanks widened to 30 characters.
                str = "          "
                Entete.SetData(str)
                str = str.PadRight(30, " ")
                SousEntete.SetData(str)

                ' The blank prefix is padded with "?" from position 31 to 240. Every field is
                ' therefore built from a run of "?", for example FIXID from "????".
                str = str.PadRight(m_Len, "?")
                SetData(str)

                ' The header's group designator and group length are set only after the fields
                ' exist. They are taken from the base class's ElementType and ElementLen rather
                ' than from the blank header text.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' This constructor builds the record from an existing line of text. The same string feeds
        ''' the two header objects and then the field parser.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "6NTL"
            m_Len = 240
            ' A wrong length does not stop construction. MsgBox shows a modal message, which
            ' blocks until the user dismisses it, and then the code continues with the data.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6NTL (data<>len)", , )
                ' Only short input is padded. Twenty characters gain 220 "?" to reach 240. An
                ' input of 250 is kept as it is, and SetData never reads past position 113, so the
                ' surplus tail is ignored by the field parse.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' Both header objects receive the whole record string. What each one extracts is
            ' decided by its own SetData.
            Entete.SetData(data)
            SousEntete.SetData(data)

            SetData(data)


        End Sub

        ''' <summary>
        ''' Mid is 1-based, and each start equals the previous start plus the previous width, for
        ''' example 31+4=35 and 35+4=39. Fields are appended, so the property slots 0 to 12 match
        ''' this order only when the list starts empty and SetData runs once per instance.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Slot 0, positions 31 to 34, is exposed as NTL01 and FIXID.
            m_lstChamp.Add(New Svar(Mid(data, 31, 4), 4))
            ' Slot 1, positions 35 to 38, is exposed as NTL02 and FXID4. In ld_6ODI the same
            ' mnemonic FXID4 is slot 0 at positions 31 to 34.
            m_lstChamp.Add(New N0(Mid(data, 35, 4), 4))
            m_lstChamp.Add(New N1(Mid(data, 39, 3), 3))
            m_lstChamp.Add(New N1(Mid(data, 42, 3), 3))
            m_lstChamp.Add(New N1(Mid(data, 45, 3), 3))
            ' DTCY, like YN below, is built from the slice alone with no width argument. Four
            ' characters are cut here, at 48 to 51.
            m_lstChamp.Add(New DTCY(Mid(data, 48, 4)))
            m_lstChamp.Add(New Svar(Mid(data, 52, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 62, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 82, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 84, 20), 20))
            ' Slot 10 spans eight characters, 104 to 111, and is exposed as NTL11 and PRICE.
            m_lstChamp.Add(New N0(Mid(data, 104, 8), 8))
            ' The last two fields are single characters, at 112 and 113, in slots 11 and 12.
            m_lstChamp.Add(New YN(Mid(data, 112, 1)))
            m_lstChamp.Add(New YN(Mid(data, 113, 1)))
        End Sub

#Region "Champs"
        ''' <summary>
        ''' Each NTLnn property has a mnemonic partner on the same slot, NTL01 with FIXID through
        ''' NTL13 with USED. Renumbering one side without the other would split a field in two.
        ''' </summary>
        Public Property NTL01() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property FIXID() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property NTL02() As Libs.cDownload.N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property FXID4() As Libs.cDownload.N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property NTL03() As Libs.cDownload.N1
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property LENGT() As Libs.cDownload.N1
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property NTL04() As Libs.cDownload.N1
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property WIDTH() As Libs.cDownload.N1
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property NTL05() As Libs.cDownload.N1
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property TONCA() As Libs.cDownload.N1
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.N1)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property NTL06() As Libs.cDownload.DTCY
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DTCY)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' YEAR and NTL06 both return slot 5, the DTCY built from positions 48 to 51.
        ''' </summary>
        Public Property YEAR() As Libs.cDownload.DTCY
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DTCY)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property NTL07() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property MAKE() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property NTL08() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property MODEL() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property NTL09() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property TYNTL() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property NTL10() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property VINNO() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property NTL11() As Libs.cDownload.N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' PRICE shares slot 10 with NTL11, and its setter swaps in the N0 object it is given.
        ''' </summary>
        Public Property PRICE() As Libs.cDownload.N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property NTL12() As Libs.cDownload.YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Libs.cDownload.YN)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property RADIU() As Libs.cDownload.YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Libs.cDownload.YN)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property NTL13() As Libs.cDownload.YN
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Libs.cDownload.YN)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property USED() As Libs.cDownload.YN
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Libs.cDownload.YN)
                m_lstChamp(12) = value
            End Set
        End Property

#End Region
    End Class
End Class


Partial Public Class cDownload
    Implements IDisposable

    ''' <summary>
    ''' A "6ODI" record with nine fields at positions 31 to 52. The rest of the 240 characters is
    ''' not parsed.
    ''' </summary>
    Public Class ld_6ODI
        Inherits LigneDownload
        ''' <summary>
        ''' This follows the same AutoFill pattern as ld_6NTL. The ten- and thirty-blank header and
        ''' the "?" body are created only when AutoFill is True.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "6ODI"
            m_Len = 240

            If AutoFill Then
                Dim str As String
                str = "          "
                Entete.SetData(str)
                str = str.PadRight(30, " ")
                SousEntete.SetData(str)

                ' After padding, the nine fields read "?" runs, for example four for FXID4 and two
                ' for OCCUR at 51 to 52.
                str = str.PadRight(m_Len, "?")
                SetData(str)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "6ODI"
            m_Len = 240
            ' The same length rule applies here: a message box appears on any mismatch, and
            ' padding with "?" happens only when the input is short.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6ODI (data<>len)", , )
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)

            SetData(data)


        End Sub

        ''' <summary>
        ''' The widths 4, 3, 2, 2, 2, 3, 2, 2 and 2 give starts of 31, 35, 38, 40, 42, 44, 47, 49
        ''' and 51. Slot order follows the Add order.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Slot 0 is exposed as ODI01 and FXID4. Its four characters sit at 31 to 34, not at 35
            ' as in ld_6NTL.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New N0(Mid(data, 35, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 38, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 40, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 42, 2), 2))
            ' Slot 5, positions 44 to 46, is the only numeric field between the two-character text
            ' fields. It is exposed as ODI06 and COASV.
            m_lstChamp.Add(New N0(Mid(data, 44, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 47, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 49, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 51, 2), 2))
        End Sub

#Region "Champs"
        ''' <summary>
        ''' Properties come in pairs, ODI01 with FXID4 through ODI09 with OCCUR, and each pair
        ''' shares one slot.
        ''' </summary>
        Public Property ODI01() As Libs.cDownload.N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property FXID4() As Libs.cDownload.N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ODI02() As Libs.cDownload.N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property DRVNO() As Libs.cDownload.N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property ODI03() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property DRICL() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property ODI04() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property DRTPL() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property ODI05() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property DRCOL() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property ODI06() As Libs.cDownload.N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property COASV() As Libs.cDownload.N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property ODI07() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property DRTPD() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property ODI08() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property DRAB() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property ODI09() As Libs.cDownload.N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property OCCUR() As Libs.cDownload.N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(8) = value
            End Set
        End Property

#End Region
    End Class
End Class

Partial Public Class cDownload
    Implements IDisposable

    ''' <summary>
    ''' A "5OIC" record with six fields at positions 31 to 82. Four text fields are followed by two
    ''' DT6 fields.
    ''' </summary>
    Public Class ld_5OIC
        Inherits LigneDownload
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "5OIC"
            m_Len = 240

            ' AutoFill builds a blank instance in which every field is cut from the "?" padding,
            ' for example POLNO from 25 "?".
            If AutoFill Then
                Dim str As String
                str = "          "
                Entete.SetData(str)
                str = str.PadRight(30, " ")
                SousEntete.SetData(str)

                str = str.PadRight(m_Len, "?")
                SetData(str)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "5OIC"
            m_Len = 240
            ' Input of the wrong length triggers the message box. Short input is padded before the
            ' headers and fields read it.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5OIC (data<>len)", , )
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)

            SetData(data)


        End Sub

        ''' <summary>
        ''' The starts follow from the widths: 31+25=56, 56+6=62, 62+5=67, 67+4=71, then two
        ''' six-character DT6 slices at 71 and 77.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' POLNO here is slot 0 at positions 31 to 55. In ld_5PAD, POLNO is slot 3 at 85 to
            ' 109, with the same width of 25.
            m_lstChamp.Add(New Svar(Mid(data, 31, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 56, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 62, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 67, 4), 4))
            ' EFFDT in this class is a DT6 cut from six characters. In ld_5PAD it is a DT8 from
            ' eight, so the two are not interchangeable.
            m_lstChamp.Add(New DT6(Mid(data, 71, 6)))
            m_lstChamp.Add(New DT6(Mid(data, 77, 6)))
        End Sub

#Region "Champs"
        Public Property OIC01() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' POLNO and OIC01 share slot 0, so either name reads and replaces the same Svar.
        ''' </summary>
        Public Property POLNO() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property OIC02() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property COCD() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property OIC03() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property LOBCD() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property OIC04() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property LOBSC() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property OIC05() As Libs.cDownload.DT6
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.DT6)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property EFFDT() As Libs.cDownload.DT6
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.DT6)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property OIC06() As Libs.cDownload.DT6
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DT6)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property EXPDT() As Libs.cDownload.DT6
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DT6)
                m_lstChamp(5) = value
            End Set
        End Property

#End Region
    End Class
End Class

Partial Public Class cDownload
    Implements IDisposable

    ''' <summary>
    ''' A "6OLD" record with two text fields that together cover every body position from 31 to 240.
    ''' </summary>
    Public Class ld_6OLD
        Inherits LigneDownload
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "6OLD"
            m_Len = 240

            If AutoFill Then
                Dim str As String
                str = "          "
                Entete.SetData(str)
                str = str.PadRight(30, " ")
                SousEntete.SetData(str)

                ' Padding to m_Len fills both fields with "?": 30 for OCLOC and 180 for OCDES.
                str = str.PadRight(m_Len, "?")
                SetData(str)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "6OLD"
            m_Len = 240
            ' A message box appears on any length mismatch. Since OCDES ends exactly at 240,
            ' padding short input is what gives it its full 180 characters.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6OLD (data<>len)", , )
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)

            SetData(data)


        End Sub

        Public Sub SetData(ByVal data As String)
            ' The widths 30+180=210 equal 240-30, so the last character of OCDES is position
            ' m_Len. Anything beyond 240 in longer input is not read.
            m_lstChamp.Add(New Svar(Mid(data, 31, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 61, 180), 180))
        End Sub

#Region "Champs"
        Public Property OLD01() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' OCLOC and OLD01 share slot 0, the 30-character text at 31 to 60.
        ''' </summary>
        Public Property OCLOC() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property OLD02() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' OCDES and OLD02 share slot 1, the 180-character text at 61 to 240.
        ''' </summary>
        Public Property OCDES() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

#End Region
    End Class
End Class

Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_5PAD
        Inherits LigneDownload
        ''' <summary>
        ''' This constructor for ld_5PAD follows the same pattern. It sets the type code "5PAD" and
        ''' length 240, and with AutoFill it builds the blank header and a "?" body.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "5PAD"
            m_Len = 240

            If AutoFill Then
                Dim str As String
                str = "          "
                Entete.SetData(str)
                str = str.PadRight(30, " ")
                SousEntete.SetData(str)

                str = str.PadRight(m_Len, "?")
                SetData(str)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "5PAD"
            m_Len = 240
            ' The length check shows the message and pads only short input. A 239-character line
            ' gains one "?" at position 240, which lies outside every parsed field.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5PAD (data<>len)", , )
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)

            SetData(data)


        End Sub

        ''' <summary>
        ''' Thirteen fields are parsed, from position 31 to 169, and the last slot is 12. Each start
        ''' is the previous start plus its width, ending with 161+1=162 and 162+8=170.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 55, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 85, 25), 25))
            ' COCD here is six characters at 110 to 115, slot 4. In ld_5OIC it is slot 1 at 56 to
            ' 61.
            m_lstChamp.Add(New Svar(Mid(data, 110, 6), 6))
            m_lstChamp.Add(New DT8(Mid(data, 116, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 124, 3), 3))
            ' The S2 and N4 fields are built from a slice plus an explicit width: 12 at 127 to
            ' 138, 6 at 139 to 144, and 12 at 145 to 156.
            m_lstChamp.Add(New S2(Mid(data, 127, 12), 12))
            m_lstChamp.Add(New N4(Mid(data, 139, 6), 6))
            m_lstChamp.Add(New S2(Mid(data, 145, 12), 12))
            ' DT4 takes only its four-character slice, at 157 to 160, with no width argument.
            m_lstChamp.Add(New DT4(Mid(data, 157, 4)))
            m_lstChamp.Add(New Svar(Mid(data, 161, 1), 1))
            ' The final DT8 is slot 12, at 162 to 169. Its eight characters end well before 240.
            m_lstChamp.Add(New DT8(Mid(data, 162, 8)))
        End Sub

#Region "Champs"
        ''' <summary>
        ''' Properties pair a PADnn name with a mnemonic on the same slot, for example PAD01 with
        ''' ITEM for slot 0.
        ''' </summary>
        Public Property PAD01() As Libs.cDownload.N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ITEM() As Libs.cDownload.N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Libs.cDownload.N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property PAD02() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property INAM() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property PAD03() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property IIDAG() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property PAD04() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property POLNO() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property PAD05() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property COCD() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property PAD06() As Libs.cDownload.DT8
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DT8)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property EFFDT() As Libs.cDownload.DT8
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Libs.cDownload.DT8)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property PAD07() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property TRAN() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property PAD08() As Libs.cDownload.S2
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.S2)
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' GRAMT and PAD08 share slot 7, the S2 parsed from positions 127 to 138.
        ''' </summary>
        Public Property GRAMT() As Libs.cDownload.S2
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Libs.cDownload.S2)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property PAD09() As Libs.cDownload.N4
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.N4)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' COMRT and PAD09 share slot 8, the N4 from 139 to 144.
        ''' </summary>
        Public Property COMRT() As Libs.cDownload.N4
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Libs.cDownload.N4)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property PAD10() As Libs.cDownload.S2
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Libs.cDownload.S2)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property COMAT() As Libs.cDownload.S2
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Libs.cDownload.S2)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property PAD11() As Libs.cDownload.DT4
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Libs.cDownload.DT4)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' ACMON and PAD11 return slot 10, the DT4 from 157 to 160.
        ''' </summary>
        Public Property ACMON() As Libs.cDownload.DT4
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Libs.cDownload.DT4)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' PAD12 is slot 11, the single character at position 161. It has no mnemonic partner among
        ''' the properties here.
        ''' </summary>
        Public Property PAD12() As Libs.cDownload.Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Libs.cDownload.Svar)
                m_lstChamp(11) = value
            End Set
        End Property

#End Region
    End Class
End Class
