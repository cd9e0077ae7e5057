' Turns fixed-width download lines of the 6UMP, 6UVG and 6WAI kinds into ordered lists of field
' objects, and gives each field properties to read and replace it. Each line class inherits
' LigneDownload and fills its m_lstChamp list, its Entete and its SousEntete. The 6UVG and 6WAI
' constructors set the type code and the 240-character length, pass the raw string to the header
' and the sub-header, and then call SetData. SetData cuts the text from position 31 onward into
' slices with Mid and appends one field object per slice. Each field has two property names, a
' numbered one and a mnemonic one, that use the same list slot. So the index order that SetData
' builds is what ties each property to its text.
Imports System.Data.SqlClient
Imports System.Data.Common

Partial Public Class cDownload
        Implements IDisposable

#Region "==== Ligne 6UMP  ===="

        Partial Public Class ld_6UMP
            Inherits LigneDownload

            ''' <summary>
            ''' Appends the 19 fields of a 6UMP line to m_lstChamp in text order, covering positions
            ''' 31 to 90. Mid is 1-based, so Mid(data, 79, 12) spans 79 to 90. The properties below
            ''' read slots 0 to 18 by position, so this must run once on an empty list. A second
            ''' call appends 19 more entries after the first set, and the properties keep returning
            ''' the first set. A data string shorter than 90 characters makes Mid return short or
            ''' empty slices rather than fail.
            ''' </summary>
            Public Sub SetData(ByVal data As String)
                ' Slots 0 to 7 are the one-character YN fields at positions 31 to 38; the 30
                ' characters before them are not read here.
                m_lstChamp.Add(New YN(Mid(data, 31, 1)))
                m_lstChamp.Add(New YN(Mid(data, 32, 1)))
                m_lstChamp.Add(New YN(Mid(data, 33, 1)))
                m_lstChamp.Add(New YN(Mid(data, 34, 1)))
                m_lstChamp.Add(New YN(Mid(data, 35, 1)))
                m_lstChamp.Add(New YN(Mid(data, 36, 1)))
                m_lstChamp.Add(New YN(Mid(data, 37, 1)))
                m_lstChamp.Add(New YN(Mid(data, 38, 1)))
                ' Slot 8 is the two characters at 39 and 40. The width passed equals the Mid
                ' length, as it does for every sized field in these lists.
                m_lstChamp.Add(New Svar(Mid(data, 39, 2), 2))
                m_lstChamp.Add(New YN(Mid(data, 41, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 42, 3), 3))
                m_lstChamp.Add(New YN(Mid(data, 45, 1)))
                ' Slot 12 is the widest 6UMP field: 25 characters, positions 46 to 70.
                m_lstChamp.Add(New Svar(Mid(data, 46, 25), 25))
                ' Slot 13 takes positions 71 and 72, right after the 25-character field that ends
                ' at 70.
                m_lstChamp.Add(New N0(Mid(data, 71, 2), 2))
                m_lstChamp.Add(New YN(Mid(data, 73, 1)))
                m_lstChamp.Add(New YN(Mid(data, 74, 1)))
                m_lstChamp.Add(New YN(Mid(data, 75, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 76, 3), 3))
                ' The last slot, 18, is twelve characters at 79 to 90; nothing past position 90 is
                ' read for a 6UMP line.
                m_lstChamp.Add(New S2(Mid(data, 79, 12), 12))
            End Sub

            ''' <summary>
            ''' UMP01 and UICID below both read and replace slot 0, the YN built from position 31.
            ''' The setter swaps the object stored in the shared list, so assigning through either
            ''' name changes what the other returns.
            ''' </summary>
            Public Property UMP01 As YN
                Get
                    Return m_lstChamp.Item(0)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(0) = value
                End Set
            End Property


            Public Property UICID As YN
                Get
                    Return m_lstChamp.Item(0)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(0) = value
                End Set
            End Property


            Public Property UMP02 As YN
                Get
                    Return m_lstChamp.Item(1)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(1) = value
                End Set
            End Property


            Public Property URIND As YN
                Get
                    Return m_lstChamp.Item(1)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(1) = value
                End Set
            End Property


            Public Property UMP03 As YN
                Get
                    Return m_lstChamp.Item(2)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(2) = value
                End Set
            End Property


            Public Property MSIND As YN
                Get
                    Return m_lstChamp.Item(2)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(2) = value
                End Set
            End Property


            Public Property UMP04 As YN
                Get
                    Return m_lstChamp.Item(3)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


            Public Property LICSC As YN
                Get
                    Return m_lstChamp.Item(3)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


            Public Property UMP05 As YN
                Get
                    Return m_lstChamp.Item(4)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(4) = value
                End Set
            End Property


            Public Property LCIND As YN
                Get
                    Return m_lstChamp.Item(4)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(4) = value
                End Set
            End Property


            Public Property UMP06 As YN
                Get
                    Return m_lstChamp.Item(5)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(5) = value
                End Set
            End Property


            Public Property AIIND As YN
                Get
                    Return m_lstChamp.Item(5)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(5) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP07 and BDIND share slot 6, the character at position 37.
            ''' </summary>
            Public Property UMP07 As YN
                Get
                    Return m_lstChamp.Item(6)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(6) = value
                End Set
            End Property


            Public Property BDIND As YN
                Get
                    Return m_lstChamp.Item(6)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(6) = value
                End Set
            End Property


            Public Property UMP08 As YN
                Get
                    Return m_lstChamp.Item(7)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(7) = value
                End Set
            End Property


            Public Property BSIND As YN
                Get
                    Return m_lstChamp.Item(7)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(7) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP09 and ZZDEL share slot 8, the two-character slice at 39 and 40.
            ''' </summary>
            Public Property UMP09 As Svar
                Get
                    Return m_lstChamp.Item(8)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(8) = value
                End Set
            End Property


            Public Property ZZDEL As Svar
                Get
                    Return m_lstChamp.Item(8)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(8) = value
                End Set
            End Property


            Public Property UMP10 As YN
                Get
                    Return m_lstChamp.Item(9)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(9) = value
                End Set
            End Property


            Public Property ELIND As YN
                Get
                    Return m_lstChamp.Item(9)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(9) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP11 and CNTRY map slot 10, three characters at 42 to 44.
            ''' </summary>
            Public Property UMP11 As Svar
                Get
                    Return m_lstChamp.Item(10)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(10) = value
                End Set
            End Property


            Public Property CNTRY As Svar
                Get
                    Return m_lstChamp.Item(10)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(10) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP12 and RSKOP map slot 11, the single character at position 45.
            ''' </summary>
            Public Property UMP12 As YN
                Get
                    Return m_lstChamp.Item(11)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(11) = value
                End Set
            End Property


            Public Property RSKOP As YN
                Get
                    Return m_lstChamp.Item(11)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(11) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP13 and RSKDU use slot 12, the 25 characters at 46 to 70.
            ''' </summary>
            Public Property UMP13 As Svar
                Get
                    Return m_lstChamp.Item(12)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(12) = value
                End Set
            End Property


            Public Property RSKDU As Svar
                Get
                    Return m_lstChamp.Item(12)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(12) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP14 and NOOPE use slot 13, positions 71 to 72, the only N0 field of this line.
            ''' </summary>
            Public Property UMP14 As N0
                Get
                    Return m_lstChamp.Item(13)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(13) = value
                End Set
            End Property


            Public Property NOOPE As N0
                Get
                    Return m_lstChamp.Item(13)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(13) = value
                End Set
            End Property


            Public Property UMP15 As YN
                Get
                    Return m_lstChamp.Item(14)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(14) = value
                End Set
            End Property


            Public Property LPIND As YN
                Get
                    Return m_lstChamp.Item(14)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(14) = value
                End Set
            End Property


            Public Property UMP16 As YN
                Get
                    Return m_lstChamp.Item(15)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(15) = value
                End Set
            End Property


            Public Property ASIND As YN
                Get
                    Return m_lstChamp.Item(15)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(15) = value
                End Set
            End Property


            Public Property UMP17 As YN
                Get
                    Return m_lstChamp.Item(16)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(16) = value
                End Set
            End Property


            Public Property LRIND As YN
                Get
                    Return m_lstChamp.Item(16)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(16) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP18 and HOBTY share slot 17, three characters at 76 to 78.
            ''' </summary>
            Public Property UMP18 As Svar
                Get
                    Return m_lstChamp.Item(17)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(17) = value
                End Set
            End Property


            Public Property HOBTY As Svar
                Get
                    Return m_lstChamp.Item(17)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(17) = value
                End Set
            End Property


            ''' <summary>
            ''' UMP19 and BASPR expose slot 18, the last one, built from positions 79 to 90.
            ''' </summary>
            Public Property UMP19 As S2
                Get
                    Return m_lstChamp.Item(18)
                End Get
                Set(ByVal value As S2)
                    m_lstChamp.Item(18) = value
                End Set
            End Property


            Public Property BASPR As S2
                Get
                    Return m_lstChamp.Item(18)
                End Get
                Set(ByVal value As S2)
                    m_lstChamp.Item(18) = value
                End Set
            End Property

        End Class
#End Region

#Region "==== Ligne 6UVG  ===="

        ''' <summary>
        ''' A 6UVG line is 240 characters with the type code 6UVG, and SetData reads only positions
        ''' 31 to 40 of it, into four fields.
        ''' </summary>
        Public Class ld_6UVG
            Inherits LigneDownload
            ''' <summary>
            ''' AutoFill builds a blank line instead of parsing one. Entete gets ten spaces,
            ''' SousEntete gets that text padded to 30 spaces, and SetData gets it padded to 240
            ''' with '?', so every field slice is made of '?' characters. Without AutoFill, SetData
            ''' is not called, and the properties below depend on SetData having filled slots 0 to
            ''' 3.
            ''' </summary>
            Sub New(Optional ByVal AutoFill As Boolean = False)
                m_TypeElement = "6UVG"
                m_Len = 240
                If AutoFill Then
                    ' Starts as ten spaces. Each later PadRight keeps these and adds on the right,
                    ' so positions 1 to 10 stay blank in all three strings.
                    Dim s As String = "          "
                    Me.Entete.SetData(s)
                    s = s.PadRight(30, " ")
                    Me.SousEntete.SetData(s)
                    ' Fills positions 31 to 240 with '?'; for example, slot 2 (width 4) is built
                    ' from '????'.
                    s = s.PadRight(m_Len, "?")
                    SetData(s)
                    ' Only the AutoFill path assigns these two header values, taking them from
                    ' ElementType and ElementLen. The parsing constructor leaves them to whatever
                    ' Entete.SetData sets from the data.
                    Me.Entete.GroupDesignator = Me.ElementType
                    Me.Entete.GroupLength = Me.ElementLen
                End If
            End Sub


            ''' <summary>
            ''' Parses a received line. A length other than 240 shows a modal message box, and the
            ''' constructor then carries on. A shorter string is padded with '?' up to 240: for
            ''' example, 200 characters gain 40 '?' at positions 201 to 240. A longer string is
            ''' passed on unchanged. The same full string is then passed to Entete, SousEntete and
            ''' SetData.
            ''' </summary>
            Sub New(ByVal data As String)
                m_TypeElement = "6UVG"
                m_Len = 240
                ' The length check runs before anything is parsed, and MsgBox blocks this thread
                ' until the user dismisses the box.
                If Len(data) <> m_Len Then
                    MsgBox("Erreur dans new 6UVG (data<>len)")
                    If Len(data) < m_Len Then
                        data = data.PadRight(m_Len, "?")
                    End If
                End If
                Me.Entete.SetData(data)
                Me.SousEntete.SetData(data)
                SetData(data)
            End Sub

            ''' <summary>
            ''' Appends four fields from positions 31 to 40. Slot 0 is the single character at 31,
            ''' slot 1 the one at 32, slot 2 the four characters at 33 to 36, and slot 3 the four at
            ''' 37 to 40. Like the other SetData methods it only appends, so the properties give the
            ''' right fields only if the list was empty before the call.
            ''' </summary>
            Public Sub SetData(ByVal data As String)
                m_lstChamp.Add(New Svar(Mid(data, 31, 1), 1))
                m_lstChamp.Add(New YN(Mid(data, 32, 1)))
                m_lstChamp.Add(New N0(Mid(data, 33, 4), 4))
                m_lstChamp.Add(New Svar(Mid(data, 37, 4), 4))
            End Sub


            ''' <summary>
            ''' UVG01 and TYCD are two names for slot 0. The getter uses the list's default indexer,
            ''' which is the same access as the Item(0) used by the setter.
            ''' </summary>
            Public Property UVG01 As Svar
                Get
                    Return m_lstChamp(0)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(0) = value
                End Set
            End Property


            Public Property TYCD As Svar
                Get
                    Return m_lstChamp(0)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(0) = value
                End Set
            End Property

            Public Property UVG02 As YN
                Get
                    Return m_lstChamp(1)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(1) = value
                End Set
            End Property


            ''' <summary>
            ''' BLFL is the second name for slot 1, position 32; UVG02 reads the same object.
            ''' </summary>
            Public Property BLFL As YN
                Get
                    Return m_lstChamp(1)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(1) = value
                End Set
            End Property

            ''' <summary>
            ''' UVG03 and NOVEH share slot 2, the four characters at 33 to 36.
            ''' </summary>
            Public Property UVG03 As N0
                Get
                    Return m_lstChamp(2)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(2) = value
                End Set
            End Property


            Public Property NOVEH As N0
                Get
                    Return m_lstChamp(2)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(2) = value
                End Set
            End Property

            ''' <summary>
            ''' UVG04 and FLENB share slot 3, positions 37 to 40; a value written through FLENB is
            ''' what UVG04 returns next.
            ''' </summary>
            Public Property UVG04 As Svar
                Get
                    Return m_lstChamp(3)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


            Public Property FLENB As Svar
                Get
                    Return m_lstChamp(3)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


        End Class
#End Region

#Region "==== Ligne 6WAI  ===="

        Partial Public Class ld_6WAI
            Inherits LigneDownload

            ''' <summary>
            ''' Builds the line the same way as the 6UVG constructor, with the type code 6WAI.
            ''' AutoFill yields blank header text and '?' in every field position from 31 to 240.
            ''' </summary>
            Sub New(Optional ByVal AutoFill As Boolean = False)
                m_TypeElement = "6WAI"
                m_Len = 240
                If AutoFill Then
                    Dim s As String = "          "
                    Me.Entete.SetData(s)
                    s = s.PadRight(30, " ")
                    Me.SousEntete.SetData(s)
                    s = s.PadRight(m_Len, "?")
                    SetData(s)
                    Me.Entete.GroupDesignator = Me.ElementType
                    Me.Entete.GroupLength = Me.ElementLen
                End If
            End Sub


            ''' <summary>
            ''' Uses the same length handling as for 6UVG: a length other than 240 raises a message
            ''' box, a short line is padded with '?', and a long one is kept as is.
            ''' </summary>
            Sub New(ByVal data As String)
                m_TypeElement = "6WAI"
                m_Len = 240
                If Len(data) <> m_Len Then
                    MsgBox("Erreur dans new 6WAI (data<>len)")
                    If Len(data) < m_Len Then
                        data = data.PadRight(m_Len, "?")
                    End If
                End If
                Me.Entete.SetData(data)
                Me.SousEntete.SetData(data)
                SetData(data)
            End Sub

            ''' <summary>
            ''' Cuts positions 31 to 240 into 44 fields, each slice starting where the previous one
            ''' ended. The last one, slot 43, is the two characters at 239 and 240, so the whole
            ''' 240-character line is used. Inserting, removing or resizing a field shifts every
            ''' later slot, and with it every property index below.
            ''' </summary>
            Public Sub SetData(ByVal data As String)
                m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
                m_lstChamp.Add(New Svar(Mid(data, 35, 1), 1))
                ' Slot 2 is built from four characters, 36 to 39, with no width argument. The
                ' eight-character DT8 slice at 185 to 192 is built the same way.
                m_lstChamp.Add(New DTCY(Mid(data, 36, 4)))
                m_lstChamp.Add(New Svar(Mid(data, 40, 30), 30))
                m_lstChamp.Add(New Svar(Mid(data, 70, 20), 20))
                m_lstChamp.Add(New N0(Mid(data, 90, 4), 4))
                m_lstChamp.Add(New N0(Mid(data, 94, 3), 3))
                m_lstChamp.Add(New N1(Mid(data, 97, 3), 3))
                m_lstChamp.Add(New N0(Mid(data, 100, 3), 3))
                m_lstChamp.Add(New N0(Mid(data, 103, 4), 4))
                m_lstChamp.Add(New N0(Mid(data, 107, 4), 4))
                m_lstChamp.Add(New Svar(Mid(data, 111, 1), 1))
                m_lstChamp.Add(New N0(Mid(data, 112, 1), 1))
                m_lstChamp.Add(New YN(Mid(data, 113, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 114, 1), 1))
                ' Slots 15 and 16 are six characters each: 115 to 120 and 121 to 126.
                m_lstChamp.Add(New S0(Mid(data, 115, 6), 6))
                m_lstChamp.Add(New S0(Mid(data, 121, 6), 6))
                m_lstChamp.Add(New N0(Mid(data, 127, 3), 3))
                m_lstChamp.Add(New YN(Mid(data, 130, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 131, 1), 1))
                m_lstChamp.Add(New YN(Mid(data, 132, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 133, 1), 1))
                m_lstChamp.Add(New Svar(Mid(data, 134, 9), 9))
                m_lstChamp.Add(New Svar(Mid(data, 143, 1), 1))
                m_lstChamp.Add(New Svar(Mid(data, 144, 9), 9))
                ' Slots 25 to 27 are three four-character fields in a row, at 153 to 164.
                m_lstChamp.Add(New N0(Mid(data, 153, 4), 4))
                m_lstChamp.Add(New N0(Mid(data, 157, 4), 4))
                m_lstChamp.Add(New N0(Mid(data, 161, 4), 4))
                m_lstChamp.Add(New Svar(Mid(data, 165, 20), 20))
                ' Slot 29 is the DT8 field; slot 28 before it ends at position 184.
                m_lstChamp.Add(New DT8(Mid(data, 185, 8)))
                m_lstChamp.Add(New YN(Mid(data, 193, 1)))
                m_lstChamp.Add(New N0(Mid(data, 194, 6), 6))
                m_lstChamp.Add(New Svar(Mid(data, 200, 2), 2))
                m_lstChamp.Add(New Svar(Mid(data, 202, 2), 2))
                m_lstChamp.Add(New N0(Mid(data, 204, 6), 6))
                m_lstChamp.Add(New Svar(Mid(data, 210, 10), 10))
                m_lstChamp.Add(New Svar(Mid(data, 220, 10), 10))
                m_lstChamp.Add(New N0(Mid(data, 230, 3), 3))
                ' Slots 38 to 40 are single characters at 233, 234 and 235.
                m_lstChamp.Add(New YN(Mid(data, 233, 1)))
                m_lstChamp.Add(New YN(Mid(data, 234, 1)))
                m_lstChamp.Add(New YN(Mid(data, 235, 1)))
                m_lstChamp.Add(New Svar(Mid(data, 236, 2), 2))
                m_lstChamp.Add(New YN(Mid(data, 238, 1)))
                ' Slot 43 covers positions 239 and 240, the end of a 240-character line.
                m_lstChamp.Add(New N0(Mid(data, 239, 2), 2))
            End Sub


            ''' <summary>
            ''' The property pairs below map slots 0 to 20 of the list. WAI01 and FXID4 both stand
            ''' for slot 0, the four characters at 31 to 34.
            ''' </summary>
            Public Property WAI01 As N0
                Get
                    Return m_lstChamp(0)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(0) = value
                End Set
            End Property


            Public Property FXID4 As N0
                Get
                    Return m_lstChamp(0)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(0) = value
                End Set
            End Property


            Public Property WAI02 As Svar
                Get
                    Return m_lstChamp(1)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(1) = value
                End Set
            End Property


            Public Property WTYCD As Svar
                Get
                    Return m_lstChamp(1)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(1) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI03 and YRBLT share slot 2, the DTCY field from positions 36 to 39.
            ''' </summary>
            Public Property WAI03 As DTCY
                Get
                    Return m_lstChamp(2)
                End Get
                Set(ByVal value As DTCY)
                    m_lstChamp.Item(2) = value
                End Set
            End Property


            Public Property YRBLT As DTCY
                Get
                    Return m_lstChamp(2)
                End Get
                Set(ByVal value As DTCY)
                    m_lstChamp.Item(2) = value
                End Set
            End Property


            Public Property WAI04 As Svar
                Get
                    Return m_lstChamp(3)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


            Public Property ITDES As Svar
                Get
                    Return m_lstChamp(3)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(3) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI05 and SERNO use slot 4, twenty characters at 70 to 89.
            ''' </summary>
            Public Property WAI05 As Svar
                Get
                    Return m_lstChamp(4)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(4) = value
                End Set
            End Property


            Public Property SERNO As Svar
                Get
                    Return m_lstChamp(4)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(4) = value
                End Set
            End Property


            Public Property WAI06 As N0
                Get
                    Return m_lstChamp(5)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(5) = value
                End Set
            End Property


            Public Property DISPL As N0
                Get
                    Return m_lstChamp(5)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(5) = value
                End Set
            End Property


            Public Property WAI07 As N0
                Get
                    Return m_lstChamp(6)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(6) = value
                End Set
            End Property


            Public Property HORSE As N0
                Get
                    Return m_lstChamp(6)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(6) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI08 and LENG share slot 7, the only N1 field, at positions 97 to 99.
            ''' </summary>
            Public Property WAI08 As N1
                Get
                    Return m_lstChamp(7)
                End Get
                Set(ByVal value As N1)
                    m_lstChamp.Item(7) = value
                End Set
            End Property


            Public Property LENG As N1
                Get
                    Return m_lstChamp(7)
                End Get
                Set(ByVal value As N1)
                    m_lstChamp.Item(7) = value
                End Set
            End Property


            Public Property WAI09 As N0
                Get
                    Return m_lstChamp(8)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(8) = value
                End Set
            End Property


            Public Property SPEED As N0
                Get
                    Return m_lstChamp(8)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(8) = value
                End Set
            End Property


            Public Property WAI10 As N0
                Get
                    Return m_lstChamp(9)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(9) = value
                End Set
            End Property


            Public Property NAVB As N0
                Get
                    Return m_lstChamp(9)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(9) = value
                End Set
            End Property


            Public Property WAI11 As N0
                Get
                    Return m_lstChamp(10)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(10) = value
                End Set
            End Property


            Public Property NAVE As N0
                Get
                    Return m_lstChamp(10)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(10) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI12 and WNVCD share slot 11, the single character at position 111.
            ''' </summary>
            Public Property WAI12 As Svar
                Get
                    Return m_lstChamp(11)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(11) = value
                End Set
            End Property


            Public Property WNVCD As Svar
                Get
                    Return m_lstChamp(11)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(11) = value
                End Set
            End Property


            Public Property WAI13 As N0
                Get
                    Return m_lstChamp(12)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(12) = value
                End Set
            End Property


            Public Property OPU21 As N0
                Get
                    Return m_lstChamp(12)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(12) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI14 and WSKI share slot 13, the character at position 113.
            ''' </summary>
            Public Property WAI14 As YN
                Get
                    Return m_lstChamp(13)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(13) = value
                End Set
            End Property


            Public Property WSKI As YN
                Get
                    Return m_lstChamp(13)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(13) = value
                End Set
            End Property


            Public Property WAI15 As Svar
                Get
                    Return m_lstChamp(14)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(14) = value
                End Set
            End Property


            Public Property PRVW As Svar
                Get
                    Return m_lstChamp(14)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(14) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI16 and ITVAL use slot 15, positions 115 to 120; WAI17 and PRPRC below take the
            ''' next six characters.
            ''' </summary>
            Public Property WAI16 As S0
                Get
                    Return m_lstChamp(15)
                End Get
                Set(ByVal value As S0)
                    m_lstChamp.Item(15) = value
                End Set
            End Property


            Public Property ITVAL As S0
                Get
                    Return m_lstChamp(15)
                End Get
                Set(ByVal value As S0)
                    m_lstChamp.Item(15) = value
                End Set
            End Property


            Public Property WAI17 As S0
                Get
                    Return m_lstChamp(16)
                End Get
                Set(ByVal value As S0)
                    m_lstChamp.Item(16) = value
                End Set
            End Property


            Public Property PRPRC As S0
                Get
                    Return m_lstChamp(16)
                End Get
                Set(ByVal value As S0)
                    m_lstChamp.Item(16) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI18 and ITMNO share slot 17, three characters at 127 to 129.
            ''' </summary>
            Public Property WAI18 As N0
                Get
                    Return m_lstChamp(17)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(17) = value
                End Set
            End Property


            Public Property ITMNO As N0
                Get
                    Return m_lstChamp(17)
                End Get
                Set(ByVal value As N0)
                    m_lstChamp.Item(17) = value
                End Set
            End Property


            Public Property WAI19 As YN
                Get
                    Return m_lstChamp(18)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(18) = value
                End Set
            End Property


            Public Property POIND As YN
                Get
                    Return m_lstChamp(18)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(18) = value
                End Set
            End Property


            Public Property WAI20 As Svar
                Get
                    Return m_lstChamp(19)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(19) = value
                End Set
            End Property


            Public Property WCTPC As Svar
                Get
                    Return m_lstChamp(19)
                End Get
                Set(ByVal value As Svar)
                    m_lstChamp.Item(19) = value
                End Set
            End Property


            ''' <summary>
            ''' WAI21 and SSCIN share slot 20, the character at position 132. This is the highest
            ''' slot that has a property here.
            ''' </summary>
            Public Property WAI21 As YN
                Get
                    Return m_lstChamp(20)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(20) = value
                End Set
            End Property


            Public Property SSCIN As YN
                Get
                    Return m_lstChamp(20)
                End Get
                Set(ByVal value As YN)
                    m_lstChamp.Item(20) = value
                End Set
            End Property


        End Class
#End Region

End Class
