Imports System.Data.SqlClient

Partial Public Class cDownload

    Partial Public Class ld_5LHG
        Inherits LigneDownload

        ''' <summary>
        ''' Blank 5LHG record. The body becomes "?" from column 31 to 240, and without AutoFill no
        ''' field is added.
        ''' </summary>
        Sub New(Optional ByVal AutoFill As Boolean = False)
            ' The parser creates this class for the code 5LHG and passes it the record cut from
            ' the message by its length digits.
            m_TypeElement = "5LHG"
            ' This fixed length is what the field layout in SetData fills exactly, and it is also
            ' the pad length used by both constructors.
            m_Len = 240

            ' With AutoFill the blank line is built in steps: the header data first, then the same
            ' text padded to 30 for the sub-header, then padded with "?" for the body.
            If AutoFill = True Then
                Dim strData As String
                strData = "          " 'Set dans ElementLevel
                Entete.SetData(strData)
                ' PadRight keeps the ten spaces and adds twenty more, so columns 1 to 30 are blank
                ' and the body starts at column 31.
                strData = strData.PadRight(30, " ")
                SousEntete.SetData(strData)
                ' Padding to 240 adds 210 "?" characters, covering columns 31 to 240, which are
                ' every column the twenty fields read.
                strData = strData.PadRight(m_Len, "?")
                Me.SetData(strData)
                ' The header's type and length are set after the data is loaded, from this
                ' element's own type and length.
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A length mismatch shows a message box first. A short line is padded with "?" to 240, and
        ''' a long line is kept whole.
        ''' </summary>
        Sub New(ByVal data As String)
            m_TypeElement = "5LHG"
            m_Len = 240

            ' Vérifie la longueur donnée
            If Len(data) <> m_Len Then
                ' The message box blocks until it is closed, so each record of the wrong length
                ' halts parsing once. Example: length digits of 200 give a 200-character string, a
                ' message box, then 40 "?" characters of padding.
                MsgBox("Erreur dans new 5LHG (data<>len)")
                ' A longer string is left as it is. The fields read columns 31 to 240 only, so
                ' characters past 240 reach no field here.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If

            ' The whole line goes to the header, the sub-header and this class, and each of them
            ' reads from the same string.
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' SetData appends to m_lstChamp instead of replacing it, so it must run once per
            ' object. A second call would add twenty more fields, while the properties keep
            ' reading the first ones by fixed slot.
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Twenty fields, slots 0 to 19, packed from column 31 to exactly 240. The last field
        ''' starts at 238 with width 3, so any padding on a short line lands in real fields.
        ''' Changing a width moves every later start.
        ''' </summary>
        Sub SetData(ByVal data As String)
            ' 31+3=34, 34+6=40, and each later start is the previous start plus its width.
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 31, 3), 3))
            ' DT6 takes no width argument and reads six characters, 34 to 39, so the next field
            ' starts at 40.
            m_lstChamp.Add(New cDownload.DT6(Mid(data, 34, 6)))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 40, 5), 5))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 45, 5), 5))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 50, 4), 4))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 54, 1), 1))
            ' This numeric field covers columns 55 to 58. With a short line, "?" padding can land
            ' in a numeric field like this one and is passed to it unchanged.
            m_lstChamp.Add(New cDownload.N0(Mid(data, 55, 4), 4))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 59, 25), 25))
            m_lstChamp.Add(New cDownload.S0(Mid(data, 84, 9), 9))
            m_lstChamp.Add(New cDownload.S0(Mid(data, 93, 9), 9))
            ' YN takes a single column, 102, and has no width argument.
            m_lstChamp.Add(New cDownload.YN(Mid(data, 102, 1)))
            ' Widest field, 80 columns from 103 to 182.
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 103, 80), 80))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 183, 2), 2))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 185, 2), 2))
            m_lstChamp.Add(New cDownload.S0(Mid(data, 187, 9), 9))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 196, 2), 2))
            m_lstChamp.Add(New cDownload.S0(Mid(data, 198, 9), 9))
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 207, 25), 25))
            ' 232 plus 6 gives 238, where the last field starts.
            m_lstChamp.Add(New cDownload.Svar(Mid(data, 232, 6), 6))
            ' Ends at column 240, the last column of the record.
            m_lstChamp.Add(New cDownload.N0(Mid(data, 238, 3), 3))
        End Sub

        ''' <summary>
        ''' Code and alias read slot 0. Other properties follow the same pairing, one slot per
        ''' field.
        ''' </summary>
        Public Property LHG01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL reads and replaces the same slot 0 as LHG01, so a value set through one is seen
        ''' through the other.
        ''' </summary>
        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 1 holds the DT6 that SetData adds second. The slot numbers must follow that add
        ''' order.
        ''' </summary>
        Public Property LHG02() As DT6
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property LSSDT() As DT6
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property LHG03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property HACOV() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property LHG04() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property LOBCD() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property LHG05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property LOBSC() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property LHG06() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property LLCD() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property LHG07() As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' LOCNO shares slot 6, the N0 read from columns 55 to 58.
        ''' </summary>
        Public Property LOCNO() As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property LHG08() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 7 is the 25-column field at columns 59 to 83.
        ''' </summary>
        Public Property LLOC() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

    End Class
End Class
