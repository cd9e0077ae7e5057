' Fixed-width 240-character record lines, nested in cDownload, that turn a raw line into an
' ordered list of typed field objects held in the inherited m_lstChamp and expose each field by
' position. A constructor sets the element code and length, pads a short input with '?' up to 240
' characters, and hands the string to the header (for ld_5NAG and ld_6MRG also to the sub-header)
' and then to SetData. SetData cuts the string with Mid at fixed 1-based columns and appends one
' field object per slice. Each property reads or replaces one list slot by index, and most slots
' have two names, a numbered code and a mnemonic, so both always see the same object. The
' properties only work once the list has been filled in the expected order with matching field
' types.
Imports BelmeRen.MsgBox
Imports System.Data.Common
Imports System.ServiceModel.Channels
Partial Public Class cDownload
    Implements IDisposable


#Region "Classe de messages industrie 294"
    Partial Public Class ld_5MOH
        Inherits LigneDownload
#Region "    <Field length=""1"" name=""ZZDEL"" offset=""BOF"" />"
        ''' <summary>
        ''' ld_5MOH consists only of accessors. Its properties address m_lstChamp slots 0 to 35 and
        ''' cast each slot to a fixed field type, so the list must already hold at least 36 entries
        ''' of matching types in that order. A getter on a slot that holds another type throws
        ''' InvalidCastException from DirectCast. ZZDEL reads slot 0, which no other property of
        ''' this class shares.
        ''' </summary>
        Public Property ZZDEL() As Svar
            Set(ByVal value As Svar)
                ' The setter swaps in a new object for slot 0 rather than changing the existing
                ' one, so a reference obtained earlier from the getter still points to the old
                ' field.
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                ' The downcast succeeds only if the object in slot 0 is a Svar or derives from it.
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""6"" name=""MOH02"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH02 and MAKE both address slot 1. Assigning through either replaces the object the
        ''' other returns, so the two names can be used interchangeably.
        ''' </summary>
        Public Property MOH02() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
        ''' <summary>
        ''' The setter's cast is an upcast to ChampDownload and cannot fail. The getter's downcast
        ''' to Svar fails if slot 1 was filled with another field type.
        ''' </summary>
        Public Property MAKE() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""16"" name=""MOH03"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH03 and MODEL share slot 2, the third entry in list order, so both fail on a list with
        ''' fewer than three entries.
        ''' </summary>
        Public Property MOH03() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
        Public Property MODEL() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""16"" name=""MOH04"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH04 and MHID address slot 3. Throughout this class a numbered name MOHnn maps to slot
        ''' nn minus 1: MOH04 gives slot 3, and MOH36 gives slot 35.
        ''' </summary>
        Public Property MOH04() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
        Public Property MHID() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""8"" name=""MOH05"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH05 and DATEP share slot 4 and are typed DT8, unlike the slots around it, so the
        ''' object stored there must be a DT8 for the getter's cast to succeed.
        ''' </summary>
        Public Property MOH05() As DT8
            Set(ByVal value As DT8)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), DT8)
            End Get
        End Property
        Public Property DATEP() As DT8
            Set(ByVal value As DT8)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), DT8)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH06"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH06 and PNIND share slot 5 as a YN field. The YN slots of this class are 5, 7, 8, 18,
        ''' 20, 21, 23, 34 and 35.
        ''' </summary>
        Public Property MOH06() As YN
            Set(ByVal value As YN)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), YN)
            End Get
        End Property
        Public Property PNIND() As YN
            Set(ByVal value As YN)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH07"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH07 and PURPR share slot 6, typed N0. The N0 slots of this class are 6, 17, 22, 25,
        ''' 28, 30, 31 and 32.
        ''' </summary>
        Public Property MOH07() As N0
            Set(ByVal value As N0)
                m_lstChamp(6) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
        End Property
        Public Property PURPR() As N0
            Set(ByVal value As N0)
                m_lstChamp(6) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH08"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH08 and WCONT share slot 7. Replacing the field through one name is visible at once
        ''' through the other, because only the list holds the object.
        ''' </summary>
        Public Property MOH08() As YN
            Set(ByVal value As YN)
                m_lstChamp(7) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(7), YN)
            End Get
        End Property
        Public Property WCONT() As YN
            Set(ByVal value As YN)
                m_lstChamp(7) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(7), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH09"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH09 and TDNCD share slot 8, the second of two adjacent YN slots (7 and 8).
        ''' </summary>
        Public Property MOH09() As YN
            Set(ByVal value As YN)
                m_lstChamp(8) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(8), YN)
            End Get
        End Property
        Public Property TDNCD() As YN
            Set(ByVal value As YN)
                m_lstChamp(8) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(8), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""02"" name=""MOH10"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH10 and LENGT share slot 9, typed N2. The N2 slots here are 9, 10, 15, 27 and 29.
        ''' </summary>
        Public Property MOH10() As N2
            Set(ByVal value As N2)
                m_lstChamp(9) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(9), N2)
            End Get
        End Property
        Public Property LENGT() As N2
            Set(ByVal value As N2)
                m_lstChamp(9) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(9), N2)
            End Get
        End Property
#End Region
#Region "    <Field length=""02"" name=""MOH11"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH11 and WIDTH share slot 10, next to LENGT in slot 9. Both are N2, so a field object
        ''' built for one can be stored in the other without a cast failure.
        ''' </summary>
        Public Property MOH11() As N2
            Set(ByVal value As N2)
                m_lstChamp(10) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(10), N2)
            End Get
        End Property
        Public Property WIDTH() As N2
            Set(ByVal value As N2)
                m_lstChamp(10) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(10), N2)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH12"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH12 and ZZDEL_1 share slot 11. The _1 suffix keeps this name apart from ZZDEL in slot
        ''' 0, so the two are separate fields despite the shared stem.
        ''' </summary>
        Public Property MOH12() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(11) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
        End Property
        Public Property ZZDEL_1() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(11) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""18"" name=""MOH13"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH13 and PNAME share slot 12, typed Svar like the slots on either side of it.
        ''' </summary>
        Public Property MOH13() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(12) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
        End Property
        Public Property PNAME() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(12) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""2"" name=""MOH14"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH14 and INTYP share slot 13, between PNAME (12) and ZZDEL_2 (14). Reordering the
        ''' entries that fill these slots would silently shift which field each name returns, as
        ''' long as the types still match.
        ''' </summary>
        Public Property MOH14() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(13) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(13), Svar)
            End Get
        End Property
        Public Property INTYP() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(13) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(13), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""10"" name=""MOH15"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH15 and ZZDEL_2 share slot 14. This is the third ZZDEL-stemmed name, after ZZDEL (0)
        ''' and ZZDEL_1 (11).
        ''' </summary>
        Public Property MOH15() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(14) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
        End Property
        Public Property ZZDEL_2() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(14) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""02"" name=""MOH16"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH16 and AAREA share slot 15, an N2 slot. A getter call fails with InvalidCastException
        ''' if a different field type was placed at this position.
        ''' </summary>
        Public Property MOH16() As N2
            Set(ByVal value As N2)
                m_lstChamp(15) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(15), N2)
            End Get
        End Property
        Public Property AAREA() As N2
            Set(ByVal value As N2)
                m_lstChamp(15) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(15), N2)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH17"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH17 and ZZDEL_3 share slot 16, the last of the four ZZDEL-stemmed names (slots 0, 11,
        ''' 14 and 16).
        ''' </summary>
        Public Property MOH17() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(16) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
        End Property
        Public Property ZZDEL_3() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(16) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH18"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH18 and VACON address slot 17, following the rule MOH18 gives 18 minus 1.
        ''' </summary>
        Public Property MOH18() As N0
            Set(ByVal value As N0)
                m_lstChamp(17) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(17), N0)
            End Get
        End Property
        Public Property VACON() As N0
            Set(ByVal value As N0)
                m_lstChamp(17) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(17), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""01"" name=""MOH19"" offset=""BIIH38"" />"
        ''' <summary>
        ''' MOH19 and ARCIN share slot 18. From here, the YN slots 18, 20, 21 and 23 alternate with
        ''' the Svar slot 19 and the N0 slot 22.
        ''' </summary>
        Public Property MOH19() As YN
            Set(ByVal value As YN)
                m_lstChamp(18) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(18), YN)
            End Get
        End Property
        Public Property ARCIN() As YN
            Set(ByVal value As YN)
                m_lstChamp(18) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(18), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""10"" name=""MOH20"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH20 and SKRTC share slot 19, a Svar slot placed between two YN slots.
        ''' </summary>
        Public Property MOH20() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(19) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
        End Property
        Public Property SKRTC() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(19) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""01"" name=""MOH21"" offset=""BIIH38"" />"
        ''' <summary>
        ''' MOH21 and CSAIN share slot 20, a YN slot.
        ''' </summary>
        Public Property MOH21() As YN
            Set(ByVal value As YN)
                m_lstChamp(20) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(20), YN)
            End Get
        End Property
        Public Property CSAIN() As YN
            Set(ByVal value As YN)
                m_lstChamp(20) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(20), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""01"" name=""MOH22"" offset=""BIIH38"" />"
        ''' <summary>
        ''' MOH22 and DETIN share slot 21, directly after CSAIN, and both are YN.
        ''' </summary>
        Public Property MOH22() As YN
            Set(ByVal value As YN)
                m_lstChamp(21) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(21), YN)
            End Get
        End Property
        Public Property DETIN() As YN
            Set(ByVal value As YN)
                m_lstChamp(21) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(21), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH23"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH23 and DISTB share slot 22, typed N0.
        ''' </summary>
        Public Property MOH23() As N0
            Set(ByVal value As N0)
                m_lstChamp(22) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(22), N0)
            End Get
        End Property
        Public Property DISTB() As N0
            Set(ByVal value As N0)
                m_lstChamp(22) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(22), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""01"" name=""MOH24"" offset=""BIIH38"" />"
        ''' <summary>
        ''' MOH24 and REGIN share slot 23, the last YN slot before the run that ends at slot 33.
        ''' </summary>
        Public Property MOH24() As YN
            Set(ByVal value As YN)
                m_lstChamp(23) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(23), YN)
            End Get
        End Property
        Public Property REGIN() As YN
            Set(ByVal value As YN)
                m_lstChamp(23) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(23), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""35"" name=""MOH25"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH25 and PARKC share slot 24. At 35 characters in its region header, this is the widest
        ''' field of the class, but the getter returns whatever object occupies the slot whatever
        ''' its width.
        ''' </summary>
        Public Property MOH25() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(24) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(24), Svar)
            End Get
        End Property
        Public Property PARKC() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(24) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(24), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH26"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH26 and NOLTS share slot 25, typed N0.
        ''' </summary>
        Public Property MOH26() As N0
            Set(ByVal value As N0)
                m_lstChamp(25) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(25), N0)
            End Get
        End Property
        Public Property NOLTS() As N0
            Set(ByVal value As N0)
                m_lstChamp(25) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(25), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH27"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH27 and SDWID share slot 26, a Svar slot.
        ''' </summary>
        Public Property MOH27() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(26) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(26), Svar)
            End Get
        End Property
        Public Property SDWID() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(26) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(26), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""4"" name=""MOH28"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH28 and DECKA share slot 27. Slots 27/28 (DECKA, DECKV) and 29/30 (PORCA, PORCV) form
        ''' two N2-then-N0 pairs, so swapping an N2 and an N0 entry in the list makes these getters
        ''' throw.
        ''' </summary>
        Public Property MOH28() As N2
            Set(ByVal value As N2)
                m_lstChamp(27) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(27), N2)
            End Get
        End Property
        Public Property DECKA() As N2
            Set(ByVal value As N2)
                m_lstChamp(27) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(27), N2)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH29"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH29 and DECKV share slot 28, the N0 half of the first pair.
        ''' </summary>
        Public Property MOH29() As N0
            Set(ByVal value As N0)
                m_lstChamp(28) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(28), N0)
            End Get
        End Property
        Public Property DECKV() As N0
            Set(ByVal value As N0)
                m_lstChamp(28) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(28), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""4"" name=""MOH30"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH30 and PORCA share slot 29, the N2 half of the second pair.
        ''' </summary>
        Public Property MOH30() As N2
            Set(ByVal value As N2)
                m_lstChamp(29) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(29), N2)
            End Get
        End Property
        Public Property PORCA() As N2
            Set(ByVal value As N2)
                m_lstChamp(29) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(29), N2)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH31"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH31 and PORCV share slot 30, the N0 half of the second pair.
        ''' </summary>
        Public Property MOH31() As N0
            Set(ByVal value As N0)
                m_lstChamp(30) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(30), N0)
            End Get
        End Property
        Public Property PORCV() As N0
            Set(ByVal value As N0)
                m_lstChamp(30) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(30), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH32"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH32 and ADDV share slot 31, the first of two N0 slots that follow directly.
        ''' </summary>
        Public Property MOH32() As N0
            Set(ByVal value As N0)
                m_lstChamp(31) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(31), N0)
            End Get
        End Property
        Public Property ADDV() As N0
            Set(ByVal value As N0)
                m_lstChamp(31) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(31), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH33"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH33 and DRYPC share slot 32, the last N0 slot of the class.
        ''' </summary>
        Public Property MOH33() As N0
            Set(ByVal value As N0)
                m_lstChamp(32) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(32), N0)
            End Get
        End Property
        Public Property DRYPC() As N0
            Set(ByVal value As N0)
                m_lstChamp(32) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(32), N0)
            End Get
        End Property
#End Region
#Region "    <Field length=""2"" name=""MOH34"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH34 and CSALB share slot 33, the last Svar slot of the class.
        ''' </summary>
        Public Property MOH34() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(33) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(33), Svar)
            End Get
        End Property
        Public Property CSALB() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(33) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(33), Svar)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH35"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH35 and SEPTK share slot 34, a YN slot.
        ''' </summary>
        Public Property MOH35() As YN
            Set(ByVal value As YN)
                m_lstChamp(34) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(34), YN)
            End Get
        End Property
        Public Property SEPTK() As YN
            Set(ByVal value As YN)
                m_lstChamp(34) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(34), YN)
            End Get
        End Property
#End Region
#Region "    <Field length=""1"" name=""MOH36"" offset=""BOF0"" />"
        ''' <summary>
        ''' MOH36 and PHOTO share slot 35, the highest index this class reads, so these two names
        ''' need a list of at least 36 entries.
        ''' </summary>
        Public Property MOH36() As YN
            Set(ByVal value As YN)
                m_lstChamp(35) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(35), YN)
            End Get
        End Property
        Public Property PHOTO() As YN
            Set(ByVal value As YN)
                m_lstChamp(35) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(35), YN)
            End Get
        End Property
#End Region
    End Class
#End Region


#Region "Classe de messages industrie 2"
    Partial Public Class ld_5NAG
        Inherits LigneDownload
        ''' <summary>
        ''' ld_5NAG builds a 240-character line coded 5NAG and maps its body to 14 field objects, of
        ''' which its properties expose slots 0 to 11. With AutoFill the line is built here: columns
        ''' 1–10 are spaces for the header, columns 11–30 are spaces for the sub-header, and columns
        ''' 31–240 are '?' for the body that SetData reads from column 31 on. Without AutoFill,
        ''' SetData is not called and this constructor adds no fields.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' The element code and length are set before anything else, because the AutoFill
            ' padding below uses m_Len.
            m_TypeElement = "5NAG"
            m_Len = 240
            If AutoFill Then
                Dim data As String
                ' StrDup gives ten spaces, and the header receives only these ten characters.
                data = Strings.StrDup(10, " ")
                Me.Entete.SetData(data)
                ' PadRight extends the same string to 30 characters, so the sub-header sees the
                ' blank header plus blank columns 11–30.
                data = data.PadRight(30, " "c)
                Me.SousEntete.SetData(data)
                ' Columns 31–240 become '?', so every body field starts filled with '?' at its own
                ' width. For example, NAG01 gets '????' from columns 31–34.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' These two values are set after Entete.SetData has taken the blank string, so
                ' they are the last values written to the header.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Builds the line from received text. A length other than 240 is reported through MsgBox.
        ''' A shorter string is then padded with '?' so every Mid call in SetData finds full
        ''' columns. A longer string is passed on unchanged, and SetData ignores characters beyond
        ''' the columns it reads.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5NAG"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5NAG (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, sub-header and body all receive the whole string, and SetData itself starts
            ' at column 31.
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Appends one field per slice, so the append order fixes the slot numbers the properties
        ''' use. Calling it on a list that is already filled adds 14 more entries behind the old
        ''' ones, and the properties keep reading the first 14. Columns read: 31–34, 35–36, 37–96,
        ''' 97–126, 127–156, 157–175, 176–177, 178–186, 187, 188–201, 202, 203–216, 217–224 and
        ''' 225–227.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 2), 2))
            ' Mid(data, 37, 60) takes columns 37–96. This constructor and the DT8 one below get no
            ' width argument, unlike the others.
            m_lstChamp.Add(New NM(Mid(data, 37, 60)))
            m_lstChamp.Add(New Svar(Mid(data, 97, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 127, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 157, 19), 19))
            m_lstChamp.Add(New Svar(Mid(data, 176, 2), 2))
            ' Slot 7 is built as SvarPOSCD rather than Svar, which matches the type that NAG08 and
            ' POSCD cast to.
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 178, 9), 9))
            m_lstChamp.Add(New Svar(Mid(data, 187, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 188, 14), 14))
            m_lstChamp.Add(New Svar(Mid(data, 202, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 203, 14), 14))
            ' Slot 12 takes the eight columns 217–224.
            m_lstChamp.Add(New DT8(Mid(data, 217, 8)))
            ' Slot 13 takes columns 225–227, the last ones SetData reads.
            m_lstChamp.Add(New Svar(Mid(data, 225, 3), 3))
        End Sub
#Region "Contract no., default=192335 <Field length=""4"" name=""NAG01"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG01 and FXID4 share slot 0, which is filled from columns 31–34.
        ''' </summary>
        Public Property NAG01() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
        Public Property FXID4() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
#End Region
#Region "Name type, default=SUPP <Field length=""2"" name=""NAG02"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG02 and NATYP share slot 1, which is filled from columns 35–36.
        ''' </summary>
        Public Property NAG02() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
        Public Property NATYP() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
#End Region
#Region "Name, default=N/A <Field length=""60"" name=""NAG03"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG03 and NAME share slot 2 and cast to NM, matching the object SetData builds from
        ''' columns 37–96.
        ''' </summary>
        Public Property NAG03() As NM
            Set(ByVal value As NM)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), NM)
            End Get
        End Property
        Public Property NAME() As NM
            Set(ByVal value As NM)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), NM)
            End Get
        End Property
#End Region
#Region "Address line 1, default=n/a <Field length=""30"" name=""NAG04"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG04 and ADLN1 share slot 3, which is filled from columns 97–126.
        ''' </summary>
        Public Property NAG04() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
        Public Property ADLN1() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
#End Region
#Region "Address line 2 <Field length=""30"" name=""NAG05"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG05 and ADLN2 share slot 4, which is filled from columns 127–156.
        ''' </summary>
        Public Property NAG05() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
        End Property
        Public Property ADLN2() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
        End Property
#End Region
#Region "City <Field length=""19"" name=""NAG06"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG06 and CITY share slot 5, which is filled from the 19 columns 157–175.
        ''' </summary>
        Public Property NAG06() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
        End Property
        Public Property CITY() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
        End Property
#End Region
#Region "Province <Field length=""2"" name=""NAG07"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG07 and PROV share slot 6, which is filled from columns 176–177.
        ''' </summary>
        Public Property NAG07() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(6) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
        End Property
        Public Property PROV() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(6) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
        End Property
#End Region
#Region "Postal code default = MOH32 <Field length=""9"" name=""NAG08"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG08 and POSCD share slot 7, filled from columns 178–186. Their getters need a
        ''' SvarPOSCD in that slot.
        ''' </summary>
        Public Property NAG08() As SvarPOSCD
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(7) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(7), SvarPOSCD)
            End Get
        End Property
        Public Property POSCD() As SvarPOSCD
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(7) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(7), SvarPOSCD)
            End Get
        End Property
#End Region
#Region "Phone type, default=MOH01 <Field length=""1"" name=""NAG09"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG09 and PHTYP share slot 8, which is filled from column 187.
        ''' </summary>
        Public Property NAG09() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(8) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(8), Svar)
            End Get
        End Property
        Public Property PHTYP() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(8) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(8), Svar)
            End Get
        End Property
#End Region
#Region "Phone (or PBI) Number, default=MOH29 <Field length=""14"" name=""NAG10"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG10 and PHONE share slot 9, which is filled from the 14 columns 188–201.
        ''' </summary>
        Public Property NAG10() As N0
            Set(ByVal value As N0)
                m_lstChamp(9) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(9), N0)
            End Get
        End Property
        Public Property PHONE() As N0
            Set(ByVal value As N0)
                m_lstChamp(9) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(9), N0)
            End Get
        End Property
#End Region
#Region "Phone type, default=SUPP <Field length=""1"" name=""NAG11"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG11 and PHTYP_1 share slot 10, filled from column 202. The _1 suffix separates this
        ''' name from PHTYP in slot 8.
        ''' </summary>
        Public Property NAG11() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(10) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
        End Property
        Public Property PHTYP_1() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(10) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
        End Property
#End Region
#Region "Extenstion, default=MOH30-31 <Field length=""14"" name=""NAG12"" offset=""BOF0"" />"
        ''' <summary>
        ''' NAG12 is the only name for slot 11, which is filled from columns 203–216.
        ''' </summary>
        Public Property NAG12() As N0
            Set(ByVal value As N0)
                m_lstChamp(11) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(11), N0)
            End Get
        End Property
#End Region
    End Class
#End Region
#Region "Classe de messages industrie 16"
    ''' <summary>
    ''' ld_6MRG maps a 240-character line coded 6MRG to six fields read from columns 31–92, each
    ''' exposed under two names. Construction follows the same header, sub-header and '?' padding
    ''' scheme as ld_5NAG.
    ''' </summary>
    Public Class ld_6MRG
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill, the header, the sub-header and SetData receive in turn: ten spaces, then
        ''' spaces up to column 30, then '?' up to column 240. As a result MRG01 starts as '???'.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "6MRG"
            m_Len = 240
            If AutoFill Then
                Dim data As String
                data = Strings.StrDup(10, " ")
                Me.Entete.SetData(data)
                data = data.PadRight(30, " "c)
                Me.SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' A length mismatch is reported through MsgBox. A short string is padded with '?' to 240
        ''' so Mid reads full slices, and a long one passes through unchanged.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6MRG"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6MRG (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Appends six fields from columns 31–33, 34, 35–52, 53–62, 63–87 and 88–92, which become
        ''' slots 0–5 in that order. A second call would add six more entries that the properties
        ''' never reach.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 34, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 35, 18), 18))
            m_lstChamp.Add(New Svar(Mid(data, 53, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 63, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 88, 5), 5))
        End Sub
#Region "Address default > MOH09.2-8 <Field length=""3"" name=""MRG01"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG01 and ADDNO share slot 0, which is filled from columns 31–33.
        ''' </summary>
        Public Property MRG01() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
        Public Property ADDNO() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
#End Region
#Region "Address code default to space <Field length=""1"" name=""MRG02"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG02 and ADDCD share slot 1, which is filled from column 34.
        ''' </summary>
        Public Property MRG02() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
        Public Property ADDCD() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
#End Region
#Region "Incident select.The data equals 'C' if it is a claim <Field length=""18"" name=""MRG03"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG03 and MSGAD share slot 2, which is filled from the 18 columns 35–52.
        ''' </summary>
        Public Property MRG03() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
        Public Property MSGAD() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
#End Region
#Region "Freetext <Field length=""10"" name=""MRG04"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG04 and FTADD share slot 3, which is filled from columns 53–62.
        ''' </summary>
        Public Property MRG04() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
        Public Property FTADD() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
#End Region
#Region "Contract type default to space <Field length=""25"" name=""MRG05"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG05 and ITRAD share slot 4, which is filled from columns 63–87.
        ''' </summary>
        Public Property MRG05() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
        End Property
        Public Property ITRAD() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(4) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
        End Property
#End Region
#Region "Contact Name code default to space <Field length=""5"" name=""MRG06"" offset=""BOF0"" />"
        ''' <summary>
        ''' MRG06 and FTADS share slot 5, filled from columns 88–92, the last field SetData reads.
        ''' </summary>
        Public Property MRG06() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
        End Property
        Public Property FTADS() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(5) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
        End Property
#End Region
    End Class
#End Region
#Region "Classe de messages industrie 4"
    ''' <summary>
    ''' ld_3MTG has a header but no sub-header. Its body therefore starts at column 11 instead of
    ''' 31, and its four fields cover columns 11–240 exactly.
    ''' </summary>
    Public Class ld_3MTG
        Inherits LigneDownload
        ''' <summary>
        ''' AutoFill pads straight from the ten header spaces to 240 with '?', with no 30-column
        ''' sub-header step, so TDMSG starts as eight '?' characters from columns 11–18.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "3MTG"
            m_Len = 240
            If AutoFill Then
                Dim data As String
                data = Strings.StrDup(10, " ")
                Me.Entete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Unlike ld_5NAG and ld_6MRG, a length mismatch raises no message here. A short string is
        ''' silently padded with '?', and a long one is passed on, with SetData reading only up to
        ''' column 240.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "3MTG"
            m_Len = 240
            If Len(data) <> m_Len Then
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Me.Entete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Returns only the header's CSIOValue, because neither constructor of this type fills a
        ''' sub-header.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return Me.Entete.CSIOValue()
        End Function
        ''' <summary>
        ''' Appends four fields from columns 11–18, 19, 20 and 21–240. The 8 + 1 + 1 + 220 = 230
        ''' body columns plus the 10-column header make up the full 240.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 11, 8), 8))
            m_lstChamp.Add(New Svar(Mid(data, 19, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 20, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 21, 220), 220))
        End Sub
#Region "Message document number, default equals LS0E1.MOH07 <Field length=""8"" name=""MTG01"" offset=""BOF0"" />"
        ''' <summary>
        ''' MTG01 and TDMSG share slot 0, which is filled from columns 11–18.
        ''' </summary>
        Public Property MTG01() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
        Public Property TDMSG() As N0
            Set(ByVal value As N0)
                m_lstChamp(0) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
        End Property
#End Region
#Region "Mailing address full format, default find the address tyoe information <Field length=""1"" name=""MTG02"" offset=""BOF0"" />"
        ''' <summary>
        ''' MTG02 and ADDDF share slot 1, which is filled from column 19.
        ''' </summary>
        Public Property MTG02() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
        Public Property ADDDF() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(1) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
        End Property
#End Region
#Region "Communication template full format, default whatever exists <Field length=""1"" name=""MTG03"" offset=""BOF0"" />"
        ''' <summary>
        ''' MTG03 and COMTF share slot 2, which is filled from column 20.
        ''' </summary>
        Public Property MTG03() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
        Public Property COMTF() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(2) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
        End Property
#End Region
#Region "Message text, default whatever exists <Field length=""1"" name=""MTG04"" offset=""BOF0"" />"
        ''' <summary>
        ''' MTG04 and COMTX share slot 3, which SetData builds with width 220 from columns 21–240.
        ''' </summary>
        Public Property MTG04() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
        Public Property COMTX() As Svar
            Set(ByVal value As Svar)
                m_lstChamp(3) = DirectCast(value, ChampDownload)
            End Set
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
        End Property
#End Region
    End Class
#End Region


End Class
