' Parses and builds fixed-width download records of six kinds, each a nested class deriving from
' LigneDownload that differs only in its type code, record length and field layout. A record is
' either read from one line of text or built blank with AutoFill. When read, the line goes to
' Entete and SousEntete and then to SetData, which slices the body from character 31 into typed
' fields. When built blank, the same steps run on blank header text and a '?'-filled body, and the
' header is then stamped with type and length. SetData appends fields to m_lstChamp in layout
' order, and every property reads or replaces one list slot by fixed index, with two property
' names per slot. The 6RAA record skips the subheader step and reports only its header text from
' GetEnteteSousEntete.
Partial Public Class cDownload
    Implements IDisposable


    ''' <summary>
    ''' Record type 5PPH is 240 characters long, with fourteen fields read from positions 31 through
    ''' 122. Characters 123 to 240 count toward the length, but no field reads them.
    ''' </summary>
    Public Class ld_5PPH
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill True this builds a blank record. With the default False it only sets type
        ''' and length and adds no field, so the indexed properties have no slot to read until
        ''' SetData is called.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PPH"
            ' m_Len drives both the '?' padding target and the length check in the text
            ' constructor.
            m_Len = 240
            If AutoFill Then
                ' The same string grows in steps: ten blanks for Entete, 30 blanks for SousEntete,
                ' then '?' up to m_Len for the body, so every field sliced from position 31 onward
                ' starts as '?' characters.
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                ' These run after Entete parsed the blank text, so they replace whatever
                ' Entete.SetData derived from the spaces.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses one line as a 5PPH record. The whole line, including its first 30 characters, is
        ''' passed to Entete, SousEntete and SetData in that order.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5PPH"
            m_Len = 240
            ' A wrong length shows a message box but does not stop construction. A short line is
            ' padded with '?' to 240 so every Mid call finds its characters; for example, 200
            ' characters become 200 plus 40 '?'. A long line is kept as is, and its characters
            ' past the last field are ignored.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5PPH (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Fields are appended in layout order without clearing the list, so property indexes 0 to
        ''' 13 follow this order, and a second call would add fourteen more entries that no property
        ''' reaches. Mid is 1-based, and each start is the previous start plus its width: 31+6=37,
        ''' 37+20=57, 57+25=82, and so on up to the DT8 at 115, which ends at 122.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 37, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 57, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 82, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 83, 1)))
            m_lstChamp.Add(New DT6(Mid(data, 84, 6)))
            m_lstChamp.Add(New Svar(Mid(data, 90, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 91, 8), 8))
            m_lstChamp.Add(New Svar(Mid(data, 99, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 104, 1), 1))
            m_lstChamp.Add(New DT8(Mid(data, 105, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 113, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 114, 1), 1))
            m_lstChamp.Add(New DT8(Mid(data, 115, 8)))
        End Sub

        ''' <summary>
        ''' Each slot has two property names, a numbered one and a named one. Setting PPH01
        ''' therefore also changes what COCD returns, and the setter replaces the list entry rather
        ''' than editing the existing object.
        ''' </summary>
        Public Property PPH01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property COCD() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property PPH02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property CONME() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property PPH03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property POLNO() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property PPH04() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property PPCD() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 4 is the one-character YN field at position 83. The getter hands back the list
        ''' entry as YN, so the entry stored there must stay of that type.
        ''' </summary>
        Public Property PPH05() As YN
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property PTIND() As YN
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 5 is the six-character DT6 at positions 84 to 89, while slots 10 and 13 below use
        ''' the eight-character DT8.
        ''' </summary>
        Public Property PPH06() As DT6
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property EXPDT() As DT6
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property PPH07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property CLMRT() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property PPH08() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property PPH09() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property LOBCD() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property PPH10() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property PPTCD() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 10 is the DT8 at positions 105 to 112. It is preceded by the one-character field at
        ''' 104 and followed by two one-character fields at 113 and 114.
        ''' </summary>
        Public Property PPH11() As DT8
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property INSD2() As DT8
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property PPH12() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property RPCCD() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property PPH13() As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property NPDCD() As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 13, the DT8 at 115 to 122, is the last field parsed for 5PPH.
        ''' </summary>
        Public Property PPH14() As DT8
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property CLMDT() As DT8
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(13) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 6PPI is 240 characters long, with nine fields covering positions 31 to 224. The
    ''' 150-character field at 50 to 199 is the widest, and positions 225 to 240 are not read.
    ''' </summary>
    Public Class ld_6PPI
        Inherits LigneDownload

        ''' <summary>
        ''' Uses the same AutoFill sequence as 5PPH: blank header, 30-blank subheader, '?' body,
        ''' then header designator and length.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6PPI"
            m_Len = 240
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "6PPI"
            m_Len = 240
            ' A mismatch is reported, and a short line is padded with '?' to 240; a longer line
            ' passes through unchanged.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6PPI (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Offsets chain by width: 31+4=35, 35+15=50, 50+150=200, 200+6=206, 206+6=212, then
        ''' one-character YN fields at 212 and 213, then 214+3=217, and the DT8 ends at 224. The N0
        ''' and Svar fields get an explicit width argument, while YN, DT6 and DT8 receive only the
        ''' text.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 15), 15))
            m_lstChamp.Add(New Svar(Mid(data, 50, 150), 150))
            m_lstChamp.Add(New DT6(Mid(data, 200, 6)))
            m_lstChamp.Add(New N0(Mid(data, 206, 6), 6))
            m_lstChamp.Add(New YN(Mid(data, 212, 1)))
            m_lstChamp.Add(New YN(Mid(data, 213, 1)))
            m_lstChamp.Add(New N0(Mid(data, 214, 3), 3))
            m_lstChamp.Add(New DT8(Mid(data, 217, 8)))
        End Sub

        ''' <summary>
        ''' Slot 0, the four-character N0 at 31 to 34, is reachable as PPI01 and FXID4; the same
        ''' pairing runs through slot 8.
        ''' </summary>
        Public Property PPI01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property PPI02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property SERAL() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property PPI03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property IDESC() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property PPI04() As DT6
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property VALDT() As DT6
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(3) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 4 is the six-character N0 at 206 to 211, directly after the DT6 that ends at 205.
        ''' </summary>
        Public Property PPI05() As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property ITVAL() As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slots 5 and 6 are adjacent one-character YN fields at 212 and 213, each taking exactly
        ''' one character.
        ''' </summary>
        Public Property PPI06() As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property PCIND() As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property PPI07() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property EXIND() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(6) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 7 is the three-character N0 at 214 to 216.
        ''' </summary>
        Public Property PPI08() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property ITMNO() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(7) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 8 is the DT8 at 217 to 224, the last field parsed for 6PPI.
        ''' </summary>
        Public Property PPI09() As DT8
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property DATEP() As DT8
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 6PPS is 240 characters long but has only four fields: 31 to 34, 35 to 36, 37 to
    ''' 39 and 40 to 48. Everything from 49 to 240 is left unread.
    ''' </summary>
    Public Class ld_6PPS
        Inherits LigneDownload

        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6PPS"
            m_Len = 240
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A short line is padded with '?' to 240 after a message box, and a long one is used as
        ''' given.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6PPS"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6PPS (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Widths 4, 2, 3 and 9 give starts 31, 35, 37 and 40. The order of the Add calls sets the
        ''' indexes 0 to 3 used by the properties below.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 37, 3), 3))
            m_lstChamp.Add(New N0(Mid(data, 40, 9), 9))
        End Sub

        ''' <summary>
        ''' PPS01 and FXID4 share slot 0, the same four-character N0 position that 6PPI exposes
        ''' under FXID4.
        ''' </summary>
        Public Property PPS01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property PPS02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property PCCD() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property PPS03() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property TIPC() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 3 is the nine-character N0 at 40 to 48, the widest field in this record.
        ''' </summary>
        Public Property PPS04() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property TVP() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 5PSU is only 138 characters long, with six fields from 31 to 88; positions 89 to
    ''' 138 are unread.
    ''' </summary>
    Public Class ld_5PSU
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill, the '?' padding stops at 138, so the body holds 108 '?' characters after
        ''' the 30 blanks.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PSU"
            m_Len = 138
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "5PSU"
            m_Len = 138
            ' The check compares against 138 here. A 240-character line would raise the message
            ' and be kept whole, and SetData would still read only up to position 88.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5PSU (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Three two-character N0 fields sit at 35, 37 and 39. They are followed by a
        ''' three-character N0 at 41 and a 45-character text field at 44 that ends at 88.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New N0(Mid(data, 35, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 37, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 39, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 41, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 44, 45), 45))
        End Sub

        ''' <summary>
        ''' PSU01 and FRMCD both map to slot 0, the four-character text field at 31.
        ''' </summary>
        Public Property PSU01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property FRMCD() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slots 1 to 3 are the two-character N0 fields at 35, 37 and 39, each exposed under a
        ''' numbered name and a named alias.
        ''' </summary>
        Public Property PSU02() As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property FRVNO() As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property PSU03() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property TMOFF() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property PSU04() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property LMOFF() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 4 is the three-character N0 at 41 to 43.
        ''' </summary>
        Public Property PSU05() As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property NOPGS() As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 5 is the 45-character text at 44 to 88.
        ''' </summary>
        Public Property PSU06() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property REPRT() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 5PTL is 165 characters long: a three-character number at 31 to 33 and a
    ''' 132-character text field at 34 to 165. The two fields fill the body exactly.
    ''' </summary>
    Public Class ld_5PTL
        Inherits LigneDownload

        ''' <summary>
        ''' Blank construction pads the body with '?' up to 165, giving 135 '?' characters after the
        ''' 30 blanks.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PTL"
            m_Len = 165
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "5PTL"
            m_Len = 165
            ' The last field ends on position 165, so a line of at least 165 characters is needed
            ' for LLINE to be read whole. A short line has its missing tail filled with '?'.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5PTL (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' The start 34 is 31 plus the three-character width of the first field, and 34+132-1=165
        ''' matches m_Len.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 34, 132), 132))
        End Sub

        ''' <summary>
        ''' PTL01 and LINNO alias slot 0, and PTL02 and LLINE alias slot 1.
        ''' </summary>
        Public Property PTL01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property LINNO() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property PTL02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property LLINE() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 5PTS has the same two-field shape as 5PTL with a narrower text field, 113
    ''' characters in all.
    ''' </summary>
    Public Class ld_5PTS
        Inherits LigneDownload

        ''' <summary>
        ''' AutoFill pads the body to 113, so the 80-character text field at 34 starts out as 80 '?'
        ''' characters.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PTS"
            m_Len = 113
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "5PTS"
            m_Len = 113
            ' A shorter line is padded with '?' to 113, so the 80-character field at 34 is always
            ' complete.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5PTS (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Positions 31 to 33 and 34 to 113 cover the body with no gap, using the same
        ''' three-character leading number as 5PTL.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 34, 80), 80))
        End Sub

        Public Property PTS01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' LINNO here is a property of 5PTS alone, bound to slot 0 just as PTS01 is.
        ''' </summary>
        Public Property LINNO() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property PTS02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property SLINE() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
    End Class

    Partial Public Class ld_6RAA
        Inherits LigneDownload

        ''' <summary>
        ''' Unlike the other records, 6RAA builds no subheader. Ten blanks go to Entete, and the
        ''' string is then padded straight to 240 with '?', so positions 11 to 30 hold '?' rather
        ''' than blanks.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6RAA"
            m_Len = 240
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' The line goes to Entete and then SetData, skipping SousEntete, after the same
        ''' 240-character length check and '?' padding as the other records.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6RAA"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6RAA (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Returns only the header's CSIOValue text, with no subheader part, in line with the
        ''' constructors never filling SousEntete for this record.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return Entete.CSIOValue()
        End Function

    End Class

End Class
