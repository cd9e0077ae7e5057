Partial Public Class cDownload
    Implements IDisposable



    ''' <summary>
    ''' Ligne EFT pour download  (Accounting)
    ''' </summary>
    ''' <remarks>Default len=240</remarks>
    Public Class ld_5EFT
        Inherits LigneDownload

        ''' <summary>
        ''' AutoFill builds a blank 240-character record, so a new line can be filled field by field
        ''' and written without any source text. Without AutoFill, no header, sub-header or fields
        ''' are loaded here.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' m_TypeElement and m_Len must be set before the AutoFill block, because PadRight and
            ' the header values below depend on them.
            m_TypeElement = "5EFT"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                ' Ten spaces are enough for Entete. The same variable is then extended, so the
                ' header, sub-header and fields all come from one growing string.
                s = "          "
                Entete.SetData(s)
                ' This extends the ten spaces to 30. Positions 1-30 are blank, and they are what
                ' SousEntete receives.
                s = s.PadRight(30, " ")
                SousEntete.SetData(s)
                ' This fills positions 31-240 with '?', for example 30 spaces plus 210 '?' gives
                ' 240 characters. Every field slice in SetData therefore gets a full-width string
                ' of '?' rather than an empty one.
                s = s.PadRight(m_Len, "?")
                SetData(s)

                ' This runs after Entete.SetData and SetData, so the type and length written here
                ' replace the blank header text, not the other way round.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses one downloaded record. data must not be Nothing: Len returns 0 for it, and
        ''' PadRight then has no string to be called on.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5EFT"
            m_Len = 240
            ' Any length other than m_Len gets the warning, but only short input is changed.
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so construction waits until the user closes the box. It is only
                ' a warning: the record is still built from the given text.
                MsgBox("Erreur dans new 5EFT (data<>len)")
                ' Short input is padded with '?' up to 240, for example 200 characters plus 40
                ' '?'. Longer input is not cut. SetData reads fixed positions with Mid, so
                ' characters past the last field are not parsed into any field.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            ' The same full string goes to the header, the sub-header and the fields. Each part is
            ' loaded before the fields, in that order.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends one field object per column to m_lstChamp. The order of the Add calls fixes the
        ''' index each property uses, so the properties assume these are the first five entries of
        ''' the list. A second call appends five more and leaves the first five in place.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' data -> od 31 do 240
            m_lstChamp.Add(New N0(Mid(data, 31, 5), 5)) '035 -> 31 + 5 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 36, 3), 3)) '038 -> 36 + 3 - 1(def Taille - 1)
            ' 39 + 12 - 1 = 50. Each start must equal the previous end plus one, or a column is
            ' skipped or read twice.
            m_lstChamp.Add(New Svar(Mid(data, 39, 12), 12)) '050 -> 39 + 12 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 51, 40), 40)) '090 -> 51 + 40 - 1(def Taille - 1)
            ' The last field ends at 96. Positions 97-240 are kept in the input string but are not
            ' mapped to any field.
            m_lstChamp.Add(New Svar(Mid(data, 91, 6), 6)) '096 -> 91 + 6 - 1(def Taille - 1)

            ' "035 EFT01  N05             005   "
            ' "038 EFT02  N03             003   "
            ' "050 EFT03  SVAR            012   "
            ' "090 EFT04  SVAR            040   "
            ' "096 EFT05  SVAR            006   "

        End Sub


        ''' <summary> 031-035: N05             005:Reporting number (integer) </summary>
        ''' <remarks></remarks>
        Property EFT01() As N0
            Get
                ' EFT01 and RTNNO both use index 0. They are two names for one field, so a set
                ' through either name is seen through the other.
                Return DirectCast(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                ' The setter replaces the whole object in the shared slot. A value set through
                ' EFT01 is therefore what RTNNO returns.
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 031-035: N05             005:Reporting number (integer) </summary>
        ''' <remarks></remarks>
        Property RTNNO() As N0
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 036-038: N03             003:Instance number (integer) </summary>
        ''' <remarks></remarks>
        Property EFT02() As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 036-038: N03             003:Instance number (integer) </summary>
        ''' <remarks></remarks>
        Property INSNO() As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 039-050: SVAR            012:Missing value of extra field (character) </summary>
        ''' <remarks></remarks>
        Property EFT03() As Svar
            Get
                ' EFT03 and ACCT share index 2. The list is typed as fields in general, so
                ' DirectCast throws if a different field type was put in this slot.
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 039-050: SVAR            012:Missing value of extra field (character) </summary>
        ''' <remarks></remarks>
        Property ACCT() As Svar
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 051-090: SVAR            040:Missing value of extra field (character) </summary>
        ''' <remarks></remarks>
        Property EFT04() As Svar
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 051-090: SVAR            040:Missing value of extra field (character) </summary>
        ''' <remarks></remarks>
        Property ACTNM() As Svar
            Get
                Return DirectCast(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 091-096: SVAR            006:Short account title (character) </summary>
        ''' <remarks></remarks>
        Property EFT05() As Svar
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary> 091-096: SVAR            006:Short account title (character) </summary>
        ''' <remarks></remarks>
        Property ACCTS() As Svar
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Ligne FOR pour download  (FormsContact)
    ''' </summary>
    ''' <remarks>Default len=240</remarks>
    Public Class ld_5FOR
        Inherits LigneDownload

        ''' <summary>
        ''' Same blank-record scheme as ld_5EFT: blank positions 1-30, then '?' up to 240 for the
        ''' field area.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' These must come before the AutoFill block, because m_Len sets the padded width.
            m_TypeElement = "5FOR"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                s = "          "
                Entete.SetData(s)
                s = s.PadRight(30, " ")
                SousEntete.SetData(s)
                ' The result is 30 spaces plus 210 '?', so the FOR04 date slice at 94-99 also
                ' starts as '?'.
                s = s.PadRight(m_Len, "?")
                SetData(s)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "5FOR"
            m_Len = 240
            ' Same rule as ld_5EFT: any length other than 240 warns, short text is padded with
            ' '?', and long text is kept whole.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5FOR (data<>len)")
                ' Only the shortfall is padded, for example 179 characters plus 61 '?'.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Five fields are appended in column order. Their order sets the indexes 0-4 that the FOR
        ''' and named properties read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' data -> od 31 to 240

            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3)) '033  -> 31 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 34, 10), 10)) '043 -> 34 + 10 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 44, 50), 50)) '093 -> 44 + 50 - 1(def Taille - 1)
            ' Unlike N0 and Svar, DT6 is given no width, only a 6-character slice. The slice width
            ' here must stay 6 to match the column 94-99.
            m_lstChamp.Add(New DT6(Mid(data, 94, 6))) '099  -> 94 + 6 - 1(def Taille - 1)
            ' The last field ends at 179, so positions 180-240 are not mapped to any field.
            m_lstChamp.Add(New Svar(Mid(data, 100, 80), 80)) '179 -> 100 + 80 - 1(def Taille - 1)

            ' "033 FOR01  N03             003   "
            ' "043 FOR02  SVAR            010   "
            ' "093 FOR03  SVAR            050   "
            ' "099 FOR04  DT6             006   "
            ' "179 FOR05  SVAR            080   "

        End Sub


        ''' <summary> 031-033: N03             003:"A01 Form code (integer)" </summary>
        ''' <remarks></remarks>
        Property FOR01() As N0
            Get
                ' FOR01 and FXID3 share index 0. A value set through either name is returned by
                ' the other.
                Return DirectCast(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 031-033: N03             003:"A01 Form code (integer)" </summary>
        ''' <remarks></remarks>
        Property FXID3() As N0
            Get
                Return DirectCast(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 034-043: SVAR            010:Form number (character) </summary>
        ''' <remarks></remarks>
        Property FOR02() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 034-043: SVAR            010:Form number (character) </summary>
        ''' <remarks></remarks>
        Property FRMNO() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 044-093: SVAR            050:Form name (character) </summary>
        ''' <remarks></remarks>
        Property FOR03() As Svar
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 044-093: SVAR            050:Form name (character) </summary>
        ''' <remarks></remarks>
        Property FNAME() As Svar
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 094-099: DT6             006:Form effectivity date (YYMMDD) </summary>
        ''' <remarks></remarks>
        Property FOR04() As DT6
            Get
                ' FOR04 and FEDDT share index 3, the DT6 date slot.
                Return DirectCast(m_lstChamp(3), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 094-099: DT6             006:Form effectivity date (YYMMDD) </summary>
        ''' <remarks></remarks>
        Property FEDDT() As DT6
            Get
                Return DirectCast(m_lstChamp(3), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 100-179: SVAR            080:Form data (character) </summary>
        ''' <remarks></remarks>
        Property FOR05() As Svar
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary> 100-179: SVAR            080:Form data (character) </summary>
        ''' <remarks></remarks>
        Property FDATA() As Svar
            Get
                Return DirectCast(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Ligne HRU pour download  (Building)
    ''' </summary>
    ''' <remarks>Default len=240</remarks>
    Partial Public Class ld_6HRU
        Inherits LigneDownload

        ''' <summary>
        ''' Same blank-record scheme as the other lines, with 80 fields to fill.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' These must come before the AutoFill block, because m_Len sets the padded width.
            m_TypeElement = "6HRU"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                s = "          "
                Entete.SetData(s)
                s = s.PadRight(30, " ")
                SousEntete.SetData(s)
                ' 30 spaces plus 210 '?'. Every HRU field, including the last DT8 at 233-240,
                ' starts as '?'.
                s = s.PadRight(m_Len, "?")
                SetData(s)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "6HRU"
            m_Len = 240
            ' Same rule as the other lines: any length other than 240 warns, short text is padded
            ' with '?', and long text is kept whole.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6HRU (data<>len)")
                ' Here the fields cover positions 31-240 exactly. If input is padded, the '?'
                ' characters fall into the trailing fields.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends 80 fields in column order, giving indexes 0-79. The properties below depend on
        ''' this exact order, so a column can only be inserted by also moving every later index.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' data -> od 31 to 240
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2)) '032  -> 31 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 33, 1), 1)) '033  -> 33 + 1 - 1(def Taille - 1)
            ' DTCY, DT6, DT8 and YN receive only a slice and no width. Their widths come only from
            ' the Mid length given here: 4, 6, 8 and 1.
            m_lstChamp.Add(New DTCY(Mid(data, 34, 4))) '037  -> 34 + 4 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 38, 1), 1)) '038  -> 38 + 1 - 1(def Taille - 1)
            ' N1 gets 3 characters at 39-41. The summary for HRU05 describes two implied decimals,
            ' so the digits are stored without a separator.
            m_lstChamp.Add(New N1(Mid(data, 39, 3), 3)) '041  -> 39 + 3 - 1(def Taille - 1)
            ' S0 takes 9 characters, 42-50. It is a different type from N0, so the HRU06 and RCOST
            ' getters must cast to S0.
            m_lstChamp.Add(New S0(Mid(data, 42, 9), 9)) '050 -> 42 + 9 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 51, 2), 2)) '052  -> 51 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 53, 1), 1)) '053  -> 53 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 54, 2), 2)) '055  -> 54 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 56, 5), 5)) '060  -> 56 + 5 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 61, 2), 2)) '062  -> 61 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 63, 1), 1)) '063  -> 63 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 64, 3), 3)) '066  -> 64 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 67, 1), 1)) '067  -> 67 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 68, 1), 1)) '068  -> 68 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 69, 1), 1)) '069  -> 69 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 70, 1), 1)) '070  -> 70 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 71, 9), 9)) '079  -> 71 + 9 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 80, 3), 3)) '082  -> 80 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 83, 2), 2)) '084  -> 83 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 85, 20), 20)) '104  -> 85 + 20 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 105, 1), 1)) '105  -> 105 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 106, 1), 1)) '106  -> 106 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 107, 1), 1)) '107  -> 107 + 1 - 1(def Taille - 1)
            ' YN is a one-character flag column and is given no width.
            m_lstChamp.Add(New YN(Mid(data, 108, 1))) '108  -> 108 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 109, 1), 1)) '109  -> 109 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N1(Mid(data, 110, 2), 2)) '111  -> 110 + 2 - 1(def Taille - 1)
            ' CDYR, unlike the date types, takes an explicit width of 3. Three CDYR columns follow
            ' each other at 112-120.
            m_lstChamp.Add(New CDYR(Mid(data, 112, 3), 3)) '114 -> 112 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New CDYR(Mid(data, 115, 3), 3)) '117 -> 115 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New CDYR(Mid(data, 118, 3), 3)) '120 -> 118 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 121, 1), 1)) '121  -> 121 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 122, 1), 1)) '122  -> 122 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 123, 1))) '123  -> 123 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New CDYR(Mid(data, 124, 3), 3)) '126 -> 124 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 127, 1))) '127  -> 127 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 128, 1))) '128  -> 128 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 129, 1), 1)) '129  -> 129 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 130, 1), 1)) '130  -> 130 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 131, 1), 1)) '131  -> 131 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 132, 1))) '132  -> 132 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 133, 1), 1)) '133  -> 133 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 134, 1), 1)) '134  -> 134 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 135, 2), 2)) '136  -> 135 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 137, 3), 3)) '139  -> 137 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 140, 1), 1)) '140  -> 140 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 141, 1), 1)) '141  -> 141 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 142, 1), 1)) '142  -> 142 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 143, 1), 1)) '143  -> 143 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New CDYR(Mid(data, 144, 3), 3)) '146  -> 144 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 147, 2), 2)) '148  -> 147 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 149, 1), 1)) '149  -> 149 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 150, 1), 1)) '150  -> 150 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 151, 3), 3)) '153  -> 151 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 154, 3), 3)) '156 -> 154 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 157, 3), 3)) '159 -> 157 + 3 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 160, 2), 2)) '161  -> 160 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 162, 10), 10)) '171 -> 162 + 10 - 1(def Taille - 1)
            m_lstChamp.Add(New DTCY(Mid(data, 172, 4))) '175 -> 172 + 4 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 176, 2), 2)) '177  -> 176 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 178, 2), 2)) '179  -> 178 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 180, 1), 1)) '180  -> 180 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 181, 1), 1)) '181  -> 181 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 182, 1), 1)) '182  -> 182 + 1 - 1(def Taille - 1)
            ' This is the second S0 column, 183-191.
            m_lstChamp.Add(New S0(Mid(data, 183, 9), 9)) '191 -> 183 + 9 - 1(def Taille - 1)
            ' DT8 gets 8 characters at 192-199. The next field must start at 200.
            m_lstChamp.Add(New DT8(Mid(data, 192, 8))) '199 -> 192 + 8 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 200, 2), 2)) '201  -> 200 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 202, 1))) '202  -> 202 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 203, 1), 1)) '203 -> 203 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 204, 4), 4)) '207  -> 204 + 4 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 208, 1))) '208  -> 208 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 209, 1))) '209  -> 209 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 210, 1))) '210  -> 210 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 211, 1))) '211  -> 211 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 212, 1))) '212  -> 212 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New YN(Mid(data, 213, 1))) '213  -> 213 + 1 - 1(def Taille - 1)
            m_lstChamp.Add(New N0(Mid(data, 214, 2), 2)) '215  -> 214 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 216, 2), 2)) '217  -> 216 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 218, 2), 2)) '219  -> 218 + 2 - 1(def Taille - 1)
            m_lstChamp.Add(New DTCY(Mid(data, 220, 4))) '223  -> 220 + 4 - 1(def Taille - 1)
            m_lstChamp.Add(New DT8(Mid(data, 224, 8))) '231  -> 224 + 8 - 1(def Taille - 1)
            m_lstChamp.Add(New Svar(Mid(data, 232, 1), 1)) '232  -> 232 + 1 - 1(def Taille - 1)
            ' The last field ends at 233 + 8 - 1 = 240, equal to m_Len. This record therefore has
            ' no unmapped tail.
            m_lstChamp.Add(New DT8(Mid(data, 233, 8))) '240  -> 233 + 8 - 1(def Taille - 1)

            ' "032 HRU01    SVAR            002 .  "
            ' "033 HRU02    SVAR            001 .  "
            ' "037 HRU03    DTCY            004 .  "
            ' "038 HRU04    N0              001 .  "
            ' "041 HRU05    N1              003 .  "
            ' "050 HRU06    S0              009 .  "
            ' "052 HRU07    SVAR            002 .  "
            ' "053 HRU08    SVAR            001 .  "
            ' "055 HRU09    N0              002 .  "
            ' "060 HRU10    SVAR            005 .  "
            ' "062 HRU11    SVAR            002 .  "
            ' "063 HRU12A   SVAR            001 .  "
            ' "064 HRU12B   SVAR            003 .  "
            ' "067 HRU13    SVAR            001 .  "
            ' "068 HRU14A   SVAR            001 .  "
            ' "069 HRU14B   SVAR            001 .  "
            ' "070 HRU15    SVAR            001 .  "
            ' "071 HRU16    N0              009 .  "
            ' "080 HRU17    N0              003 .  "
            ' "083 HRU18    SVAR            002 .  "
            ' "085 HRU19    SVAR            020 .  "
            ' "105 HRU20    SVAR            001 .  "
            ' "106 HRU21    SVAR            001 .  "
            ' "107 HRU22    SVAR            001 .  "
            ' "108 HRU23    YN              001 .  "
            ' "109 HRU24    SVAR            001 .  "
            ' "110 HRU25    N1              002 .  "
            ' "112 HRU26    CDYR            003 .  "
            ' "115 HRU27    CDYR            003 .  "
            ' "118 HRU28    CDYR            003 .  "
            ' "121 HRU29    SVAR            001 .  "
            ' "122 HRU30    SVAR            001 .  "
            ' "123 HRU31    YN              001 .  "
            ' "124 HRU32    CDYR            003 .  "
            ' "127 HRU33    YN              001 .  "
            ' "128 HRU34    YN              001 .  "
            ' "129 HRU35    N0              001 .  "
            ' "130 HRU36    SVAR            001 .  "
            ' "131 HRU37    SVAR            001 .  "
            ' "132 HRU38    YN              001 .  "
            ' "133 HRU39    SVAR            001 .  "
            ' "134 HRU40    SVAR            001 .  "
            ' "135 HRU41    N0              002 .  "
            ' "137 HRU42    SVAR            003 .  "
            ' "140 HRU43    SVAR            001 .  "
            ' "141 HRU44    SVAR            001 .  "
            ' "142 HRU45    SVAR            001 .  "
            ' "143 HRU46    SVAR            001 .  "
            ' "144 HRU47    CDYR            003 .  "
            ' "147 HRU48    SVAR            002 .  "
            ' "149 HRU49    SVAR            001 .  "
            ' "150 HRU50    SVAR            001 .  "
            ' "151 HRU51    N0              003 .  "
            ' "154 HRU52    N0              003 .  "
            ' "157 HRU53    N0              003 .  "
            ' "160 HRU54    N0              002 .  "
            ' "162 HRU55    SVAR            010 .  "
            ' "172 HRU56    DTCY            004 .  "
            ' "176 HRU57    N0              002 .  "
            ' "178 HRU58    SVAR            002 .  "
            ' "180 HRU59    SVAR            001 .  "
            ' "181 HRU60    SVAR            001 .  "
            ' "182 HRU61    SVAR            001 .  "
            ' "183 HRU62    S0              009 .  "
            ' "192 HRU63    DT8             008 .  "
            ' "200 HRU64    N0              002 .  "
            ' "202 HRU65    YN              001 .  "
            ' "203 HRU66    SVAR            001 .  "
            ' "204 HRU67    SVAR            004 .  "
            ' "208 HRU68    YN              001 .  "
            ' "209 HRU69    YN              001 .  "
            ' "210 HRU70    YN              001 .  "
            ' "211 HRU71    YN              001 .  "
            ' "212 HRU72    YN              001 .  "
            ' "213 HRU73    YN              001 .  "
            ' "214 HRU74    N0              002 .  "
            ' "216 HRU75    SVAR            002 .  "
            ' "218 HRU76    SVAR            002 .  "
            ' "220 HRU77    DTCY            004 .  "
            ' "224 HRU78    DT8             008 .  "
            ' "232 HRU79    SVAR            001 .  "
            ' "233 HRU80    DT8             008 .  "

        End Sub


        ''' <summary> 031-032: SVAR            002:Data code (character) </summary>
        ''' <remarks></remarks>
        Property HRU01() As Svar
            Get
                ' HRU01 and HACFC share index 0. A value set through either name is returned by
                ' the other.
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 031-032: SVAR            002:Data code (character) </summary>
        ''' <remarks></remarks>
        Property HACFC() As Svar
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary> 033-033: SVAR            001:Data-element subcode (character) </summary>
        ''' <remarks></remarks>
        Property HRU02() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 033-033: SVAR            001:Data-element subcode (character) </summary>
        ''' <remarks></remarks>
        Property CTCD() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary> 034-037: DTCY            004:Assessment date (YYYY) </summary>
        ''' <remarks></remarks>
        Property HRU03() As DTCY
            Get
                ' HRU03 and YRBLT share index 2, the DTCY slot at 34-37.
                Return DirectCast(m_lstChamp(2), DTCY)
            End Get
            Set(ByVal Value As DTCY)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 034-037: DTCY            004:Assessment date (YYYY) </summary>
        ''' <remarks></remarks>
        Property YRBLT() As DTCY
            Get
                Return DirectCast(m_lstChamp(2), DTCY)
            End Get
            Set(ByVal Value As DTCY)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary> 038-038: N0              001:Only-subcode use for HRU02 = A (integer) </summary>
        ''' <remarks></remarks>
        Property HRU04() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 038-038: N0              001:Only-subcode use for HRU02 = A (integer) </summary>
        ''' <remarks></remarks>
        Property NOFAM() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary> 039-041: N1              003:Multi-purpose number (real 2 implied decimals) </summary>
        ''' <remarks></remarks>
        Property HRU05() As N1
            Get
                ' HRU05 and NORMS share index 4. It must stay an N1 slot, because both getters
                ' cast to N1.
                Return DirectCast(m_lstChamp(4), N1)
            End Get
            Set(ByVal Value As N1)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary> 039-041: N1              003:Multi-purpose number (real 2 implied decimals) </summary>
        ''' <remarks></remarks>
        Property NORMS() As N1
            Get
                Return DirectCast(m_lstChamp(4), N1)
            End Get
            Set(ByVal Value As N1)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary> 042-050: S0              009 (integer) </summary>
        ''' <remarks></remarks>
        Property HRU06() As S0
            Get
                ' HRU06 and RCOST share index 5, typed S0.
                Return DirectCast(m_lstChamp(5), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(5) = Value
            End Set
        End Property

        ''' <summary> 042-050: S0              009 (integer) </summary>
        ''' <remarks></remarks>
        Property RCOST() As S0
            Get
                Return DirectCast(m_lstChamp(5), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(5) = Value
            End Set
        End Property

        ''' <summary> 051-052: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property HRU07() As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property

        ''' <summary> 051-052: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property TTPCD() As Svar
            Get
                Return DirectCast(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property

        ''' <summary> 053-053: SVAR            001:Only-subcode use for HRU01 = TT (character) </summary>
        ''' <remarks></remarks>
        Property HRU08() As Svar
            Get
                Return DirectCast(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property

        ''' <summary> 053-053: SVAR            001:Only-subcode use for HRU01 = TT (character) </summary>
        ''' <remarks></remarks>
        Property OCCC() As Svar
            Get
                Return DirectCast(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property

        ''' <summary> 054-055: N0              002:Only-&de use for HRU01='TT' (integer) </summary>
        ''' <remarks></remarks>
        Property HRU09() As N0
            Get
                Return DirectCast(m_lstChamp(8), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(8) = Value
            End Set
        End Property

        ''' <summary> 054-055: N0              002:Only-&de use for HRU01='TT' (integer) </summary>
        ''' <remarks></remarks>
        Property DWRTO() As N0
            Get
                Return DirectCast(m_lstChamp(8), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(8) = Value
            End Set
        End Property

        ''' <summary> 056-060: SVAR             005(character) </summary>
        ''' <remarks></remarks>
        Property HRU10() As Svar
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property

        ''' <summary> 056-060: SVAR             005(character) </summary>
        ''' <remarks></remarks>
        Property TERCD() As Svar
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property

        ''' <summary> 061-062: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property HRU11() As Svar
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property

        ''' <summary> 061-062: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property PRTAB() As Svar
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property

        ''' <summary> 063-063: SVAR            001:Only-&de use for HRU01 = HC (character) </summary>
        ''' <remarks></remarks>
        Property HRU12A() As Svar
            Get
                ' HRU12A and HYDFT share index 11, one character at 63.
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property

        ''' <summary> 063-063: SVAR            001:Only-&de use for HRU01 = HC (character) </summary>
        ''' <remarks></remarks>
        Property HYDFT() As Svar
            Get
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property

        ''' <summary> 064-066: SVAR            003:Defect reference (character) </summary>
        ''' <remarks></remarks>
        Property HRU12B() As Svar
            Get
                ' HRU12B and ZZDEL share index 12, three characters at 64-66.
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property

        ''' <summary> 064-066: SVAR            003:Defect reference (character) </summary>
        ''' <remarks></remarks>
        Property ZZDEL() As Svar
            Get
                Return DirectCast(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property

        ''' <summary> 067-067: SVAR            001:Only-&de use for HRU01 = H (character) </summary>
        ''' <remarks></remarks>
        Property HRU13() As Svar
            Get
                Return DirectCast(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property

        ''' <summary> 067-067: SVAR            001:Only-&de use for HRU01 = H (character) </summary>
        ''' <remarks></remarks>
        Property HYDTC() As Svar
            Get
                Return DirectCast(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property

        ''' <summary> 068-068: SVAR            001:Only-&de use for HRU01 = HD (character) </summary>
        ''' <remarks></remarks>
        Property HRU14A() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property

        ''' <summary> 068-068: SVAR            001:Only-&de use for HRU01 = HD (character) </summary>
        ''' <remarks></remarks>
        Property FIRHD() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property

        ''' <summary> 069-069: SVAR            001:Only-&de use for HRU01 = HD (character) </summary>
        ''' <remarks></remarks>
        Property HRU14B() As Svar
            Get
                Return DirectCast(m_lstChamp(15), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property

        ''' <summary> 069-069: SVAR            001:Only-&de use for HRU01 = HD (character) </summary>
        ''' <remarks></remarks>
        Property ZZDEL_1() As Svar
            Get
                ' ZZDEL_1 uses index 15, the one-character column at 69. It is not ZZDEL's index
                ' 12.
                Return DirectCast(m_lstChamp(15), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property

        ''' <summary> 070-070: SVAR            001 (character) </summary>
        ''' <remarks></remarks>
        Property HRU15() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property

        ''' <summary> 070-070: SVAR            001 (character) </summary>
        ''' <remarks></remarks>
        Property RMCD() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property

        ''' <summary> 071-079: N0              009:Square feet (integer) </summary>
        ''' <remarks></remarks>
        Property HRU16() As N0
            Get
                ' HRU16 and FERCT share index 17, nine characters at 71-79.
                Return DirectCast(m_lstChamp(17), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(17) = Value
            End Set
        End Property

        ''' <summary> 071-079: N0              009:Square feet (integer) </summary>
        ''' <remarks></remarks>
        Property FERCT() As N0
            Get
                Return DirectCast(m_lstChamp(17), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(17) = Value
            End Set
        End Property

        ''' <summary> 080-082: N0              003:Multi-purpose number (integer) </summary>
        ''' <remarks></remarks>
        Property HRU17() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(18) = Value
            End Set
        End Property

        ''' <summary> 080-082: N0              003:Multi-purpose number (integer) </summary>
        ''' <remarks></remarks>
        Property NOAPT() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(18) = Value
            End Set
        End Property

        ''' <summary> 083-084: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property HRU18() As Svar
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(19) = Value
            End Set
        End Property

        ''' <summary> 083-084: SVAR            002 (character) </summary>
        ''' <remarks></remarks>
        Property OLTCD() As Svar
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(19) = Value
            End Set
        End Property

        ''' <summary> 085-104: SVAR            020 (character) </summary>
        ''' <remarks></remarks>
        Property HRU19() As Svar
            Get
                ' HRU19 and RESFH share index 20, the 20-character column at 85-104.
                Return DirectCast(m_lstChamp(20), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(20) = Value
            End Set
        End Property

        ''' <summary> 085-104: SVAR            020 (character) </summary>
        ''' <remarks></remarks>
        Property RESFH() As Svar
            Get
                Return DirectCast(m_lstChamp(20), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(20) = Value
            End Set
        End Property

        ''' <summary> 105-105: SVAR            001:Only-&de use for HRU01 = L (character) </summary>
        ''' <remarks></remarks>
        Property HRU20() As Svar
            Get
                ' Index 21 is the one-character column at 105.
                Return DirectCast(m_lstChamp(21), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property

    End Class


End Class
