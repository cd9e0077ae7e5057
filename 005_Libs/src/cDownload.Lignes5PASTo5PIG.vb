' Turns fixed-width download lines of types 5PAS, 5PAY, 5PDS and 5PIG into typed field objects,
' with one nested class per line type deriving from LigneDownload. Each class's SetData cuts the
' text from column 31 onward with Mid into Svar, N0, N2, S2, DT4/DT6/DT8, NM, YN or SvarBLMCD
' objects. It appends them to the inherited m_lstChamp list in record order. The 5PAY, 5PDS and
' 5PIG constructors set m_TypeElement and m_Len first, then pass text to Entete, SousEntete and
' SetData, in that order. Each field is reached through two properties, a numbered code and a
' mnemonic, which read and replace the same list slot by position, so the Add order in SetData
' fixes every property's index.
Imports BelmeRen
Imports System.Windows.Forms.ListView
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports PdfSharp.Pdf
Imports PdfSharp
Imports System.Threading.Thread
Imports System.Web

Partial Public Class cDownload
#Region "Génération des lignes de downloads"
#Region "5PAS"
    Partial Public Class ld_5PAS
        Inherits LigneDownload

#Region "New et SetData spécifique"
        ''' <summary>
        ''' Appends seven fields read at 1-based columns with Mid, each start being the previous
        ''' start plus its width. For example, CNTNO at 31 for 10 characters ends at 40, so ACMON
        ''' begins at 41, and MPAY at 74 for 2 ends at 75. It only adds and never clears, so it must
        ''' run once on an empty m_lstChamp for the properties below, which use indices 0 to 6, to
        ''' find the right objects.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 10), 10))                    'Contract Number						CNTNO	5PAS01	
            ' DT4 takes no width argument, unlike Svar, N0 and S2; the 4 here is only the length
            ' given to Mid.
            m_lstChamp.Add(New DT4(Mid(data, 41, 4)))                          'Accounting Month					    ACMON	DT4	5PAS02	
            m_lstChamp.Add(New N0(Mid(data, 45, 4), 4))                        'Item Number						        ITEM	N0	5PAS03	
            ' Two 12-character S2 amounts follow each other: columns 49–60 here and 61–72 on the
            ' next line.
            m_lstChamp.Add(New S2(Mid(data, 49, 12), 12))                      'Gross Amount						        GRAMT	S2	5PAS04	
            m_lstChamp.Add(New S2(Mid(data, 61, 12), 12))                      'Commission Amount 					    COMAT	S2	5PAS05	
            ' Slot 5 holds a SvarBLMCD rather than a plain Svar; PAS06 and BLMCD cast to that
            ' type, so storing any other type there makes their getters throw.
            m_lstChamp.Add(New SvarBLMCD(Mid(data, 73, 1), 1))                 'Batch/Manual/Conrol Indicator		BLMCD	SVAR-Blmcd	5PAS06	
            m_lstChamp.Add(New Svar(Mid(data, 74, 2), 2))                      'Maintenance Program Name			    MPAY	SVAR	5PAS07	

        End Sub
#End Region

#Region "Champs spécifiques"
        'Déclaration des champs spécifiques dans le bon ordre .(Données dans la ligne)
#Region "Specifiques"
        '5PAS01 Noter que le nom peut être différent (AliasPour)
        Property PAS01 As Svar 'Svar 10
            Get
                ' DirectCast does not convert: if an object of another type has been stored in
                ' slot 0, this getter throws InvalidCastException.
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                ' The setter replaces the list element instead of changing its content, so a
                ' reference taken earlier from the getter still points to the old object.
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' CNTNO is a second name for slot 0, so reads and writes through PAS01 and CNTNO always
        ''' reach the same object.
        ''' </summary>
        Property CNTNO As Svar 'Svar 10
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '5PAS02	
        Property PAS02 As DT4
            Get
                Return DirectCast(m_lstChamp(1), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' ACMON and PAS02 share slot 1, the DT4 built from columns 41–44.
        ''' </summary>
        Property ACMON As DT4
            Get
                Return DirectCast(m_lstChamp(1), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(1) = value
            End Set
        End Property
        '5PAS03	
        Property PAS03 As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' ITEM and PAS03 share slot 2, the N0 of width 4 read from columns 45–48.
        ''' </summary>
        Property ITEM As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        '5PAS04	
        Property PAS04 As S2
            Get
                Return DirectCast(m_lstChamp(3), S2)
            End Get
            Set(value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' GRAMT and PAS04 share slot 3, the S2 read from columns 49–60.
        ''' </summary>
        Property GRAMT As S2
            Get
                Return DirectCast(m_lstChamp(3), S2)
            End Get
            Set(value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        '5PAS05	
        Property PAS05 As S2
            Get
                Return DirectCast(m_lstChamp(4), S2)
            End Get
            Set(value As S2)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' COMAT and PAS05 share slot 4, the S2 read from columns 61–72.
        ''' </summary>
        Property COMAT As S2
            Get
                Return DirectCast(m_lstChamp(4), S2)
            End Get
            Set(value As S2)
                m_lstChamp(4) = value
            End Set
        End Property
        '5PAS06	
        Property PAS06 As SvarBLMCD
            Get
                Return DirectCast(m_lstChamp(5), SvarBLMCD)
            End Get
            Set(value As SvarBLMCD)
                m_lstChamp(5) = value
            End Set
        End Property
        Property BLMCD As SvarBLMCD
            Get
                Return DirectCast(m_lstChamp(5), SvarBLMCD)
            End Get
            Set(value As SvarBLMCD)
                m_lstChamp(5) = value
            End Set
        End Property
        '5PAS07	
        Property PAS07 As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' MPAY and PAS07 share slot 6, the last field, read from columns 74–75.
        ''' </summary>
        Property MPAY As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
#End Region
#End Region

    End Class
#End Region

#Region "5PAY"
    ''' <summary>
    ''' Holds a 5PAY line, whose 26 fields cover columns 31 to 239 of a 240-character record and sit
    ''' at m_lstChamp indices 0 to 25 in the order SetData adds them.
    ''' </summary>
    Public Class ld_5PAY
        Inherits LigneDownload

#Region "New et SetData spécifique"
        ''' <summary>
        ''' Starts and widths must chain exactly. PAY11 takes 16 characters from 77 to 92, so PAY12
        ''' starts at 93, and PAY14 takes 60 from 98 to 157, so PAY15 starts at 158. Inserting or
        ''' widening a field means shifting every later start and every later property index.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))                      'Payee Type						        PAY01	SVAR	5PAY01	
            m_lstChamp.Add(New N0(Mid(data, 33, 2), 2))                        'Deposit Day Due					    PAY02	N0	5PAY02	
            m_lstChamp.Add(New S2(Mid(data, 35, 12), 12))                      'Deposit Percentage/Amt			    PAY03	S2	5PAY03	
            m_lstChamp.Add(New N0(Mid(data, 47, 3), 3))                        'Day To Pay						        PAY04	N0	5PAY04	
            m_lstChamp.Add(New N0(Mid(data, 50, 2), 2))                        'Number Of Payments				    PAY05	N0	5PAY05	
            m_lstChamp.Add(New N0(Mid(data, 52, 2), 2))                        'Number Of Months				      PAY06	N0	5PAY06	
            m_lstChamp.Add(New Svar(Mid(data, 54, 5), 5))                      'Deposit Code						        PAY07	SVAR	5PAY07	
            ' The N2 at index 7 reads 4 characters, columns 59–62.
            m_lstChamp.Add(New N2(Mid(data, 59, 4), 4))                        'Integer Percentage				      PAY08	N2	5PAY08	
            m_lstChamp.Add(New S2(Mid(data, 63, 12), 12))                      'Dollar Amount					          PAY09	S2	5PAY09	
            m_lstChamp.Add(New Svar(Mid(data, 75, 2), 2))                      'Maintenance Program Name				PAY10	SVAR	5PAY10	
            ' A 16-wide N0 at columns 77–92, the widest numeric field in this record.
            m_lstChamp.Add(New N0(Mid(data, 77, 16), 16))                      'Payment Date					          PAY11	N0	5PAY11	
            m_lstChamp.Add(New DT4(Mid(data, 93, 4)))                          'Credit Date						          PAY12	DT4	5PAY12	
            m_lstChamp.Add(New Svar(Mid(data, 97, 1), 1))                      'Difference/Credit Indicator			PAY13	SVAR	5PAY13	
            ' NM receives only the text; its 60-character extent comes solely from the Mid length,
            ' columns 98–157.
            m_lstChamp.Add(New NM(Mid(data, 98, 60)))                          'Payee Name						          PAY14	NM	5PAY14	
            m_lstChamp.Add(New Svar(Mid(data, 158, 8), 8))                     'Deposit Number					        PAY15	SVAR	5PAY15	
            ' DT8 fields take 8 characters each: here 166–173, then 186–193 and 206–213 below.
            m_lstChamp.Add(New DT8(Mid(data, 166, 8)))                         'Deposit Received Date				    PAY16	DT8	5PAY16	
            m_lstChamp.Add(New S2(Mid(data, 174, 12), 12))                     'Actual Gross Deposit Amt				  PAY17	S2	5PAY17	
            m_lstChamp.Add(New DT8(Mid(data, 186, 8)))                         'Payment Date					          PAY18	DT8	5PAY18	
            m_lstChamp.Add(New S2(Mid(data, 194, 12), 12))                     'Actual Gross Payment Amt				PAY19	S2	5PAY19	
            m_lstChamp.Add(New DT8(Mid(data, 206, 8)))                         'Credit Date					          PAY20	DT8	5PAY20	
            ' Unlike the 12-wide S2 amounts around it, this one is 7 wide: columns 214–220.
            m_lstChamp.Add(New S2(Mid(data, 214, 7), 7))                       'Actual Gross Fee Amt					  PAY21	S2	5PAY21	
            m_lstChamp.Add(New Svar(Mid(data, 221, 2), 2))                     'Credit Reason Code				      PAY22	SVAR	5PAY22	
            m_lstChamp.Add(New Svar(Mid(data, 223, 2), 2))                     'Maintenance Program Name				PAY23	SVAR	5PAY23	
            m_lstChamp.Add(New Svar(Mid(data, 225, 2), 2))                     'Eligibility Program Result Code		PAY24	SVAR	5PAY24	
            m_lstChamp.Add(New S2(Mid(data, 227, 12), 12))                     'Total Effective Rate Amount				PAY25	S2	5PAY25	
            ' Final field at column 239; column 240, which lies within m_Len, is not read by
            ' SetData.
            m_lstChamp.Add(New YN(Mid(data, 239, 1)))                          'Has Deposit						          PAY26	YN	5PAY26	

        End Sub
        ''' <summary>
        ''' With the default AutoFill = False only the type and length are set and nothing is
        ''' parsed, so SetData must be called before the field properties are used.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' m_TypeElement and m_Len are set before anything else because the AutoFill padding
            ' below depends on m_Len.
            m_TypeElement = "5PAY"
            m_Len = 240
            If AutoFill Then
                ' Entete receives these ten spaces, SousEntete the 30-space version, and SetData
                ' the 240-character version whose columns 31–240 are '?'. As a result, PAY01
                ' becomes "??" and PAY14 becomes 60 question marks.
                Dim ligne As String = "          "
                Entete.SetData(ligne)
                ligne = ligne.PadRight(30, " "c)
                SousEntete.SetData(ligne)
                ' Padding to m_Len keeps every Mid call inside the string, so each field object
                ' gets text of exactly its declared width.
                ligne = ligne.PadRight(m_Len, "?"c)
                SetData(ligne)

                ' Assigned after Entete.SetData, so whatever that call took from the blank text is
                ' replaced by the line's own ElementType and ElementLen.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' Parses a received line; the same whole string is passed to Entete, SousEntete and
        ''' SetData in turn.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5PAY"
            m_Len = 240
            ' A wrong length shows a blocking MsgBox. Because the second If follows a colon on the
            ' same single-line If, padding happens only inside that branch. A 200-character line
            ' gets 40 '?' appended to reach 240. A longer line is kept as it is, and SetData never
            ' reads past column 239.
            If Len(data) <> m_Len Then MsgBox("Erreur dans new 5PAY (data<>len)") : If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
#End Region

#Region "Champs spécifiques"
        'Déclaration des champs spécifiques dans le bon ordre .(Données dans la ligne)
#Region "Specifiques"
        '5PAY01 Noter que le nom peut être différent (AliasPour)
        Property PAY01 As Svar 'Svar 2  
            Get
                ' DirectCast throws if slot 0 holds anything other than a Svar, for example after
                ' a mistaken assignment through another property.
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' PAYCD is the mnemonic alias of PAY01: slot 0, columns 31–32.
        ''' </summary>
        Property PAYCD As Svar 'Svar 2  
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '5PAY02 	
        Property PAY02 As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' DAYDU and PAY02 share slot 1, the N0 from columns 33–34.
        ''' </summary>
        Property DAYDU As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        '5PAY03 	
        Property PAY03 As S2
            Get
                Return DirectCast(m_lstChamp(2), S2)
            End Get
            Set(value As S2)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' DEPOS and PAY03 share slot 2, the 12-character S2 at columns 35–46.
        ''' </summary>
        Property DEPOS As S2
            Get
                Return DirectCast(m_lstChamp(2), S2)
            End Get
            Set(value As S2)
                m_lstChamp(2) = value
            End Set
        End Property
        '5PAY04 	
        Property PAY04 As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' DNPCT and PAY04 share slot 3, the three-digit N0 at columns 47–49.
        ''' </summary>
        Property DNPCT As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        '5PAY05 	
        Property PAY05 As N0
            Get
                Return DirectCast(m_lstChamp(4), N0)
            End Get
            Set(value As N0)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' NOPMT and PAY05 share slot 4, columns 50–51; NOMOS below uses slot 5, columns 52–53.
        ''' </summary>
        Property NOPMT As N0
            Get
                Return DirectCast(m_lstChamp(4), N0)
            End Get
            Set(value As N0)
                m_lstChamp(4) = value
            End Set
        End Property
        '5PAY06 	
        Property PAY06 As N0
            Get
                Return DirectCast(m_lstChamp(5), N0)
            End Get
            Set(value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        Property NOMOS As N0
            Get
                Return DirectCast(m_lstChamp(5), N0)
            End Get
            Set(value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        '5PAY07 	
        Property PAY07 As Svar 'Svar 5 
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL reads slot 6, columns 54–58; ZZDEL_1 further down is a different slot, 12.
        ''' </summary>
        Property ZZDEL As Svar 'Svar 5 
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        '5PAY08 	
        Property PAY08 As N2
            Get
                Return DirectCast(m_lstChamp(7), N2)
            End Get
            Set(value As N2)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' INPCT and PAY08 share slot 7, the N2 from columns 59–62.
        ''' </summary>
        Property INPCT As N2
            Get
                Return DirectCast(m_lstChamp(7), N2)
            End Get
            Set(value As N2)
                m_lstChamp(7) = value
            End Set
        End Property
        '5PAY09 	
        Property PAY09 As S2
            Get
                Return DirectCast(m_lstChamp(8), S2)
            End Get
            Set(value As S2)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' DEPCA and PAY09 share slot 8, the S2 from columns 63–74.
        ''' </summary>
        Property DEPCA As S2
            Get
                Return DirectCast(m_lstChamp(8), S2)
            End Get
            Set(value As S2)
                m_lstChamp(8) = value
            End Set
        End Property
        '5PAY10 	
        Property PAY10 As Svar 'Svar 2
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' MPAY here is slot 9, columns 75–76; MPAY_1 later is slot 22, a separate two-character
        ''' field at 223–224.
        ''' </summary>
        Property MPAY As Svar 'Svar 2
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        '5PAY11 	
        Property PAY11 As N0
            Get
                Return DirectCast(m_lstChamp(10), N0)
            End Get
            Set(value As N0)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' CRCD and PAY11 share slot 10, the 16-digit N0 at columns 77–92.
        ''' </summary>
        Property CRCD As N0
            Get
                Return DirectCast(m_lstChamp(10), N0)
            End Get
            Set(value As N0)
                m_lstChamp(10) = value
            End Set
        End Property
        '5PAY12 	
        Property PAY12 As DT4
            Get
                Return DirectCast(m_lstChamp(11), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' CRDT and PAY12 share slot 11, the DT4 at columns 93–96.
        ''' </summary>
        Property CRDT As DT4
            Get
                Return DirectCast(m_lstChamp(11), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(11) = value
            End Set
        End Property
        '5PAY13 	
        Property PAY13 As Svar
            Get
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_1 and PAY13 share slot 12, the single character at column 97.
        ''' </summary>
        Property ZZDEL_1 As Svar
            Get
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        '5PAY14 	
        Property PAY14 As NM
            Get
                Return DirectCast(m_lstChamp(13), NM)
            End Get
            Set(value As NM)
                m_lstChamp(13) = value
            End Set
        End Property
        ''' <summary>
        ''' INAME and PAY14 share slot 13, the 60-character NM at columns 98–157.
        ''' </summary>
        Property INAME As NM
            Get
                Return DirectCast(m_lstChamp(13), NM)
            End Get
            Set(value As NM)
                m_lstChamp(13) = value
            End Set
        End Property
        '5PAY15 	
        Property PAY15 As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' DEPNO and PAY15 share slot 14, the 8-character Svar at columns 158–165.
        ''' </summary>
        Property DEPNO As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        '5PAY16 	
        Property PAY16 As DT8
            Get
                Return DirectCast(m_lstChamp(15), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' DEPDT and PAY16 share slot 15, the DT8 at columns 166–173.
        ''' </summary>
        Property DEPDT As DT8
            Get
                Return DirectCast(m_lstChamp(15), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(15) = value
            End Set
        End Property
        '5PAY17 	
        Property PAY17 As S2
            Get
                Return DirectCast(m_lstChamp(16), S2)
            End Get
            Set(value As S2)
                m_lstChamp(16) = value
            End Set
        End Property
        ''' <summary>
        ''' WAMT1 and PAY17 share slot 16, the S2 at columns 174–185.
        ''' </summary>
        Property WAMT1 As S2
            Get
                Return DirectCast(m_lstChamp(16), S2)
            End Get
            Set(value As S2)
                m_lstChamp(16) = value
            End Set
        End Property
        '5PAY18 	
        Property PAY18 As DT8
            Get
                Return DirectCast(m_lstChamp(17), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' DATE1 and PAY18 share slot 17, the DT8 at columns 186–193.
        ''' </summary>
        Property DATE1 As DT8
            Get
                Return DirectCast(m_lstChamp(17), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(17) = value
            End Set
        End Property
        '5PAY19 	
        Property PAY19 As S2
            Get
                Return DirectCast(m_lstChamp(18), S2)
            End Get
            Set(value As S2)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' WAMT2 and PAY19 share slot 18, the S2 at columns 194–205.
        ''' </summary>
        Property WAMT2 As S2
            Get
                Return DirectCast(m_lstChamp(18), S2)
            End Get
            Set(value As S2)
                m_lstChamp(18) = value
            End Set
        End Property
        '5PAY20 	
        Property PAY20 As DT8
            Get
                Return DirectCast(m_lstChamp(19), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' DATE2 and PAY20 share slot 19, the DT8 at columns 206–213.
        ''' </summary>
        Property DATE2 As DT8
            Get
                Return DirectCast(m_lstChamp(19), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(19) = value
            End Set
        End Property
        '5PAY21 	
        Property PAY21 As S2
            Get
                Return DirectCast(m_lstChamp(20), S2)
            End Get
            Set(value As S2)
                m_lstChamp(20) = value
            End Set
        End Property
        ''' <summary>
        ''' INFEE and PAY21 share slot 20, the 7-wide S2 at columns 214–220.
        ''' </summary>
        Property INFEE As S2
            Get
                Return DirectCast(m_lstChamp(20), S2)
            End Get
            Set(value As S2)
                m_lstChamp(20) = value
            End Set
        End Property
        '5PAY22 	
        Property PAY22 As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(21), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property
        ''' <summary>
        ''' CRCRC and PAY22 share slot 21, columns 221–222.
        ''' </summary>
        Property CRCRC As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(21), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property
        '5PAY23 	
        Property PAY23 As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(22), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        ''' <summary>
        ''' MPAY_1 and PAY23 share slot 22, columns 223–224, distinct from MPAY at slot 9.
        ''' </summary>
        Property MPAY_1 As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(22), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        '5PAY24 	
        Property PAY24 As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(23), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property
        ''' <summary>
        ''' EPTCD and PAY24 share slot 23, columns 225–226.
        ''' </summary>
        Property EPTCD As Svar 'Svar 2	
            Get
                Return DirectCast(m_lstChamp(23), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property
        '5PAY25 	
        Property PAY25 As S2
            Get
                Return DirectCast(m_lstChamp(24), S2)
            End Get
            Set(value As S2)
                m_lstChamp(24) = value
            End Set
        End Property
        ''' <summary>
        ''' TEAMT and PAY25 share slot 24, the S2 at columns 227–238.
        ''' </summary>
        Property TEAMT As S2
            Get
                Return DirectCast(m_lstChamp(24), S2)
            End Get
            Set(value As S2)
                m_lstChamp(24) = value
            End Set
        End Property
        '5PAY26 	
        Property PAY26 As YN
            Get
                Return DirectCast(m_lstChamp(25), YN)
            End Get
            Set(value As YN)
                m_lstChamp(25) = value
            End Set
        End Property
        ''' <summary>
        ''' DPIND and PAY26 share slot 25, the YN built from the single character at column 239, the
        ''' last one SetData reads.
        ''' </summary>
        Property DPIND As YN
            Get
                Return DirectCast(m_lstChamp(25), YN)
            End Get
            Set(value As YN)
                m_lstChamp(25) = value
            End Set
        End Property

#End Region
#End Region

    End Class
#End Region

#Region "5PDS"
    ''' <summary>
    ''' Holds a 5PDS line: seven fields over columns 31–75 of a 240-character record, stored at
    ''' m_lstChamp indices 0 to 6.
    ''' </summary>
    Public Class ld_5PDS
        Inherits LigneDownload

#Region "New et SetData spécifique"
        ''' <summary>
        ''' The column layout matches ld_5PAS field for field: 31–40, 41–44, 45–48, two 12-wide S2
        ''' at 49–60 and 61–72, one character at 73, and 74–75. Like the others, it appends to
        ''' m_lstChamp and must run once on an empty list.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 10), 10))                    'Contract Number						CNTNO	5PDS01	
            m_lstChamp.Add(New DT4(Mid(data, 41, 4)))                          'Accounting Month					    ACMON	DT4	5PDS02	
            m_lstChamp.Add(New N0(Mid(data, 45, 4), 4))                        'Item Number						        ITEM	N0	5PDS03	
            m_lstChamp.Add(New S2(Mid(data, 49, 12), 12))                      'Distribution Amount					  DSAMT	S2	5PDS04	
            m_lstChamp.Add(New S2(Mid(data, 61, 12), 12))                      'Commission Deposit Amount			CDSAM	S2	5PDS05	
            ' Slot 5 again holds a SvarBLMCD, which PDS06 and BLMCD cast to.
            m_lstChamp.Add(New SvarBLMCD(Mid(data, 73, 1), 1))                 'Batch/Manual/Conrol Indicator	  BLMCD	SVAR-Blmcd	5PDS06	
            m_lstChamp.Add(New Svar(Mid(data, 74, 2), 2))                      'Maintenance Program Name			  MPAY	SVAR	5PDS07	

        End Sub
        ''' <summary>
        ''' Same construction as ld_5PAY: without AutoFill nothing is parsed; with it, every field
        ''' from column 31 is filled with '?', e.g. CNTNO becomes ten question marks.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PDS"
            m_Len = 240
            If AutoFill Then
                ' The same text grows in three steps, 10 spaces, then 30 spaces, then 240
                ' characters, each step feeding the next parser.
                Dim ligne As String = "          "
                Entete.SetData(ligne)
                ligne = ligne.PadRight(30, " "c)
                SousEntete.SetData(ligne)
                ligne = ligne.PadRight(m_Len, "?"c)
                SetData(ligne)

                ' Overrides, after Entete.SetData, whatever the header took from the blank text.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' The same whole string goes to Entete, SousEntete and SetData in that order.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5PDS"
            m_Len = 240
            ' Only a wrong length triggers the message; short text is then padded with '?' to 240
            ' and long text is left as it is. SetData reads only up to column 75 here.
            If Len(data) <> m_Len Then MsgBox("Erreur dans new 5PDS (data<>len)") : If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
#End Region

#Region "Champs spécifiques"
        'Déclaration des champs spécifiques dans le bon ordre .(Données dans la ligne)
#Region "Specifiques"
        '5PDS01 Noter que le nom peut être différent (AliasPour)
        Property PDS01 As Svar 'Svar 10
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' CNTNO is the mnemonic alias of PDS01: slot 0, columns 31–40.
        ''' </summary>
        Property CNTNO As Svar 'Svar 10
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '5PDS02	
        Property PDS02 As DT4
            Get
                Return DirectCast(m_lstChamp(1), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' ACMON and PDS02 share slot 1, the DT4 at columns 41–44.
        ''' </summary>
        Property ACMON As DT4
            Get
                Return DirectCast(m_lstChamp(1), DT4)
            End Get
            Set(value As DT4)
                m_lstChamp(1) = value
            End Set
        End Property
        '5PDS03	
        Property PDS03 As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' ITEM and PDS03 share slot 2, the four-digit N0 at columns 45–48.
        ''' </summary>
        Property ITEM As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        '5PDS04	
        Property PDS04 As S2
            Get
                Return DirectCast(m_lstChamp(3), S2)
            End Get
            Set(value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' DSAMT and PDS04 share slot 3, the S2 at columns 49–60.
        ''' </summary>
        Property DSAMT As S2
            Get
                Return DirectCast(m_lstChamp(3), S2)
            End Get
            Set(value As S2)
                m_lstChamp(3) = value
            End Set
        End Property
        '5PDS05	
        Property PDS05 As S2
            Get
                Return DirectCast(m_lstChamp(4), S2)
            End Get
            Set(value As S2)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' CDSAM and PDS05 share slot 4, the S2 at columns 61–72.
        ''' </summary>
        Property CDSAM As S2
            Get
                Return DirectCast(m_lstChamp(4), S2)
            End Get
            Set(value As S2)
                m_lstChamp(4) = value
            End Set
        End Property
        '5PDS06	
        Property PDS06 As SvarBLMCD
            Get
                Return DirectCast(m_lstChamp(5), SvarBLMCD)
            End Get
            Set(value As SvarBLMCD)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' BLMCD and PDS06 share slot 5, the one-character SvarBLMCD at column 73.
        ''' </summary>
        Property BLMCD As SvarBLMCD
            Get
                Return DirectCast(m_lstChamp(5), SvarBLMCD)
            End Get
            Set(value As SvarBLMCD)
                m_lstChamp(5) = value
            End Set
        End Property
        '5PDS07	
        Property PDS07 As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' MPAY and PDS07 share slot 6, columns 74–75.
        ''' </summary>
        Property MPAY As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
#End Region
#End Region

    End Class
#End Region

#Region "5PIG"
    ''' <summary>
    ''' Holds a 5PIG line: seven fields over columns 31–70 of a 240-character record, stored at
    ''' m_lstChamp indices 0 to 6.
    ''' </summary>
    Public Class ld_5PIG
        Inherits LigneDownload

#Region "New et SetData spécifique"
        ''' <summary>
        ''' Chains starts and widths from column 31. The 5-wide code ends at 35, the 4-wide code
        ''' runs 36–39, the S2 runs 40–51, the 3-wide code 52–54 and the 6-wide member number 55–60.
        ''' These are followed by the DT6 at 61–66 and the 4-wide indicator at 67–70.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 5), 5))                      'Level On Benefit Coverage			PIG01	SVAR	5PIG01	
            m_lstChamp.Add(New Svar(Mid(data, 36, 4), 4))                      'Sub-Component Codes				    PIG02	SVAR	5PIG02	
            m_lstChamp.Add(New S2(Mid(data, 40, 12), 12))                      'Face Premium						        PIG03	S2	5PIG03	
            m_lstChamp.Add(New Svar(Mid(data, 52, 3), 3))                      'Premium Change A/C Disp Code	    PIG04	SVAR	5PIG04	
            m_lstChamp.Add(New Svar(Mid(data, 55, 6), 6))                      'Certificate Member Number		      PIG05	SVAR	5PIG05	
            ' DT6, like DT4 and DT8, takes no width argument; the 6 is only the Mid length.
            m_lstChamp.Add(New DT6(Mid(data, 61, 6)))                          'Effective Date					          PIG06	DT6	5PIG06	
            m_lstChamp.Add(New Svar(Mid(data, 67, 4), 4))                      'Course Of Payment Indicator		  PIG07	SVAR	5PIG07	

        End Sub
        ''' <summary>
        ''' Same construction as the other line types; with AutoFill the fields from column 31 are
        ''' all '?', e.g. EFFDT is built from six question marks.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5PIG"
            m_Len = 240
            If AutoFill Then
                ' Ten spaces for Entete, 30 for SousEntete, then '?' padding up to m_Len for
                ' SetData.
                Dim ligne As String = "          "
                Entete.SetData(ligne)
                ligne = ligne.PadRight(30, " "c)
                SousEntete.SetData(ligne)
                ligne = ligne.PadRight(m_Len, "?"c)
                SetData(ligne)

                ' Set last, so they replace anything Entete.SetData derived from the blank text.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub
        ''' <summary>
        ''' The same whole string goes to Entete, SousEntete and SetData in that order.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5PIG"
            m_Len = 240
            ' The message appears for any length other than 240, but padding only for shorter
            ' text; SetData reads no further than column 70.
            If Len(data) <> m_Len Then MsgBox("Erreur dans new 5PIG (data<>len)") : If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
#End Region

#Region "Champs spécifiques"
        'Déclaration des champs spécifiques dans le bon ordre .(Données dans la ligne)
#Region "Specifiques"
        '5PIG01 Noter que le nom peut être différent (AliasPour)
        Property PIG01 As Svar 'Svar 5
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' LOBCD is the mnemonic alias of PIG01: slot 0, columns 31–35.
        ''' </summary>
        Property LOBCD As Svar 'Svar 5
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        '5PIG02	
        Property PIG02 As Svar 'Svar 4
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' LOBSC and PIG02 share slot 1, columns 36–39.
        ''' </summary>
        Property LOBSC As Svar 'Svar 4
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        '5PIG03	
        Property PIG03 As S2
            Get
                Return DirectCast(m_lstChamp(2), S2)
            End Get
            Set(value As S2)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' FPREM and PIG03 share slot 2, the S2 at columns 40–51.
        ''' </summary>
        Property FPREM As S2
            Get
                Return DirectCast(m_lstChamp(2), S2)
            End Get
            Set(value As S2)
                m_lstChamp(2) = value
            End Set
        End Property
        '5PIG04	
        Property PIG04 As Svar 'Svar 3
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' PMACD and PIG04 share slot 3, columns 52–54.
        ''' </summary>
        Property PMACD As Svar 'Svar 3
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        '5PIG05	
        Property PIG05 As Svar 'Svar 6
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' COCD and PIG05 share slot 4, columns 55–60.
        ''' </summary>
        Property COCD As Svar 'Svar 6
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        '5PIG06	
        Property PIG06 As DT6
            Get
                Return DirectCast(m_lstChamp(5), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' EFFDT and PIG06 share slot 5, the DT6 at columns 61–66; DirectCast throws if another
        ''' date type is stored there.
        ''' </summary>
        Property EFFDT As DT6
            Get
                Return DirectCast(m_lstChamp(5), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(5) = value
            End Set
        End Property
        '5PIG07	
        Property PIG07 As Svar 'Svar 4
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' COPRD and PIG07 share slot 6, the last field, columns 67–70.
        ''' </summary>
        Property COPRD As Svar 'Svar 4
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
#End Region
#End Region

    End Class
#End Region

#End Region

End Class
