' Turns fixed-width 240-character download lines into typed field lists, with one nested
' LigneDownload subclass per record code, and gives the 9AOI record two pairs of field accessors.
' A line enters through the data constructor. That constructor sets the record code and length,
' pads a short line, lets Entete and SousEntete read the start of the line, and then calls
' SetData. SetData cuts each field with the 1-based Mid from column 31 onward and appends it to
' the inherited m_lstChamp in a fixed order. Every property is an accessor over one zero-based
' index of that list, and most entries can be reached under two names that share the same entry.
' The AutoFill constructor builds a blank line instead, with spaces in the 30 header columns and
' '?' in every field, and then sets the header's group designator and length.
Partial Public Class cDownload
    Implements IDisposable
#Region " 9AOI :Other PO Boxes "
    Partial Class ld_9AOI
        Inherits LigneDownload

        '' TWNCD
        Public Property AOI58() As Svar
            Get
                ' AOI58 and TWNCD both address entry 7 of m_lstChamp, so the list must already
                ' hold at least eight entries before either name is read or written.
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                ' The setter replaces the entry in place, so the list keeps its length and every
                ' other index still points at the same field.
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' TWNCD is an alias of AOI58, and assigning through one changes what the other returns, so
        ''' a change to the index must be made in both.
        ''' </summary>
        Public Property TWNCD() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        '' CNTRY
        Public Property AOI59() As Svar
            Get
                ' AOI59 and CNTRY both address entry 8, which requires at least nine entries in
                ' the list.
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
    End Class
#End Region

#Region "5ATF : Lender"
    ''' <summary>
    ''' Record 5ATF holds two 80-character '&amp;'-delimited lists, and SetData parses nothing else
    ''' from the line.
    ''' </summary>
    Class ld_5ATF
        Inherits LigneDownload

        '' ATF01
        Public Property ATF01() As Svar
            Get
                ' ATF01 and MIMLN are two names for entry 0, the list cut from columns 31 to 110.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '' MINML
        Public Property MIMLN() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '' ATF02
        Public Property ATF02() As Svar
            Get
                ' ATF02 and MIMLN_1 share entry 1, the list cut from columns 111 to 190.
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '' MINML_1
        Public Property MIMLN_1() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' When AutoFill is False this constructor only sets the code and length and does not call
        ''' SetData, so none of the field properties here have an entry to return until SetData has
        ''' run.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "5ATF"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                ' Ten spaces go to Entete first, and then the same blanks padded to 30 go to
                ' SousEntete, so both headers parse blank text.
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' Worked example: 30 spaces plus 210 '?' make 240 characters, so SetData reads two
                ' 80-character fields made only of '?', starting at columns 31 and 111.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' The designator and length are assigned after the blank parse, so these two
                ' header values come from ElementType and ElementLen and not from the ten spaces.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses one downloaded line. m_Len is set before the length check because both the check
        ''' and the padding read it.
        ''' </summary>
        Public Sub New(ByVal data As String)
            ' init variables
            m_TypeElement = "5ATF"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' A wrong length shows a message box but does not stop parsing. A short line is
                ' padded with '?' up to 240, while a long line is kept whole; SetData reads
                ' nothing past column 190, so the extra characters never reach a field.
                MsgBox("Erreur dans new 5ATF (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' Entete and SousEntete receive the full line rather than a slice, so each reads its
            ' own leading columns.
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' Mid counts from 1, so column 31 is the first character after the 30 header columns. Each
        ''' Add appends, so the property indexes hold only when SetData runs once on a list that
        ''' starts empty.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	MINML	An..80'&' delim list of teachers & tutors represented by guarantor in liabilities
            m_lstChamp.Add(New Svar(Mid(data, 31, 80), 80))
            '02	MINML_1		'&' delim list of partners represented by guarantor in lender's cap repayment
            m_lstChamp.Add(New Svar(Mid(data, 111, 80), 80))
        End Sub
    End Class
#End Region
#Region "5ATT : Additional Datas"
    ''' <summary>
    ''' Record 5ATT carries eight fields in columns 31 to 141. Entries 5 and 6 are built as DTCY and
    ''' YN, and their accessors are typed to match; the other entries are Svar.
    ''' </summary>
    Class ld_5ATT
        Inherits LigneDownload

        '' ATTCD
        Public Property ATT01() As Svar
            Get
                ' ATT01 and ATTCD share entry 0, the 3-character code at columns 31 to 33.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property ATTCD() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '' ATTDS
        Public Property ATT02() As Svar
            Get
                ' ATT02 and ATTDS share entry 1, the 20-character label at columns 34 to 53.
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property ATTDS() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '' RESCD
        Public Property ATT03() As Svar
            Get
                ' ATT03 and RESCD share entry 2, a single character at column 54.
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property RESCD() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        '' ADESC
        Public Property ATT04() As Svar
            Get
                ' ATT04 and ADESC share entry 3, 20 characters at columns 55 to 74.
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property ADESC() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        '' STDOC
        Public Property ATT05() As Svar
            Get
                ' ATT05 and STDOC share entry 4, 2 characters at columns 75 and 76.
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property STDOC() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        '' YRCMP
        Public Property ATT06() As DTCY
            Get
                ' Returns entry 5 as DTCY, built by SetData from the four characters at columns 77
                ' to 80. An assignment must also be a DTCY, or the typed getter no longer matches
                ' what is stored.
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property YRCMP() As DTCY
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(5) = value
            End Set
        End Property
        '' ATTFL 
        Public Property ATT07() As YN
            Get
                ' Entry 6 is the YN built from the single character at column 81, and both ATT07
                ' and ATTFL expose it with that type.
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property ATTFL() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        '' FILEN
        Public Property ATT08() As Svar
            Get
                ' ATT08 and FILEN share entry 7, the 60-character file name at columns 82 to 141.
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property FILEN() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' Same blank-line build as ld_5ATF, with the field area filled with '?' and the header
        ''' values stamped afterwards.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "5ATT"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' Padding to 240 covers every field, the last of which ends at column 141.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            ' init variables
            m_TypeElement = "5ATT"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' The message box is the only reaction to a wrong length. Short input is padded
                ' with '?' and parsing carries on.
                MsgBox("Erreur dans new 5ATT (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' Each start is the previous start plus its width: 31+3=34, 34+20=54, 54+1=55, 55+20=75,
        ''' 75+2=77, 77+4=81, 81+1=82. The 60-character FILEN then ends at 141, and columns 142 to
        ''' 240 are not read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	ATTCD	An 3                  Codification du type de compte SEE MANUAL
            m_lstChamp.Add(New Svar(Mid(data, 31, 3), 3))
            '02	ATTDS	An 20                 Libellé du paramètre
            m_lstChamp.Add(New Svar(Mid(data, 34, 20), 20))
            '03	RESCD	An 1                  Status of request for insurance reduction SEE STATRI.CSV
            m_lstChamp.Add(New Svar(Mid(data, 54, 1), 1))
            '04	ADESC	An 20                 Description of insurance reduction request status SEE STATRI.CSV
            m_lstChamp.Add(New Svar(Mid(data, 55, 20), 20))
            '05	STDOC	An 2                  Type of insuance reduction request proof SEE STATPR.CSV
            m_lstChamp.Add(New Svar(Mid(data, 75, 2), 2))
            '06	YRCMP	An 4                  CCYY Year of completion of a study course
            m_lstChamp.Add(New DTCY(Mid(data, 77, 4)))
            '07	ATTFL	An 1                  Educational presence lapse ? SEE OUINON.CSV
            m_lstChamp.Add(New YN(Mid(data, 81, 1)))
            '08	FILEN	An 60                 Proof of request file name , with extension
            m_lstChamp.Add(New Svar(Mid(data, 82, 60), 60))
        End Sub

    End Class
#End Region

#Region "6AUT : Borrower representative"
    ''' <summary>
    ''' Record 6AUT holds eleven fields. REPDT/AUT11 on entry 10 is the only entry built as DT8, and
    ''' all the others are Svar.
    ''' </summary>
    Class ld_6AUT
        Inherits LigneDownload

        '' AUTYP
        Public Property AUT01() As Svar
            Get
                ' AUT01 and AUTYP share entry 0, the 2 characters at columns 31 and 32.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property AUTYP() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '' AUTNM
        Public Property AUT02() As Svar
            Get
                ' AUT02 and AUTNM share entry 1, the 60-character name at columns 33 to 92.
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property AUTNM() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '' ORDIV
        Public Property AUT03() As Svar
            Get
                ' AUT03 and ORDIV share entry 2, 60 characters at columns 93 to 152.
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property ORDIV() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        '' CITY
        Public Property AUT04() As Svar
            Get
                ' AUT04 and CITY share entry 3, 19 characters at columns 153 to 171.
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
        '' PROV
        Public Property AUT05() As Svar
            Get
                ' AUT05 and PROV share entry 4, columns 172 and 173.
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        '' BIDNO
        Public Property AUT06() As Svar
            Get
                ' AUT06 and BIDNO share entry 5, 8 characters at columns 174 to 181.
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property BIDNO() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        '' PHONE
        Public Property AUT07() As Svar
            Get
                ' AUT07 and PHONE share entry 6, 14 characters at columns 182 to 195.
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property PHONE() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        '' AUT08
        Public Property REPNO() As Svar
            Get
                ' REPNO is declared first here but is still an alias of AUT08. Both address entry
                ' 7, the 15 characters at columns 196 to 210.
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property AUT08() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        '' CNTRY
        Public Property AUT09() As Svar
            Get
                ' AUT09 and CNTRY share entry 8, 3 characters at columns 211 to 213.
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        '' DSLNO
        Public Property AUT10() As Svar
            Get
                ' AUT10 and DSLNO share entry 9, 8 characters at columns 214 to 221.
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property DSLNO() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        '' REPDT
        Public Property REPDT() As DT8
            Get
                ' Entry 10 is the DT8 cut from columns 222 to 229. REPDT and AUT11 both cast it to
                ' DT8, so an assignment must be a DT8 as well.
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property AUT11() As DT8
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Same blank-line build as the other records. Padding to 240 reaches REPDT, whose eight
        ''' characters end at column 229.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "6AUT"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                data = "          "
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
            ' init variables
            m_TypeElement = "6AUT"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' Worked example: a 225-character line gets 15 '?' appended. REPDT's columns 222
                ' to 225 then come from the input and columns 226 to 229 are '?'.
                MsgBox("Erreur dans new 6AUT (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' Starts run 31, 33, 93, 153, 172, 174, 182, 196, 211, 214, 222, each being the previous
        ''' start plus its width (for example 93+60=153). The last field ends at 229, so columns 230
        ''' to 240 are not read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	AUTYP	An 2                  Environment
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))
            '02	AUTNM	An 60                 Name of the borrower
            m_lstChamp.Add(New Svar(Mid(data, 33, 60), 60))
            '03	ORDIV	An 60                 Legal office
            m_lstChamp.Add(New Svar(Mid(data, 93, 60), 60))
            '04	CITY	An 19                 Place
            m_lstChamp.Add(New Svar(Mid(data, 153, 19), 19))
            '05	PROV	An 2                  Province
            m_lstChamp.Add(New Svar(Mid(data, 172, 2), 2))
            '06	BIDNO	An 8	 Business identification No. (SIREN_Entreprise)
            m_lstChamp.Add(New Svar(Mid(data, 174, 8), 8))
            '07	PHONE	An 14                 Telephone number
            m_lstChamp.Add(New Svar(Mid(data, 182, 14), 14))
            '08	REPNO	An 15                 Number of rep authorization
            m_lstChamp.Add(New Svar(Mid(data, 196, 15), 15))
            '09	CNTRY	An 3                  Nationality
            m_lstChamp.Add(New Svar(Mid(data, 211, 3), 3))
            '10	DSLNO	An 8                  Prēt rad No. by agreement
            m_lstChamp.Add(New Svar(Mid(data, 214, 8), 8))
            '11	REPDT	DT8	 Despatch of Rep. Auth. Date
            m_lstChamp.Add(New DT8(Mid(data, 222, 8)))
        End Sub
    End Class
#End Region

#Region "5BIS : Principal borrower spares"
    ''' <summary>
    ''' Record 5BIS has four fields. Entry 0 is an NM built from 60 characters, and the rest are
    ''' Svar.
    ''' </summary>
    Class ld_5BIS
        Inherits LigneDownload

        '' INAME
        Public Property BIS01() As NM
            Get
                ' BIS01 and INAME return entry 0 as NM, so a value assigned through either must
                ' also be an NM.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property INAME() As NM
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(0) = value
            End Set
        End Property
        '' IIDCO
        Public Property BIS02() As Svar
            Get
                ' BIS02 and IIDCO share entry 1, 30 characters at columns 91 to 120.
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property IIDCO() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '' IIDAG
        Public Property BIS03() As Svar
            Get
                ' BIS03 and IIDAG share entry 2, 30 characters at columns 121 to 150.
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property IIDAG() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        '' LECD
        Public Property BIS04() As Svar
            Get
                ' BIS04 and LECD share entry 3, the 2 characters at columns 151 and 152.
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property LECD() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Same blank-line build as the other records, so the NM entry is built from 60 '?'.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "5BIS"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                data = "          "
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
            ' init variables
            m_TypeElement = "5BIS"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' A wrong length only raises the message. Input shorter than 240 is padded, and
                ' longer input is parsed as it is.
                MsgBox("Erreur dans new 5BIS (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' NM gets no width argument, unlike Svar, so the 60 characters taken by Mid are all it
        ''' sees. The next field starts at 91 because 31+60=91, and the record ends at column 152.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	INAME	NM	 Noms et Prénoms
            m_lstChamp.Add(New NM(Mid(data, 31, 60)))
            '02	IIDCO	An 30                 CID_ClientNum
            m_lstChamp.Add(New Svar(Mid(data, 91, 30), 30))
            '03	IIDAG	An 30                 LEI_ClientNum ... Agrément Association, SIREN, Entreprise_LEI_ClientNum
            m_lstChamp.Add(New Svar(Mid(data, 121, 30), 30))
            '04	LECD	An 2                  Legal status SEE EMPST.CSV   5BIS \ 4   specifique
            m_lstChamp.Add(New Svar(Mid(data, 151, 2), 2))
        End Sub
    End Class
#End Region
#Region "9BIS : Principal borrower other address"
    ''' <summary>
    ''' Record 9BIS holds an address in twelve fields. Entry 4 is a SvarPOSCD, and two separate
    ''' phone entries are kept apart by the names PHONE and PHONE_1.
    ''' </summary>
    Class ld_9BIS
        Inherits LigneDownload

        '' ADLN1
        Public Property BIS51() As Svar
            Get
                ' BIS51 and ADLN1 share entry 0, columns 31 to 60. BIS52 and ADLN2 follow on entry
                ' 1, columns 61 to 90.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property ADLN1() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '' ADLN2
        Public Property BIS52() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property ADLN2() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '' CITY
        Public Property BIS53() As Svar
            Get
                ' BIS53 and CITY share entry 2, 19 characters at columns 91 to 109.
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property CITY() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        '' PROV
        Public Property BIS54() As Svar
            Get
                ' BIS54 and PROV share entry 3, columns 110 and 111.
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        '' POSCD
        Public Property BIS55() As SvarPOSCD
            Get
                ' Entry 4 is the SvarPOSCD cut from the 9 characters at columns 112 to 120, and
                ' both names return it with that type.
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property POSCD() As SvarPOSCD
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(4) = value
            End Set
        End Property
        '' PHONE
        Public Property BIS56() As Svar
            Get
                ' BIS56 and PHONE address entry 5, columns 121 to 134.
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property PHONE() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        '' PHONE
        Public Property BIS57() As Svar
            Get
                ' BIS57 and PHONE_1 address entry 6, the second number at columns 135 to 148. It
                ' is a separate entry from PHONE.
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property PHONE_1() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        '' TWNCD
        Public Property BIS58() As Svar
            Get
                ' BIS58 and TWNCD share entry 7, 5 characters at columns 149 to 153.
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property TWNCD() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        '' FAX
        Public Property BIS59() As Svar
            Get
                ' BIS59 and FAX share entry 8, 14 characters at columns 154 to 167.
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property FAX() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        '' TYPBS
        Public Property BIS60() As Svar
            Get
                ' BIS60 and TYPBS share entry 9, columns 168 and 169.
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property TYPBS() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        '' CNTRY
        Public Property BIS61() As Svar
            Get
                ' BIS61 and CNTRY share entry 10, columns 170 to 172.
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        '' PRPCD
        Public Property BIS62() As Svar
            Get
                ' BIS62 and PRPCD share entry 11, the single character at column 173, which is the
                ' last field parsed.
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property PRPCD() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' Same blank-line build, so all twelve entries, the postal code included, start as runs of
        ''' '?'.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "9BIS"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                data = "          "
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
            ' init variables
            m_TypeElement = "9BIS"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' The length mismatch is reported but not enforced. Padding applies only when the
                ' line is short.
                MsgBox("Erreur dans new 9BIS (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' Starts chain from the widths: 91+19=110 for PROV, 110+2=112 for POSCD, 112+9=121 for
        ''' PHONE, 135+14=149 for TWNCD, up to 173+1=174. SvarPOSCD takes its width argument just as
        ''' Svar does.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	ADLN1	An 30                 First line
            m_lstChamp.Add(New Svar(Mid(data, 31, 30), 30))
            '02	ADLN2	An 30                 Second line
            m_lstChamp.Add(New Svar(Mid(data, 61, 30), 30))
            '03	CITY	An 19                 City
            m_lstChamp.Add(New Svar(Mid(data, 91, 19), 19))
            '04	PROV	An 2                  Region (2 digits)
            m_lstChamp.Add(New Svar(Mid(data, 110, 2), 2))
            '05	POSCD	SvarPOSCD         Postal code
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 112, 9), 9))
            '06	PHONE	An 14                 Telephone number
            m_lstChamp.Add(New Svar(Mid(data, 121, 14), 14))
            '07	PHONE	An 14                 Second Telephone number
            m_lstChamp.Add(New Svar(Mid(data, 135, 14), 14))
            '08	TWNCD	An 5                  INSEE Town Code
            m_lstChamp.Add(New Svar(Mid(data, 149, 5), 5))
            '09	FAX	An 14                 Fax number
            m_lstChamp.Add(New Svar(Mid(data, 154, 14), 14))
            '10	TYPBS	An 2                  Business type SEE ADRST.CSV
            m_lstChamp.Add(New Svar(Mid(data, 168, 2), 2))
            '11	CNTRY	An 3                  Country code SEE COUNT.CSV
            m_lstChamp.Add(New Svar(Mid(data, 170, 3), 3))
            '12	PRPCD	An 1                  Proposed definitive address SEE OUINON.CSV
            m_lstChamp.Add(New Svar(Mid(data, 173, 1), 1))
        End Sub
    End Class

#End Region

#Region "5BNG : Couverture_IBAN_BIC"
    Partial Class ld_5BNG
        Inherits LigneDownload

        '01	MPMIS	DT6                   Fin couverture du dossier
        Public Property BNG01() As DT6
            Get
                ' BNG01 returns entry 0, the DT6 from columns 31 to 36. No property here names
                ' entries 1 to 9, so those are reached by index on m_lstChamp.
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' Same blank-line build as the other records, so the DT6, N0, YN and DT8 entries are built
        ''' from '?' text.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' init variables
            m_TypeElement = "5BNG"
            m_Len = 240
            ' default auto fill feature
            If AutoFill Then
                Dim data As String
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' Padding to 240 covers the last field, a DT8 that ends at column 106.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            ' init variables
            m_TypeElement = "5BNG"
            m_Len = 240
            ' check len
            If Len(data) <> m_Len Then
                ' The message is the only effect of a wrong length. A short line is still padded
                ' with '?' and parsed.
                MsgBox("Erreur dans new 5BNG (data<>len)")
                ' set max len
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' set items
            SetData(data)
        End Sub

        ''' <summary>
        ''' Two coverage pairs come first, each a DT6 followed by a 4-wide N0 (31–36 with 37–40,
        ''' then 41–46 with 47–50). Then come text at 51–75, one-character fields at 76 and 77, text
        ''' at 78–97, a YN at 98, and INATE at 99–106. Entry order here fixes every index a caller
        ''' uses.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            '01	MPMIS	DT6                   Fin couverture du dossier
            m_lstChamp.Add(New DT6(Mid(data, 31, 6)))
            '02	MPMIS	N0 4                  quotité couverture du dossier
            m_lstChamp.Add(New N0(Mid(data, 37, 4), 4))

            '03	MPMIS	DT6                   Fin couverture du dossier
            m_lstChamp.Add(New DT6(Mid(data, 41, 6)))
            '04	MPMIS	N0 4                  quotité couverture du dossier
            m_lstChamp.Add(New N0(Mid(data, 47, 4), 4))

            '05	STRB1	An 25                 street
            m_lstChamp.Add(New Svar(Mid(data, 51, 25), 25))
            '06	bobufact	YN          bobufact
            m_lstChamp.Add(New YN(Mid(data, 76, 1)))
            '07	BISTA	An 1                  BISTA = 1 ajoute le compte IBAN non utilisé en facture
            m_lstChamp.Add(New Svar(Mid(data, 77, 1), 1))
            '08	CRIBN	An 20                 Provider on the relevant RIB, appear between YYYYY and 11 characters "FR"
            m_lstChamp.Add(New Svar(Mid(data, 78, 20), 20))
            '09	revaprof	YN          revaprof
            m_lstChamp.Add(New YN(Mid(data, 98, 1)))
            '10	INATE	DT8	 Date / time reference ( YYYYMMDD )
            m_lstChamp.Add(New DT8(Mid(data, 99, 8)))

        End Sub
    End Class
#End Region

End Class
