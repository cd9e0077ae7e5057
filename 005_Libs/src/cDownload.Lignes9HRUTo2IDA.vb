' Nested record classes that map fixed-width download lines onto ordered lists of typed field
' objects inherited as m_lstChamp. In ld_5ICG and ld_2IDA, either a raw 240-character line or an
' AutoFill line is handed first to the header parts and then to SetData. The AutoFill line is a
' blank header followed by '?' characters. SetData cuts the line with 1-based Mid calls and
' appends one field object per slice. Each property reads or replaces one slot of that list by a
' fixed index, so the order of the Add calls in SetData is the contract the properties depend on.
' Most properties shown come in pairs, a numbered name such as ICG01 and a second name, that index
' the same slot, so a write through either name is seen through both.
Partial Public Class cDownload

    Partial Public Class ld_9HRU
        Inherits LigneDownload

        ''' <summary>
        ''' The properties here cover slots 6 to 9: slot 6 is typed YN, while slots 7, 8 and 9 are
        ''' Svar and are each exposed under two names.
        ''' </summary>
        Public Property WAIND() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' HRU108 and HALCD below share slot 7, so setting either one replaces the object the other
        ''' returns; there is no separate storage per name.
        ''' </summary>
        Public Property HRU108() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property HALCD() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' HRU109 and HALCD_1 share slot 8 in the same way.
        ''' </summary>
        Public Property HRU109() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property HALCD_1() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' HRU110 and SDTYP share slot 9, the highest index reached by this class's properties.
        ''' </summary>
        Public Property HRU110() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property SDTYP() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Record type 5ICG is a 240-character line. Its first 30 characters are given to the header
    ''' and sub-header, and its nine data fields are read from positions 31 to 140 into slots 0 to
    ''' 8.
    ''' </summary>
    Public Class ld_5ICG
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill False, this constructor only sets the type code and length and adds no
        ''' field object; fields appear only once SetData is called.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5ICG"
            ' 240 is the full record width, and both the AutoFill padding and the length check in
            ' the text constructor use this value.
            m_Len = 240

            ' AutoFill fabricates a complete line so the object can be built without input text.
            If AutoFill Then
                Dim data As String
                ' Ten blanks are the header's share of a fabricated line. The same string is then
                ' widened to 30 blanks for the sub-header, so the body starts at position 31,
                ' which is exactly where SetData's first Mid begins.
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(30)
                SousEntete.SetData(data)
                ' Positions 31 to 240 become '?', so every field parsed by SetData starts out
                ' holding question marks rather than blanks; for example, ICG01 receives "????"
                ' from positions 31 to 34.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' These two assignments run after Entete.SetData, so they overwrite whatever the
                ' blank header produced with this element's own designator and length.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses a raw line read from a download; the header, the sub-header and the field list
        ''' are all filled from this one string.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5ICG"
            m_Len = 240
            ' A wrong length is reported with a message box but does not stop construction, which
            ' continues with either a padded string or the original one.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5ICG (data<>len)")
                ' A short line of, say, 200 characters is padded with '?' up to 240, so every Mid
                ' in SetData finds its full width. A line longer than 240 is passed on unchanged,
                ' and SetData never reaches its extra characters because its last slice ends at
                ' position 140.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                Else
                    'On ne fait rien, on prend les 240 premiers car
                End If
            End If
            ' The header and sub-header receive the whole line rather than a substring, so each
            ' one takes its own positions from it; only the data fields are cut in this class.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Appends nine field objects in slice order, so each field's list index is its Add order:
        ''' 0 for positions 31-34, up to 8 for positions 116-140. The properties below rely on these
        ''' indices, which hold only if the list had no fields before the call. Mid is 1-based, so
        ''' Mid(data, 31, 4) covers characters 31 to 34.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Each slice starts where the previous one ends: 31+4=35, 35+6=41, 41+25=66, 66+8=74,
            ' 74+8=82, 82+6=88, 88+20=108 and 108+8=116, so there are no gaps or overlaps between
            ' fields.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 41, 25), 25))
            ' Slots 3 and 4 are S0 objects of width 8, read from positions 66-73 and 74-81.
            m_lstChamp.Add(New S0(Mid(data, 66, 8), 8))
            m_lstChamp.Add(New S0(Mid(data, 74, 8), 8))
            m_lstChamp.Add(New N0(Mid(data, 82, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 88, 20), 20))
            ' DT8 receives only its 8-character slice, with no width argument, unlike the Svar, N0
            ' and S0 calls, which pass a width equal to the slice length.
            m_lstChamp.Add(New DT8(Mid(data, 108, 8)))
            ' The last field spans positions 116 to 140; characters 141 to 240 of the line are not
            ' parsed into any field.
            m_lstChamp.Add(New Svar(Mid(data, 116, 25), 25))
        End Sub

        ''' <summary>
        ''' ICG01 and FXID4 both map slot 0 (positions 31 to 34), and the pairs continue the same
        ''' way down to ICG09 and PARTI on slot 8. Each property's type matches the class added at
        ''' that index in SetData, so adding or reordering an Add call means renumbering these
        ''' accessors.
        ''' </summary>
        Public Property ICG01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' FXID4 is a second name for slot 0, so it returns the same N0 object as ICG01.
        ''' </summary>
        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property ICG02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' COCD and ICG02 both index slot 1, the 6-character Svar at positions 35 to 40.
        ''' </summary>
        Public Property COCD() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property ICG03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' POLNO, like ICG03, is slot 2, the 25-character slice at positions 41 to 65.
        ''' </summary>
        Public Property POLNO() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property ICG04() As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property MERVL() As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property ICG05() As S0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property AMTIN() As S0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property ICG06() As N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' DEAMT and ICG06 share slot 5, the 6-character N0 at positions 82 to 87.
        ''' </summary>
        Public Property DEAMT() As N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property ICG07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property CONME() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' ICG08 and CPEXD return the DT8 object from slot 7, read from positions 108 to 115.
        ''' </summary>
        Public Property ICG08() As DT8
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property CPEXD() As DT8
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property ICG09() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' PARTI shares slot 8 with ICG09, the last parsed field, at positions 116 to 140.
        ''' </summary>
        Public Property PARTI() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
    End Class
    Partial Public Class ld_2IDA
        Inherits LigneDownload

        ''' <summary>
        ''' Record type 2IDA has no sub-header: the AutoFill path builds only a 10-character header,
        ''' and the data fields start at position 11.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "2IDA"
            m_Len = 240

            If AutoFill Then
                Dim data As String
                data = "          "
                Entete.SetData(data)
                ' Padding straight from 10 blanks to 240 with '?' fills positions 11 to 240 with
                ' question marks, so each one-character field starts as "?".
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' As in 5ICG, the header is stamped with this element's type and length after
                ' being built from blanks.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Handles a wrong length the same way as the 5ICG text constructor, but no sub-header is
        ''' parsed, which matches the AutoFill path above.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "2IDA"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 2IDA (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                Else
                    'On ne fait rien, on prend les 240 premiers car
                End If
            End If
            ' Only the header reads from the line here; SetData then reads positions 11 to 66.
            Entete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Overridden to return only the header's CSIOValue, because this class never fills a
        ''' sub-header.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return Entete.CSIOValue()
        End Function
        ''' <summary>
        ''' Cuts 56 one-character fields from positions 11 to 66, so slot i comes from position 11 +
        ''' i. Slots 6 and 7 are Svar of width 1 and all the others are YN; for example, slot 8
        ''' (IDA09) is read from position 19. The indices hold only if the list had no fields before
        ''' the call.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New YN(Mid(data, 11, 1)))
            m_lstChamp.Add(New YN(Mid(data, 12, 1)))
            m_lstChamp.Add(New YN(Mid(data, 13, 1)))
            m_lstChamp.Add(New YN(Mid(data, 14, 1)))
            m_lstChamp.Add(New YN(Mid(data, 15, 1)))
            m_lstChamp.Add(New YN(Mid(data, 16, 1)))
            ' Positions 17 and 18 are the only non-YN slices, and they become slots 6 and 7.
            m_lstChamp.Add(New Svar(Mid(data, 17, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 18, 1), 1))
            ' From here the YN slices resume, so slot 8 onward follows position 19 onward.
            m_lstChamp.Add(New YN(Mid(data, 19, 1)))
            m_lstChamp.Add(New YN(Mid(data, 20, 1)))
            m_lstChamp.Add(New YN(Mid(data, 21, 1)))
            m_lstChamp.Add(New YN(Mid(data, 22, 1)))
            m_lstChamp.Add(New YN(Mid(data, 23, 1)))
            m_lstChamp.Add(New YN(Mid(data, 24, 1)))
            m_lstChamp.Add(New YN(Mid(data, 25, 1)))
            m_lstChamp.Add(New YN(Mid(data, 26, 1)))
            m_lstChamp.Add(New YN(Mid(data, 27, 1)))
            m_lstChamp.Add(New YN(Mid(data, 28, 1)))
            m_lstChamp.Add(New YN(Mid(data, 29, 1)))
            m_lstChamp.Add(New YN(Mid(data, 30, 1)))
            m_lstChamp.Add(New YN(Mid(data, 31, 1)))
            m_lstChamp.Add(New YN(Mid(data, 32, 1)))
            m_lstChamp.Add(New YN(Mid(data, 33, 1)))
            m_lstChamp.Add(New YN(Mid(data, 34, 1)))
            m_lstChamp.Add(New YN(Mid(data, 35, 1)))
            m_lstChamp.Add(New YN(Mid(data, 36, 1)))
            m_lstChamp.Add(New YN(Mid(data, 37, 1)))
            m_lstChamp.Add(New YN(Mid(data, 38, 1)))
            m_lstChamp.Add(New YN(Mid(data, 39, 1)))
            m_lstChamp.Add(New YN(Mid(data, 40, 1)))
            m_lstChamp.Add(New YN(Mid(data, 41, 1)))
            m_lstChamp.Add(New YN(Mid(data, 42, 1)))
            m_lstChamp.Add(New YN(Mid(data, 43, 1)))
            m_lstChamp.Add(New YN(Mid(data, 44, 1)))
            m_lstChamp.Add(New YN(Mid(data, 45, 1)))
            m_lstChamp.Add(New YN(Mid(data, 46, 1)))
            m_lstChamp.Add(New YN(Mid(data, 47, 1)))
            m_lstChamp.Add(New YN(Mid(data, 48, 1)))
            m_lstChamp.Add(New YN(Mid(data, 49, 1)))
            m_lstChamp.Add(New YN(Mid(data, 50, 1)))
            m_lstChamp.Add(New YN(Mid(data, 51, 1)))
            m_lstChamp.Add(New YN(Mid(data, 52, 1)))
            m_lstChamp.Add(New YN(Mid(data, 53, 1)))
            m_lstChamp.Add(New YN(Mid(data, 54, 1)))
            m_lstChamp.Add(New YN(Mid(data, 55, 1)))
            m_lstChamp.Add(New YN(Mid(data, 56, 1)))
            m_lstChamp.Add(New YN(Mid(data, 57, 1)))
            m_lstChamp.Add(New YN(Mid(data, 58, 1)))
            m_lstChamp.Add(New YN(Mid(data, 59, 1)))
            m_lstChamp.Add(New YN(Mid(data, 60, 1)))
            m_lstChamp.Add(New YN(Mid(data, 61, 1)))
            m_lstChamp.Add(New YN(Mid(data, 62, 1)))
            m_lstChamp.Add(New YN(Mid(data, 63, 1)))
            m_lstChamp.Add(New YN(Mid(data, 64, 1)))
            m_lstChamp.Add(New YN(Mid(data, 65, 1)))
            ' Position 66 becomes slot 55, the last field parsed.
            m_lstChamp.Add(New YN(Mid(data, 66, 1)))
        End Sub

        ''' <summary>
        ''' Each IDAnn maps slot nn - 1. The GSIND names count separately: GSIND_n is slot n for n
        ''' up to 5, and slot n + 2 from GSIND_6 on, because the two ZZDEL slots sit between them;
        ''' for example, GSIND_29 is slot 31.
        ''' </summary>
        Public Property IDA01() As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property GSIND() As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property
        Public Property IDA02() As YN
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property GSIND_1() As YN
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property IDA03() As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property GSIND_2() As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property IDA04() As YN
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property GSIND_3() As YN
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property IDA05() As YN
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property GSIND_4() As YN
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property IDA06() As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property GSIND_5() As YN
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' IDA07 and ZZDEL are typed Svar because slot 6 was added as a one-character Svar at
        ''' position 17, not as a YN.
        ''' </summary>
        Public Property IDA07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' IDA08 and ZZDEL_1 map slot 7, the second one-character Svar, at position 18.
        ''' </summary>
        Public Property IDA08() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property ZZDEL_1() As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' After the two Svar slots, the YN pairs resume with IDA09 and GSIND_6 on slot 8, position
        ''' 19.
        ''' </summary>
        Public Property IDA09() As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property GSIND_6() As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property IDA10() As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property GSIND_7() As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property IDA11() As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property GSIND_8() As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property IDA12() As YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property GSIND_9() As YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property IDA13() As YN
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property GSIND_10() As YN
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property IDA14() As YN
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property GSIND_11() As YN
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property IDA15() As YN
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property GSIND_12() As YN
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property IDA16() As YN
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property GSIND_13() As YN
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property IDA17() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property GSIND_14() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property IDA18() As YN
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property GSIND_15() As YN
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property IDA19() As YN
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property GSIND_16() As YN
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property IDA20() As YN
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property GSIND_17() As YN
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property IDA21() As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property GSIND_18() As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property IDA22() As YN
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property GSIND_19() As YN
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property IDA23() As YN
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property GSIND_20() As YN
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property IDA24() As YN
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property GSIND_21() As YN
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property IDA25() As YN
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property GSIND_22() As YN
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property IDA26() As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property GSIND_23() As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property IDA27() As YN
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property GSIND_24() As YN
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property IDA28() As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property
        Public Property GSIND_25() As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property
        Public Property IDA29() As YN
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(28) = value
            End Set
        End Property
        Public Property GSIND_26() As YN
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(28) = value
            End Set
        End Property
        Public Property IDA30() As YN
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property GSIND_27() As YN
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property IDA31() As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property GSIND_28() As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property IDA32() As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property GSIND_29() As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(31) = value
            End Set
        End Property
        ''' <summary>
        ''' IDA33 maps slot 32, read from position 43, and unlike the slots before it carries only
        ''' this one name.
        ''' </summary>
        Public Property IDA33() As YN
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(32) = value
            End Set
        End Property

    End Class
End Class
