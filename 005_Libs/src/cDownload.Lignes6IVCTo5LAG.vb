' Models fixed-width 240-character download lines as lists of typed field objects: it finishes the
' slot accessors of ld_6IVC and declares the ld_5IVI and ld_5LAG layouts. Each layout's
' constructor sets the element type and length, then passes the line (either a blank line it
' builds itself or a line supplied by the caller) to Entete, then SousEntete, then its own
' SetData. SetData cuts the text from position 31 onward into field objects and appends them to
' m_lstChamp in column order. Each field is exposed by two properties, a numbered code and a short
' mnemonic, that read and write the same list index, so the order of Adds in SetData fixes which
' index every property must use.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Security.Cryptography
#End Region

Partial Public Class cDownload
    Implements IDisposable

#Region "Declaration des lignes à telecharger"
    Partial Public Class ld_6IVC
        Inherits LigneDownload
        ''' <summary>
        ''' IVC23 and WDSTV are two names for index 22, so a value set through one is what the other
        ''' returns. m_lstChamp must already hold at least 23 entries, or the read fails.
        ''' </summary>
        Public Property IVC23() As N0
            Get
                ' The list entry is returned as N0 by implicit conversion, so if index 22 holds an
                ' object of another type the conversion fails at run time rather than at compile
                ' time.
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As N0)
                ' The setter replaces the object held in the slot rather than changing it, so any
                ' later read through either alias returns the new object.
                m_lstChamp(22) = value
            End Set
        End Property

        Public Property WDSTV() As N0
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(22) = value
            End Set
        End Property

        ''' <summary>
        ''' From here on the accessors come in pairs on consecutive indexes. For example, IVC24 and
        ''' HTPMP share index 23, and IVC25 and CTVAC share index 24.
        ''' </summary>
        Public Property IVC24() As YN
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(23) = value
            End Set
        End Property

        Public Property HTPMP() As YN
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(23) = value
            End Set
        End Property

        Public Property IVC25() As YN
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property CTVAC() As YN
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property IVC26() As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property

        Public Property SFALM() As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 26 and 28 go back to N0 between the YN slots, so the type declared on each pair
        ''' must match the object stored at that index.
        ''' </summary>
        Public Property IVC27() As N0
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(26) = value
            End Set
        End Property

        Public Property SMALM() As N0
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(26) = value
            End Set
        End Property

        Public Property IVC28() As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property INTCM() As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property IVC29() As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        Public Property AUTOG() As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        ''' <summary>
        ''' The numbered names skip IVC30 and IVC31 while the index keeps counting by one. IVC29
        ''' reads index 28 and IVC32 reads index 29, so from here on the index is the code number
        ''' minus 3, not minus 1.
        ''' </summary>
        Public Property IVC32() As S0
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(29) = value
            End Set
        End Property

        Public Property OTFAM() As S0
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(29) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 30 is the only Svar slot in this range. IVC33 and ZZDEL both return it.
        ''' </summary>
        Public Property IVC33() As Svar
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property IVC34() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property PCTWA() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property IVC35() As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(32) = value
            End Set
        End Property

        Public Property PCTWB() As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(32) = value
            End Set
        End Property

        Public Property IVC36() As N0
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(33) = value
            End Set
        End Property

        Public Property PCTWC() As N0
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(33) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 34 is the highest index used by these accessors, so m_lstChamp needs 35 entries
        ''' before IVC37 or TLARE can be read.
        ''' </summary>
        Public Property IVC37() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(34) = value
            End Set
        End Property

        Public Property TLARE() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(34) = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Vehicle record: 240 characters, with 16 fields taken from positions 31 to 229 and stored at
    ''' indexes 0 to 15 in the order SetData adds them.
    ''' </summary>
    Public Class ld_5IVI
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill True it builds a placeholder record with no input text. With AutoFill
        ''' False nothing is added to m_lstChamp here, so the properties have no slot to read until
        ''' SetData is called.
        ''' </summary>
        Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5IVI"
            ' m_Len must be set before the padding below, because both PadRight calls and the
            ' header length read it.
            m_Len = 240

            If AutoFill = True Then
                Dim strData As String
                ' Ten spaces go to Entete. The GroupDesignator and GroupLength are then set from
                ' this object at the end of the constructor.
                strData = "          " 'Set dans ElementLevel
                Entete.SetData(strData)
                ' The same string is widened to 30 spaces, so SousEntete receives a blank
                ' 30-character prefix.
                strData = strData.PadRight(30, " ")
                SousEntete.SetData(strData)
                ' Padding with "?" up to 240 means every field gets question marks. For example,
                ' IVI01 receives 20 "?" characters from positions 31 to 50.
                strData = strData.PadRight(m_Len, "?")
                Me.SetData(strData)
                ' These run after SetData, so the header carries this element's type and length no
                ' matter what the blank prefix held.
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Builds the record from a raw line. The line must not be Nothing: Len gives 0 and
        ''' PadRight is then called on Nothing, which throws.
        ''' </summary>
        Sub New(ByVal data As String)
            m_TypeElement = "5IVI"
            m_Len = 240

            ' Vérifie la longueur donnée
            If Len(data) <> m_Len Then
                ' MsgBox is shown for any length mismatch and waits for the user before parsing
                ' carries on.
                MsgBox("Erreur dans new 5IVI (data<>len)")
                If Len(data) < m_Len Then
                    ' Only short lines are padded. A 200-character line becomes 240, and the
                    ' fields past position 200 read "?". A longer line is kept as is, and SetData
                    ' never reads past position 229.
                    data = data.PadRight(m_Len, "?")
                End If
            End If

            ' The whole line goes to all three parsers. SetData starts at position 31, leaving the
            ' first 30 characters to the header objects.
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub


        ''' <summary>
        ''' Mid is 1-based and each field starts where the previous one ends: 31+20=51, 51+1=52, and
        ''' so on up to 229+1=230, so positions 230 to 240 are not read. Because the fields are
        ''' appended, a second call adds 16 more entries while the properties keep returning the
        ''' first 16.
        ''' </summary>
        Sub SetData(ByVal data As String)
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 31, 20), 20))   '"IVI01 ", "Vehicle Identification Number"))
            m_lstChamp.Add(New cDownload.YN(Mid(data, 51, 1)))            '"IVI02 ", "VIN Known Indicator"))
            m_lstChamp.Add(New cDownload.DT8(Mid(data, 52, 8)))         '"IVI03 ", "Effective date"))
            m_lstChamp.Add(New cDownload.DT8(Mid(data, 60, 8)))         '"IVI04 ", "Expiration Date"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 68, 6), 6))    '"IVI05 ", "Vehicle Code"))
            ' The model year is a 4-character slice at positions 74 to 77, parsed by DTCY.
            m_lstChamp.Add(New cDownload.DTCY(Mid(data, 74, 4)))        '"IVI06 ", "Model year"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 78, 10), 10))    '"IVI07 ", Vehicle Maker
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 88, 20), 20))   '"IVI08 ", Model 
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 108, 2), 2))    '"IVI09 ", Body Style
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 110, 10), 10))    '"IVI10 ", License Number
            ' NM is given only the 60-character slice, with no separate length argument, unlike
            ' the Svar fields.
            m_lstChamp.Add(New cDownload.NM(Mid(data, 120, 60)))        '"IVI11 ", Vehicle License Name
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 180, 30), 30))  '"IVI12 ", "Interline Fleet Account Number"))
            m_lstChamp.Add(New cDownload.DT8(Mid(data, 210, 8)))     '"IVI13 ", "Fleet Effective Date"))
            m_lstChamp.Add(New cDownload.YN(Mid(data, 218, 1)))       '"IVI14 ", "regional Indicator"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 219, 10), 10))    '"IVI15 ", "Inter-regional Rating account number"))
            ' The last field is one character at position 229, which is index 15 and the highest
            ' index the properties below use.
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 229, 1), 1))    '"IVI16 ", "Financial Vehicle Object Code"))

        End Sub
        ''' <summary>
        ''' Here each numbered name maps to its number minus one. For example, IVI01 maps to index
        ''' 0, and VIN shares that same slot.
        ''' </summary>
        Public Property IVI01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property VIN() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property IVI02() As YN
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property YNIND() As YN
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' IVI03 (index 2) and IVI13 (index 12) are both DT8. EFFDT reads index 2, while EFFDT_1
        ''' reads index 12.
        ''' </summary>
        Public Property IVI03() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property EFFDT() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property IVI04() As DT8
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property EXPDT() As DT8
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property IVI05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property COCD() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property IVI06() As DTCY
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property VEHYR() As DTCY
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property IVI07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property VEHMK() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property IVI08() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property VEHMD() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property IVI09() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' PROV reads index 8, the 2-character slice from position 108 added ninth in SetData.
        ''' </summary>
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' PLANO, declared below, shares this index 9 slot: the 10-character slice from position
        ''' 110.
        ''' </summary>
        Public Property IVI10() As Svar ''License Number On risk & not proposed
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property PLANO() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property IVI11() As NM ''Vehicle License Name
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property INAME() As NM
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property IVI12() As Svar ''Fleet Account Number
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property IIDAG() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property IVI13() As DT8  ''Effective Date
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from EFFDT: this alias reads index 12, the date at positions 210 to 217.
        ''' </summary>
        Public Property EFFDT_1() As DT8
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property IVI14() As YN  ''Regional Rating Indicator
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property REGIN() As YN
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property IVI15() As Svar ''Interregional Rating Account Number
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property IRFNO() As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property IVI16() As Svar ''Financial Vehicle Object Code
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property OBJCD() As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Address record: 240 characters, with 11 fields taken from positions 31 to 160 and stored at
    ''' indexes 0 to 10.
    ''' </summary>
    Public Class ld_5LAG
        Inherits LigneDownload

        ''' <summary>
        ''' Same placeholder build as ld_5IVI with the 5LAG type, so every field starts as "?"
        ''' characters. For example, LAG01 holds four of them.
        ''' </summary>
        Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5LAG"
            m_Len = 240

            If AutoFill = True Then
                Dim strData As String
                strData = "          " 'Set dans ElementLevel
                Entete.SetData(strData)
                strData = strData.PadRight(30, " ")
                SousEntete.SetData(strData)
                strData = strData.PadRight(m_Len, "?")
                Me.SetData(strData)
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Same length check and "?" padding as ld_5IVI. A Nothing line fails the same way at
        ''' PadRight.
        ''' </summary>
        Sub New(ByVal data As String)
            m_TypeElement = "5LAG"
            m_Len = 240

            ' Vérifie la longueur donnée
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5LAG (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If

            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' The columns are contiguous: 31+4=35, 35+30=65, 65+30=95, 95+19=114, 114+2=116,
        ''' 116+9=125, 125+19=144, 144+5=149, 149+5=154, 154+4=158, 158+3=161, so positions 161 to
        ''' 240 are never read.
        ''' </summary>
        Sub SetData(ByVal data As String)
            ' Unlike ld_5IVI, N0 fields here are built with an explicit width matching the slice
            ' length.
            m_lstChamp.Add(New cDownload.N0(Mid(data, 31, 4), 4)) 'LAG01', "Status Code"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 35, 30), 30)) 'LAG02', "Address Line 1"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 65, 30), 30)) 'LAG03', "Address Line 2"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 95, 19), 19)) 'LAG04', "City"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 114, 2), 2)) 'LAG05', "Province Code"))
            ' The 9-character slice at positions 116 to 124 is held by SvarPOSCD instead of plain
            ' Svar, so LAG06 and POSCD are typed to that class.
            m_lstChamp.Add(New cDownload.SvarPOSCD(Mid(data, 116, 9), 9)) 'LAG06', "Postal Code"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 125, 19), 19)) 'LAG07', "Country Name"))
            m_lstChamp.Add(New cDownload.N0(Mid(data, 144, 5), 5)) 'LAG08', "Telephone number"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 149, 5), 5)) 'LAG09', "Telephone Extension"))
            m_lstChamp.Add(New cDownload.N0(Mid(data, 154, 4), 4)) 'LAG10', "Telephone area code"))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 158, 3), 3)) 'LAG11', "Telephone Country Code"))
        End Sub
        ''' <summary>
        ''' LAG numbers map to their number minus one. For example, LAG01 and FXID4 both address
        ''' index 0, the 4-character N0 at positions 31 to 34.
        ''' </summary>
        Public Property LAG01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property LAG02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property ADLN1() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property LAG03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property ADLN2() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property LAG04() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property CITY() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property LAG05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' PROV here is a separate property of ld_5LAG on index 4, the 2-character slice at
        ''' positions 114 and 115.
        ''' </summary>
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property LAG06() As SvarPOSCD
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property POSCD() As SvarPOSCD
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property LAG07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CNTYN() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property LAG08() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' TAXCD reads index 7, the 5-character N0 slice at positions 144 to 148.
        ''' </summary>
        Public Property TAXCD() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property LAG09() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property TWNCD() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property LAG10() As N0
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' COMNO reads index 9, the 4-character N0 slice at positions 154 to 157.
        ''' </summary>
        Public Property COMNO() As N0
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property LAG11() As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' CNTRY and LAG11 share index 10, the 3-character slice at positions 158 to 160, which is
        ''' the last field SetData adds.
        ''' </summary>
        Public Property CNTRY() As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property

    End Class


#End Region


End Class
