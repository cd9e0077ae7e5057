' Turns fixed-width 240-character download lines into typed field objects through four nested
' classes, ld_9SAD, ld_7SAD, ld_6SAH and ld_6SAP, each derived from LigneDownload. Each
' constructor shown here sets the element kind and the length 240 and pads a short line with "?"
' characters. It then hands the line to Entete.SetData, then SousEntete.SetData, then the class's
' own SetData. With AutoFill it builds a blank line instead and afterwards writes the kind and
' length into the header. Each SetData slices its fields with Mid from position 31 onward and
' appends them in order to the shared list m_lstChamp. The properties then read and replace list
' slots by index, most slots under two names that return the same object.
Imports Libs.modDebug
Imports System.ServiceModel.Configuration

Imports BelmeRen.ExcelReader
Imports Libs.Excel

Partial Public Class cDownload
    Implements IDisposable
    Partial Public Class ld_9SAD
        Inherits LigneDownload

        ''' <summary>
        ''' Slices a line into 32 fields with Mid, which counts from 1, and appends them to
        ''' m_lstChamp in slot order 0 to 31. The slices are contiguous from position 31 to position
        ''' 240, so together they cover all 210 characters after the first 30. Because the method
        ''' only appends, calling it a second time adds another 32 fields after the first set, and
        ''' the properties keep reading the first set. Mid gives an empty or shortened slice when
        ''' the line ends early, so a short line produces short field text rather than an exception
        ''' here.
        ''' </summary>
        Public Sub SetData(data As String)

            ' Position 31 is the first character after the 30 that the constructors in this file
            ' send to Entete and SousEntete. This slice reads characters 31 to 60 into slot 0, and
            ' the next one continues at 61.
            m_lstChamp.Add(New Svar(Mid(data, 31, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 61, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 91, 19), 19))
            m_lstChamp.Add(New Svar(Mid(data, 110, 2), 2))
            ' Slot 4 reads characters 112 to 120 and is built as SvarPOSCD rather than Svar. The
            ' SAD55 and POSCD properties are typed SvarPOSCD, so the object stored here must stay
            ' of that type for their getters to convert it.
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 112, 9), 9))
            m_lstChamp.Add(New Svar(Mid(data, 121, 14), 14))
            ' Dt8 receives no width argument. The slice itself fixes the eight characters, here
            ' 135 to 142, and the result goes into slot 6.
            m_lstChamp.Add(New Dt8(Mid(data, 135, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 143, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 145, 1), 1))
            m_lstChamp.Add(New Dt8(Mid(data, 146, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 154, 1), 1))
            m_lstChamp.Add(New Dt8(Mid(data, 155, 8)))
            ' Four one-character YN flags follow one another at positions 163, 164, 165 and 166,
            ' filling slots 12 to 15.
            m_lstChamp.Add(New YN(Mid(data, 163, 1)))
            m_lstChamp.Add(New YN(Mid(data, 164, 1)))
            m_lstChamp.Add(New YN(Mid(data, 165, 1)))
            m_lstChamp.Add(New YN(Mid(data, 166, 1)))
            m_lstChamp.Add(New Dt8(Mid(data, 167, 8)))
            m_lstChamp.Add(New Dt8(Mid(data, 175, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 183, 3), 3))
            m_lstChamp.Add(New YN(Mid(data, 186, 1)))
            m_lstChamp.Add(New Dt8(Mid(data, 187, 8)))
            m_lstChamp.Add(New YN(Mid(data, 195, 1)))
            ' N0 takes the two characters at 196 and 197 with an explicit width of 2 and fills
            ' slot 22. It is read by SAD68 and LICDT.
            m_lstChamp.Add(New N0(Mid(data, 196, 2), 2))
            m_lstChamp.Add(New Dt8(Mid(data, 198, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 206, 3), 3))
            m_lstChamp.Add(New Dt8(Mid(data, 209, 8)))
            m_lstChamp.Add(New N0(Mid(data, 217, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 219, 2), 2))
            m_lstChamp.Add(New Dt8(Mid(data, 221, 8)))
            m_lstChamp.Add(New Dt8(Mid(data, 229, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 237, 3), 3))
            ' The last slice reads only position 240, which equals the m_Len of 240 used by the
            ' sibling classes, so a full-length line is consumed exactly. Its YN object becomes
            ' slot 31.
            m_lstChamp.Add(New YN(Mid(data, 240, 1)))
        End Sub

        ''' <summary>
        ''' Each property pair names one index in m_lstChamp. SAD51 and ADLN1 both use slot 0, so a
        ''' value set through either name is what the other returns. The getter hands back the
        ''' stored object as the declared type, so the slot must already exist, which means SetData
        ''' has run.
        ''' </summary>
        Public Overloads Property SAD51 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As Svar)
                ' The setter puts a different object into slot 0 and does not change the text of
                ' the object already there. Both names of the slot then return the new object.
                m_lstChamp.Item(0) = value
            End Set
        End Property

        ''' <summary>
        ''' ADLN1 is the second name for slot 0, the 30 characters read from positions 31 to 60.
        ''' </summary>
        Public Overloads Property ADLN1 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(0) = value
            End Set
        End Property

        Public Overloads Property SAD52 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        Public Overloads Property ADLN2 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        Public Overloads Property SAD53 As Svar 'x(19)
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(2) = value
            End Set
        End Property

        ''' <summary>
        ''' CITY shares slot 2 with SAD53. That slot holds the 19 characters from positions 91 to
        ''' 109.
        ''' </summary>
        Public Overloads Property CITY As Svar 'x(19)
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(2) = value
            End Set
        End Property

        Public Overloads Property SAD54 As Svar 'x(02)
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(3) = value
            End Set
        End Property

        Public Overloads Property PROV As Svar 'x(02)
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(3) = value
            End Set
        End Property

        ''' <summary>
        ''' SAD55 is typed SvarPOSCD to match the object SetData puts in slot 4. Assigning through
        ''' this setter keeps that slot holding the same type.
        ''' </summary>
        Public Overloads Property SAD55 As SvarPOSCD 'n(09)
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp.Item(4) = value
            End Set
        End Property

        Public Overloads Property POSCD As SvarPOSCD 'n(09)
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp.Item(4) = value
            End Set
        End Property

        Public Overloads Property SAD56 As Svar 'x(14)
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property

        ''' <summary>
        ''' PHONE and SAD56 both expose slot 5, the 14 characters read from positions 121 to 134.
        ''' </summary>
        Public Overloads Property PHONE As Svar 'x(14)
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 6 holds the eight date characters from positions 135 to 142.
        ''' </summary>
        Public Overloads Property SAD57 As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(6) = value
            End Set
        End Property

        Public Overloads Property DTLIC As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(6) = value
            End Set
        End Property

        Public Overloads Property SAD58 As Svar 'x(02)
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(7) = value
            End Set
        End Property

        Public Overloads Property LICCD As Svar 'x(02)
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(7) = value
            End Set
        End Property

        Public Overloads Property SAD59A As Svar 'x(01)
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(8) = value
            End Set
        End Property

        Public Overloads Property DTIND As Svar 'x(01)
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(8) = value
            End Set
        End Property

        Public Overloads Property SAD59B As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(9) = value
            End Set
        End Property

        Public Overloads Property DRTDT As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(9) = value
            End Set
        End Property

        Public Overloads Property SAD59C As Svar 'x(01)
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(10) = value
            End Set
        End Property

        Public Overloads Property CLMRT As Svar 'x(01)
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(10) = value
            End Set
        End Property

        Public Overloads Property SAD59D As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(11) = value
            End Set
        End Property

        Public Overloads Property DTRDT As Dt8 'd(08)
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As Dt8)
                m_lstChamp.Item(11) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 12 is the YN flag read from position 163, the first of the four flags.
        ''' </summary>
        Public Overloads Property SAD59E As YN 'd(01)
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As YN)
                m_lstChamp.Item(12) = value
            End Set
        End Property

        Public Overloads Property COIND As YN 'd(01)
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As YN)
                m_lstChamp.Item(12) = value
            End Set
        End Property

        Public Overloads Property SAD60 As YN 'd(01)
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As YN)
                m_lstChamp.Item(13) = value
            End Set
        End Property

        Public Overloads Property FRCID As YN 'd(01)
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As YN)
                m_lstChamp.Item(13) = value
            End Set
        End Property

        Public Overloads Property SAD60A As YN 'd(01)
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As YN)
                m_lstChamp.Item(14) = value
            End Set
        End Property

        Public Overloads Property CLIND As YN 'd(01)
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As YN)
                m_lstChamp.Item(14) = value
            End Set
        End Property

        Public Overloads Property SAD61 As YN 'd(01)
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As YN)
                m_lstChamp.Item(15) = value
            End Set
        End Property

        Public Overloads Property SAAQI As YN 'd(01)
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As YN)
                m_lstChamp.Item(15) = value
            End Set
        End Property

        ''' <summary>
        ''' DT8 and Dt8 name the same type because Visual Basic identifiers ignore case. The Dt8
        ''' object SetData stores in slot 16, read from positions 167 to 174, therefore matches this
        ''' property's type.
        ''' </summary>
        Public Overloads Property SAD62 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(16) = value
            End Set
        End Property

        Public Overloads Property INSD1 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(16) = value
            End Set
        End Property

        Public Overloads Property SAD63 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(17) = value
            End Set
        End Property

        Public Overloads Property INSD2 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(17) = value
            End Set
        End Property

        Public Overloads Property SAD64 As Svar 'x(03)
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(18) = value
            End Set
        End Property

        ''' <summary>
        ''' RSTCD reads slot 18, the three characters at positions 183 to 185.
        ''' </summary>
        Public Overloads Property RSTCD As Svar 'x(03)
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(18) = value
            End Set
        End Property

        Public Overloads Property SAD65 As YN 'd(01)
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As YN)
                m_lstChamp.Item(19) = value
            End Set
        End Property

        Public Overloads Property RETIR As YN 'd(01)
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As YN)
                m_lstChamp.Item(19) = value
            End Set
        End Property

        Public Overloads Property SAD66 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(20) = value
            End Set
        End Property

        Public Overloads Property PCRDT As DT8 'd(08)
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(20) = value
            End Set
        End Property

        Public Overloads Property SAD67 As YN 'd(01)
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(value As YN)
                m_lstChamp.Item(21) = value
            End Set
        End Property

        Public Overloads Property FDCIN As YN 'd(01)
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(value As YN)
                m_lstChamp.Item(21) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 22 is the two-digit N0 read from positions 196 and 197.
        ''' </summary>
        Public Overloads Property SAD68 As N0 'n(02)
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(value As N0)
                m_lstChamp.Item(22) = value
            End Set
        End Property

        Public Overloads Property LICDT As N0 'n(02)
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(value As N0)
                m_lstChamp.Item(22) = value
            End Set
        End Property

        Public Overloads Property SAD69 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(23) = value
            End Set
        End Property

        Public Overloads Property DCLIC As DT8 'd(08)
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(23) = value
            End Set
        End Property

        Public Overloads Property SAD70 As Svar 'x(03)
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(24) = value
            End Set
        End Property

        Public Overloads Property CNTRY As Svar 'x(03)
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(24) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 25 is the Dt8 read from positions 209 to 216.
        ''' </summary>
        Public Overloads Property SAD71 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(25) = value
            End Set
        End Property

        Public Overloads Property CVCDT As DT8 'd(08)
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(25) = value
            End Set
        End Property

        Public Overloads Property SAD72 As N0 'n(02)
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(value As N0)
                m_lstChamp.Item(26) = value
            End Set
        End Property

        Public Overloads Property CVCNO As N0 'n(02)
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(value As N0)
                m_lstChamp.Item(26) = value
            End Set
        End Property

        Public Overloads Property SAD73 As Svar 'x(02)
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(27) = value
            End Set
        End Property

        Public Overloads Property CVCCD As Svar 'x(02)
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(27) = value
            End Set
        End Property

        Public Overloads Property SAD74 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(28) = value
            End Set
        End Property

        Public Overloads Property INSD3 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(28) = value
            End Set
        End Property

        Public Overloads Property SAD75 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(29) = value
            End Set
        End Property

        Public Overloads Property INSD4 As DT8 'd(08)
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(value As DT8)
                m_lstChamp.Item(29) = value
            End Set
        End Property

        Public Overloads Property SAD76 As Svar 'x(03)
            Get
                Return m_lstChamp.Item(30)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(30) = value
            End Set
        End Property

        ''' <summary>
        ''' RSTCD_1 reads slot 30, the three characters at positions 237 to 239. That field is
        ''' separate from the one RSTCD reads in slot 18 at 183 to 185, so the two names do not
        ''' share a value.
        ''' </summary>
        Public Overloads Property RSTCD_1 As Svar 'x(03)
            Get
                Return m_lstChamp.Item(30)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(30) = value
            End Set
        End Property

        Public Overloads Property SAD77 As YN 'd(01)
            Get
                Return m_lstChamp.Item(31)
            End Get
            Set(value As YN)
                m_lstChamp.Item(31) = value
            End Set
        End Property

        ''' <summary>
        ''' REIND shares slot 31 with SAD77. It is the last field, the single YN character at
        ''' position 240.
        ''' </summary>
        Public Overloads Property REIND As YN 'd(01)
            Get
                Return m_lstChamp.Item(31)
            End Get
            Set(value As YN)
                m_lstChamp.Item(31) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Element kind 7SAD keeps the same 240-character line as its siblings but reads a single field
    ''' from it. Both constructors follow the same order as the other kinds: header, then
    ''' sub-header, then its own SetData.
    ''' </summary>
    Public Class ld_7SAD
        Inherits LigneDownload

        '''<summary>
        '''n(02)       007   8209   SAD201         LCEND            Ligne End                           NN
        '''</summary>
        ''' <remarks></remarks>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The kind and length are set first because the padding below uses m_Len to size the
            ' line.
            Me.m_TypeElement = "7SAD"
            Me.m_Len = 240

            ' With AutoFill the line is built rather than read. The header gets 10 spaces and the
            ' sub-header gets those padded to 30 spaces. Padding to m_Len with "?" then leaves 30
            ' spaces followed by 210 question marks, so the field SetData slices at positions 31
            ' and 32 holds "??". PadRight never truncates, so each step only lengthens the same
            ' text.
            If AutoFill Then
                Dim data As String = "          " 'Pour le header
                Me.Entete.SetData(data) 'Pour le header
                data = data.PadRight(30, " ") 'Pour la souventete
                Me.SousEntete.SetData(data) 'Pour la sousentete
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)

                ' These two assignments come after Entete.SetData, so they replace whatever that
                ' parse of blank text left in these header members. The constructor that takes a
                ' line does not make them, so there the header keeps what was read from the line.
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Builds the element from an existing line. The same text goes to the header, the
        ''' sub-header and this class's SetData, each reading its own positions.
        ''' </summary>
        Public Sub New(data As String)
            Me.m_TypeElement = "7SAD"
            Me.m_Len = 240
            ' A length other than m_Len shows a message box but does not stop construction. A
            ' 200-character line gets 40 "?" characters appended, so any field past position 200
            ' reads question marks. A 250-character line is kept whole, and SetData reads only its
            ' fixed positions.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 7SAD (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Appends one field, the two characters at positions 31 and 32, as slot 0. Positions 33 to
        ''' 240 are not read by this method.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))
        End Sub

        ''' <summary>
        ''' SAD201 and LCEND are two names for slot 0, the only slot this class fills. Their setters
        ''' replace the object, so both names see the new value.
        ''' </summary>
        Public Overloads Property SAD201 As Svar 'n(02)

            Get
                Return Me.m_lstChamp.Item(0)
            End Get

            Set(value As Svar)
                Me.m_lstChamp.Item(0) = value
            End Set
        End Property

        Public Overloads Property LCEND As Svar 'n(02)

            Get
                Return Me.m_lstChamp.Item(0)
            End Get

            Set(value As Svar)
                Me.m_lstChamp.Item(0) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Element kind 6SAH, a 240-character line whose own fields stop at position 110. Its
    ''' constructors follow the same pad, header, sub-header and SetData sequence as 7SAD.
    ''' </summary>
    Public Class ld_6SAH
        Inherits LigneDownload

        Public Sub New(Optional AutoFill As Boolean = False)
            Me.m_TypeElement = "6SAH"
            Me.m_Len = 240

            ' AutoFill builds 30 spaces followed by 210 "?" characters. For example, the date slot
            ' at 31 to 36 gets "??????" and the 60-character slot gets 60 question marks.
            If AutoFill Then
                Dim data As String = "          " 'Pour le header
                Me.Entete.SetData(data) 'Pour le header
                data = data.PadRight(30, " ") 'Pour la souventete
                Me.SousEntete.SetData(data) 'Pour la sousentete
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                ' These are set after the header parse of blank text, so the header ends up with
                ' the kind text and the element length.
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' The line passes unchanged to all three SetData calls. After padding, a line shorter than
        ''' 240 characters has "?" in the positions it lacked.
        ''' </summary>
        Public Sub New(data As String)
            Me.m_TypeElement = "6SAH"
            Me.m_Len = 240
            ' Len reports 0 for Nothing, so a missing line shows the message, and then the
            ' PadRight call on Nothing throws a NullReferenceException.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6SAH (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Appends seven contiguous fields in slot order 0 to 6, from position 31 to position 110:
        ''' 6, 5, 2, 2, 4, 1 and 60 characters. The fields therefore start at positions 31, 37, 42,
        ''' 44, 46, 50 and 51. Characters 111 to 240 are not read here. As with the other kinds, a
        ''' second call appends seven more fields that the properties never reach.
        ''' </summary>
        Public Sub SetData(data As String)


            'n(06)          001      114  SAH01      DT6      CACCD            Date de création du compte dd/mm/aa
            m_lstChamp.Add(New Dt6(Mid(data, 31, 6)))
            'x(05)          001      139  SAH02      2 CHAR   CONCD            Code Concepteur(Toujours vide)
            m_lstChamp.Add(New Svar(Mid(data, 37, 5), 5))
            'n(02)          001      146  SAH03      N0       NUMOF            Numéro d'official(Toujours 0)
            m_lstChamp.Add(New N0(Mid(data, 42, 2), 2))
            'n(02)          001      757  SAH04      N0       ITRNO            Election Entreprise et compte
            m_lstChamp.Add(New N0(Mid(data, 44, 2), 2))
            'x(04)          001      104  SAH05      1 CHAR   ZZDEL            Flag de suppression (Space)
            m_lstChamp.Add(New Svar(Mid(data, 46, 4), 4))
            'x(01)          001      898  SAH06      STR1     RSVP             Identificateur réservé (Space)
            m_lstChamp.Add(New Svar(Mid(data, 50, 1), 1))
            'x(60)          001      893  SAH07      STR60    DESCR            Lancement de la création
            m_lstChamp.Add(New Svar(Mid(data, 51, 60), 60))
        End Sub

        ''' <summary>
        ''' DT6 and Dt6 are the same type because Visual Basic ignores case. Slot 0 is the
        ''' six-character date read from positions 31 to 36.
        ''' </summary>
        Public Overloads Property SAH01 As DT6 'd(06)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As DT6)
                m_lstChamp.Item(0) = value
            End Set
        End Property

        Public Overloads Property CACCD As DT6 'd(06)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As DT6)
                m_lstChamp.Item(0) = value
            End Set
        End Property

        'x(05)          001      139  SAH02      2 CHAR   CONCD            Code Concepteur(Toujours vide)
        Public Overloads Property SAH02 As Svar 'x(05)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        Public Overloads Property CONCD As Svar 'x(05)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        'n(02)          001      146  SAH03      N0       NUMOF            Numéro d'official(Toujours 0)
        Public Overloads Property SAH03 As N0 'n(02)
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As N0)
                m_lstChamp.Item(2) = value
            End Set
        End Property

        Public Overloads Property NUMOF As N0 'n(02)
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As N0)
                m_lstChamp.Item(2) = value
            End Set
        End Property

        'n(02)          001      757  SAH04      N0       ITRNO            Election Entreprise et compte
        Public Overloads Property SAH04 As N0 'n(02)
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As N0)
                m_lstChamp.Item(3) = value
            End Set
        End Property

        ''' <summary>
        ''' ITRNO shares slot 3 with SAH04, the two digits at positions 44 and 45.
        ''' </summary>
        Public Overloads Property ITRNO As N0 'n(02)
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As N0)
                m_lstChamp.Item(3) = value
            End Set
        End Property

        'x(04)          001      104  SAH05      1 CHAR   ZZDEL            Flag de suppression (Space)
        Public Overloads Property SAH05 As Svar 'x(04)
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property

        ''' <summary>
        ''' ZZDEL is the 4-character field at positions 46 to 49 in slot 4. Replacing it through
        ''' either name replaces it for both.
        ''' </summary>
        Public Overloads Property ZZDEL As Svar 'x(04)
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property

        'x(01)          001      898  SAH06      STR1     RSVP             Identificateur réservé (Space)
        Public Overloads Property SAH06 As Svar 'x(01)
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property

        Public Overloads Property RSVP As Svar 'x(01)
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property

        'x(60)          001      893  SAH07      STR60    DESCR            Lancement de la création
        Public Overloads Property SAH07 As Svar 'x(60)
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(6) = value
            End Set
        End Property

        ''' <summary>
        ''' DESCR and SAH07 both read slot 6, the 60 characters at positions 51 to 110. This is the
        ''' last field the class parses.
        ''' </summary>
        Public Overloads Property DESCR As Svar 'x(60)
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(6) = value
            End Set
        End Property

    End Class

    Partial Public Class ld_6SAP
        Inherits LigneDownload


        ''' <summary>
        ''' Element kind 6SAP uses the same 240-character length and construction order as 6SAH and
        ''' 7SAD. AutoFill gives every own field "?" text from position 31 onward.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            Me.m_TypeElement = "6SAP"
            Me.m_Len = 240

            If AutoFill Then
                Dim data As String = "          " 'Pour le header
                Me.Entete.SetData(data) 'Pour le header
                data = data.PadRight(30, " ") 'Pour la souventete
                Me.SousEntete.SetData(data) 'Pour la sousentete
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                ' The assignment follows Entete.SetData, so the header's kind and length come from
                ' this element rather than from the blank text.
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A line of the wrong length shows a message first. A short line is then padded with "?"
        ''' so that Mid finds text up to position 240.
        ''' </summary>
        Public Sub New(data As String)
            Me.m_TypeElement = "6SAP"
            Me.m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6SAP (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Appends 21 contiguous fields as slots 0 to 20, from position 31 to position 157. For
        ''' example, slot 3 is the 19 characters at 93 to 111, and the last slot is the three-digit
        ''' N0 at 155 to 157. Characters 158 to 240 are not read by this method.
        ''' </summary>
        Public Sub SetData(data As String)
            'x(02)          002      104  SAP01      1 CHAR   ZZDEL            Flag de suppression
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))
            'x(30)          002      093  SAP02      STR30    ETP_CDE          Item de zone 1
            m_lstChamp.Add(New Svar(Mid(data, 33, 30), 30))
            'x(30)          002      094  SAP03      STR30    ETP_SNDR         Item de zone 2
            m_lstChamp.Add(New Svar(Mid(data, 63, 30), 30))
            'x(19)          002      102  SAP04      STR19    SNRF             Notre référence
            m_lstChamp.Add(New Svar(Mid(data, 93, 19), 19))
            'x(02)          002      758  SAP05      STR2     WHSE             Identité Élément centre
            m_lstChamp.Add(New Svar(Mid(data, 112, 2), 2))
            'n(02)          002       28  SAP06      N0       PCODE            Code Industrie
            m_lstChamp.Add(New N0(Mid(data, 114, 2), 2))
            'n(02)          002       29  SAP07      N0       SIC              Code de classification industrielle
            m_lstChamp.Add(New N0(Mid(data, 116, 2), 2))
            'n(02)          002      243  SAP08      N0       UNIT             Identificateur d'unité
            m_lstChamp.Add(New N0(Mid(data, 118, 2), 2))
            'x(01)          002      315  SAP09      1 CHAR   NXTERR           Barre d'erreur (prochain type érreur)
            m_lstChamp.Add(New Svar(Mid(data, 120, 1), 1))
            'x(01)          002     1457  SAP10      OPNPB    Y/N TYPE         Type d'adresse
            m_lstChamp.Add(New Svar(Mid(data, 121, 1), 1))
            'Y/N            002     1452  SAP11      YSNO     UNIT_ID_IND      Unit-id-ind
            m_lstChamp.Add(New YN(Mid(data, 122, 1)))
            'Y/N            002     1460  SAP12      YSNO     PRV_MAIL_IND     Prv-mail-ind
            m_lstChamp.Add(New YN(Mid(data, 123, 1)))
            'Y/N            002     1449  SAP13      YSNO     DLY_IND          Dly-ind
            m_lstChamp.Add(New YN(Mid(data, 124, 1)))
            'Y/N            002     1461  SAP14      YSNO     RSDNL_IND        Résidentiel avec IndID
            m_lstChamp.Add(New YN(Mid(data, 125, 1)))
            'Y/N            002     1502  SAP15      YSNO     MOVE_RS_IND      Move-rs-ind
            m_lstChamp.Add(New YN(Mid(data, 126, 1)))
            'n(02)          002      915  SAP16      N0       DAC              Distribution Area Code
            m_lstChamp.Add(New N0(Mid(data, 127, 2), 2))
            's(08)          002     1181  SAP17      S0       DLC              Date de fin de livraison
            m_lstChamp.Add(New S0(Mid(data, 129, 8), 8))
            'n(02)          002     1148  SAP18      N0       DSC              Identifiant Destination
            m_lstChamp.Add(New N0(Mid(data, 137, 2), 2))
            's(08)          002     1140  SAP19      S0       DSD              Date de fin d'expiration
            m_lstChamp.Add(New S0(Mid(data, 139, 8), 8))
            's(08)          002      340  SAP20      S0       EXP              Date de fin d'expiration
            m_lstChamp.Add(New S0(Mid(data, 147, 8), 8))
            'n(03)          002      921  SAP21      N0       SCF              Indicateur du récepissé ( AD 92-1 )
            m_lstChamp.Add(New N0(Mid(data, 155, 3), 3))
        End Sub

        'x(02)          002      104  SAP01      1 CHAR   ZZDEL            Flag de suppression
        Public Overloads Property SAP01 As Svar 'x(02)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(0) = value
            End Set
        End Property

        ''' <summary>
        ''' ZZDEL reads slot 0, the two characters at positions 31 and 32. It shares that slot with
        ''' SAP01.
        ''' </summary>
        Public Overloads Property ZZDEL As Svar 'x(02)
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(0) = value
            End Set
        End Property

        'x(30)          002      093  SAP02      STR30    ETP_CDE          Item de zone 1
        Public Overloads Property SAP02 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        ''' <summary>
        ''' Despite its name, ZZDEL_1 reads slot 1, the 30 characters at positions 33 to 62, not the
        ''' two-character slot 0 that ZZDEL reads. It therefore shares its value with SAP02.
        ''' </summary>
        Public Overloads Property ZZDEL_1 As Svar 'x(30)
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(1) = value
            End Set
        End Property

        'x(30)          002      094  SAP03      STR30    ETP_SNDR         Item de zone 2
        Public Overloads Property SAP03 As Svar 'x(30)
            Get
                ' SAP03 reads slot 2, the 30 characters at positions 63 to 92 that follow SAP02's
                ' field directly.
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(2) = value
            End Set
        End Property


    End Class


End Class
