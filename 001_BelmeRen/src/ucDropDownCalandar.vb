' Provides a date entry control built from a masked text box, a painted drop-down button and a
' popup month calendar form. Value holds the date the other members work from. Typed characters
' are caught in ProcessKeyPreview and KeyPress. A letter at the start of the box jumps to a date
' relative to the database server's clock. Other characters go through CreateDate, which fills the
' day, month and year fields by table lookup and calls CalculateValueFromString once the text is
' complete. A real change of Value rewrites the text, syncs the popup calendar, may store the date
' per user and raises ValueChanged and ValueChange. Focus switches the mask between the edit and
' display formats, and the popup is shown, moved and hidden rather than recreated.
Imports System.Drawing.Drawing2D


Imports BelmeRen.DateExtension


Public Class ucDropDownCalandar

#Region "Events"
    ''' <summary>
    ''' Raised only when the popup was open and focus has left both the text box and the popup.
    ''' </summary>
    Public Delegate Sub ILostFocusEventHandler(ByVal Sender As Object)
    Public Event ILostFocus As ILostFocusEventHandler
    ''' <summary>
    ''' Carries the new date; raised on each real change of Value and also each time the text box
    ''' loses focus, changed or not.
    ''' </summary>
    Public Delegate Sub ValueChangeEventHandler(ByVal sender As ucDropDownCalandar, Value As Date)
    Public Event ValueChange As ValueChangeEventHandler
    Public Event ValueChanged As EventHandler
#End Region

#Region "Variables"
    ''' <summary>
    ''' Pressed state of the drop-down button, true between MouseDown and MouseUp on the label and
    ''' read by OnPaint.
    ''' </summary>
    Private btnEtatPress As Boolean = False
    ''' <summary>
    ''' Layout currently in the box: the display format while unfocused, the edit format while
    ''' focused; CreateDate, CalculateValueFromString, SetDateText and FormatMaskedText all read it.
    ''' </summary>
    Private CurrentFormat As EvrorenDateFormat
    ''' <summary>
    ''' One mask per EvrorenDateFormat, built by SetFormatMask and rebuilt when Separator changes.
    ''' </summary>
    Private FormatsMask() As String
    Private LastTextChanges As String = String.Empty
    Private m_enables As Boolean = True
    Private m_Read_Only As Boolean = False
    Private m_Separator As String = "-"
    Private mColors As Colors
    ''' <summary>
    ''' True only while ShowCaladar runs, so focus moves caused by showing the popup do not close it
    ''' in frm_LostFocus.
    ''' </summary>
    Private mCreatingCalader As Boolean = False
    ''' <summary>
    ''' Created once with the control, hidden rather than closed between uses, and disposed together
    ''' with the control.
    ''' </summary>
    Private WithEvents mFrm As New frmSmallCalendar
    ''' <summary>
    ''' Sentinel for "no date": it is shown as an empty box and mapped to DBNull by the nullable
    ''' properties.
    ''' </summary>
    Private mNullDate As Date = g_DateNull
    ''' <summary>
    ''' Screen position of the control when the popup opened; the timer closes the popup once this
    ''' changes.
    ''' </summary>
    Private mOriginalPos As Point
    Private mValue As Date = mNullDate
    Private TextChangedinternal As Boolean = False
#End Region

#Region "Properties"
    Public Property dataColumnName As String
    ''' <summary>
    ''' Set to True by every real change of Value and never reset in this class, so a caller must
    ''' clear it itself.
    ''' </summary>
    Public Property ChangedValue As Boolean = False
    ''' <summary>
    ''' Suffix of the Desc column in the Month table used for month names, so the default reads
    ''' DescFR.
    ''' </summary>
    Public Property CurrentLangCode As String = "FR"
    ''' <summary>
    ''' One-shot switch: set it to False before an assignment that changes Value to skip
    ''' UpdateSaveDate for it; the setter turns it back to True after such an assignment.
    ''' </summary>
    Public Property SaveDate As Boolean = True
    ''' <summary>
    ''' When False, Value drops the time of day on read while mValue still keeps it.
    ''' </summary>
    Public Property KeepHours As Boolean = True
    Public ReadOnly Property DateInMySqlString() As String
        Get
            Return Value.ToMysqlDateTimeString
        End Get
    End Property
    ''' <summary>
    ''' DBNull for the null date, otherwise the date as MySQL-style text; it reads Value, so with
    ''' KeepHours False the time part is 00:00:00.
    ''' </summary>
    Public ReadOnly Property DateNullInMySqlString() As Object
        Get
            If mValue = mNullDate Then
                Return DBNull.Value
            Else
                If IsDate(mValue) Then
                    Return Value.ToString("yyyy-MM-dd HH:mm:ss")
                Else
                    Return DBNull.Value
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Shadows the base Enabled, which is left untouched; the label and text box follow it, and
    ''' Refresh repaints the drop-down button in its disabled state.
    ''' </summary>
    Public Shadows Property Enabled As Boolean
        Get
            Return m_enables
        End Get
        Set(ByVal Value As Boolean)
            m_enables = Value
            lblPopupCalendar.Enabled = Value
            mskCalandarText.Enabled = Value
            Refresh()
        End Set
    End Property
    Public Property LoadedWithValue As Date
    Public Property MskBackColor As System.Drawing.Color
        Get
            Return Me.mskCalandarText.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.mskCalandarText.BackColor = Value
        End Set
    End Property
    Public Property mskText As String
        Get
            Return Me.mskCalandarText.Text
        End Get
        Set(Value As String)
            Me.mskCalandarText.Text = Value
        End Set
    End Property
    Public Property MyDefaultColors As System.Drawing.Color
    Public Property MyStatus As e_ControlStatus
    ''' <summary>
    ''' Read-only hides the drop-down button and also disables the text box, so neither keys nor the
    ''' popup reach the control.
    ''' </summary>
    Public Overloads Property Read_Only() As Boolean
        Get
            Return m_Read_Only
        End Get
        Set(ByVal Value As Boolean)
            m_Read_Only = Value
            lblPopupCalendar.Visible = Not Value
            mskCalandarText.ReadOnly = Value
            mskCalandarText.Enabled = Not Value
        End Set
    End Property
    Public Overloads Property Separator() As String
        Get
            Return m_Separator
        End Get
        Set(ByVal Value As String)
            m_Separator = Value
            ' Rebuilds the masks with the new literal; the mask already applied to the box changes
            ' on the next focus change.
            SetFormatMask()
        End Set
    End Property
    Public Property ShowCalandarOver As Boolean = False
    Public Property ShowCalandarRightAlinged As Boolean = False
    Public Property UiColors As Colors
        Get
            Return mColors
        End Get
        Set(ByVal Value As Colors)
            mColors = Value
        End Set
    End Property
    Public Property Value() As Date
        Get
            ' Example: with KeepHours False, a stored time of 14:30 reads back as 00:00 on the
            ' same day.
            If Me.KeepHours Then
                Return mValue
            Else
                Return New Date(mValue.Year, mValue.Month, mValue.Day, 0, 0, 0)
            End If
        End Get
        Set(ByVal _Value As Date)
            ' Assigning the same date does nothing: no text update, no save, no event, and
            ' SaveDate keeps its current value.
            If mValue <> _Value Then
                ChangedValue = True
                mValue = _Value
                ' The null date empties the box instead of being formatted.
                If _Value = mNullDate Then
                    TextChangedinternal = True
                    mskText = String.Empty
                    TextChangedinternal = False

                Else
                    SetDateText()
                End If
                ' The popup calendar is recreated if missing so it can always be synced to the new
                ' date.
                If IsNothing(mFrm.mcPoPupCalendar) Then
                    mFrm.mcPoPupCalendar = New MonthCalendar
                End If
                mFrm.mcPoPupCalendar.MaxSelectionCount = 1
                mFrm.mcPoPupCalendar.SelectionStart = _Value
                If Me.SaveDate Then
                    UpdateSaveDate()
                End If
                ' Re-arms saving for the next change, whatever SaveDate was before this
                ' assignment.
                SaveDate = True

                ' Events come after the text and calendar are updated, so handlers see a
                ' consistent control.
                OnValueChanged(New System.EventArgs())

            End If

        End Set
    End Property
    ''' <summary>
    ''' Hidden from designer serialization; DBNull in and out stands for the null date, and other
    ''' values go through CDate, which throws on text that is not a date.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ValueNullable As Object
        Get
            If mValue = mNullDate Then
                Return DBNull.Value
            End If
            Return Value
        End Get
        Set(value As Object)
            ' Both DBNull and Nothing clear the value.
            If IsDBNull(value) Or IsNothing(value) Then
                Me.Value = mNullDate
            Else
                Me.Value = CDate(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Text as it stands in the box, including unfinished input, laid out in CurrentFormat.
    ''' </summary>
    Public ReadOnly Property RawText As String
        Get
            Return mskCalandarText.Text
        End Get
    End Property
    Public Property DisplayFormat As EvrorenDateFormat
    Public Property EditFormat As EvrorenDateFormat
#End Region

    Public Property ScanMyChildrenForTraduction() As Boolean


#Region "Méthode publiques"

    ' Initialiser l'objet
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        ' The control starts in the display format; GotFocus switches it to the edit format.
        CurrentFormat = g_DateDisplayFrormat
        SetFormatMask()
        mskCalandarText.Mask = FormatsMask(g_DateDisplayFrormat)

        ' Ajout control saisie d'une date seul
        ScanMyChildrenForTraduction = False
        MyStatus = e_ControlStatus.Normal
        MyDefaultColors = Me.BackColor
        ' While the popup is open the timer checks once per second whether the control moved.
        mTimerCheckMove.Interval = 1000

    End Sub

    ''' <summary>
    ''' Shows the time part of Value as the text box tooltip; with KeepHours False it always shows
    ''' 00:00:00. A read-only box is made editable first, but the drop-down button stays hidden.
    ''' </summary>
    Public Sub SetHourToTT()
        If mskCalandarText.ReadOnly Then
            Me.Read_Only = False
            Me.mskCalandarText.BackColor = DefaultBackColor
            Me.lblPopupCalendar.Visible = False
        End If
        ToolTip1.RemoveAll()
        ToolTip1.SetToolTip(Me.mskCalandarText, Me.Value.ToString("HH:mm:ss"))
    End Sub

#End Region

#Region "Méthode privées"

    ''' <summary>
    ''' Stores the chosen date per user, only when the control sits on a EvrorenForm. A database
    ''' without a UserDate table is skipped. Otherwise an existing row for the user is updated, or
    ''' else a new one is inserted.
    ''' </summary>
    Private Sub UpdateSaveDate()
        If TypeOf Me.ParentForm Is BelmeRen.EvrorenForm Then
            Dim uid As Integer = CType(Me.ParentForm, BelmeRen.EvrorenForm).m_user.ID
            ' Looks the table up in information_schema for the current DATABASE(), so a schema
            ' without it skips saving.
            If CInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM information_schema.`TABLES` WHERE table_schema = DATABASE() AND table_name = 'UserDate';")) > 0 Then
                ' The count decides between update and insert, so this method adds a row only for
                ' a user who has none.
                If CInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM UserDate WHERE FKEmployer = " & uid.ToString)) > 0 Then
                    Dim InsertValues As New Dictionary(Of String, String)
                    InsertValues.Add("LastDate", Me.Value.ToMysqlDateString)

                    G_DBConnection.Update("UserDate", InsertValues, "FKEmployer = " & uid, False)
                Else

                    Dim InsertValues As New Dictionary(Of String, String)
                    InsertValues.Add("LastDate", Me.Value.ToMysqlDateString)
                    InsertValues.Add("FKEmployer", uid.ToString)

                    G_DBConnection.Insert("UserDate", InsertValues)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False when the popup is missing or disposed, otherwise whether it is visible.
    ''' </summary>
    Private Function CheckCalandarShowed() As Boolean
        Dim retour As Boolean = False
        If IsNothing(mFrm) = False Then
            If mFrm.IsDisposed = False Then
                retour = mFrm.Visible
            End If
        End If
        Return retour
    End Function

    ''' <summary>
    ''' Writes one typed character into the text by hand and returns True when the key must not
    ''' reach the masked box. The character replaces the one at the caret and blanks any further
    ''' selected digits; the field under the caret is then looked up in a table of g_DateData with
    ''' LIKE. One match fills the field and moves past it, several keep the typed prefix and move
    ''' one place, none drops the key.
    ''' </summary>
    Private Function CreateDate(Charactere As String) As Boolean
        ' Template with one field letter per position: J day, m numeric month, M month name, A
        ' year; the letter under the caret picks the field.
        Dim ToTest As String = FormatsString(CurrentFormat)
        ' Normalised so blanks are "_" and separators "-" whatever Separator holds, matching the
        ' template and the split below.
        Dim text As String = mskText.Replace(" ", "_").Replace(Separator, "-")
        Dim NoNSeparator As New System.Text.RegularExpressions.Regex("[^\-]")
        Dim retour As Boolean


        Dim SearchJours As String, SearchMois As String
        Dim SelectionLength = mskCalandarText.SelectionLength
        Dim fieldLetter As String = String.Empty
        Dim Pos As Integer = mskCalandarText.SelectionStart
        Dim SearchJ As String = String.Empty
        Dim SearchM As String = String.Empty
        Dim Splittext() As String
        Dim SearchA As String = String.Empty
        retour = False

        ' Si vide alors ne sélectionner qu'un seul caractère
        If SelectionLength = 0 Then SelectionLength = 1

        ' Ajoute des _ au mask
        text = text.PadRight(ToTest.Length, Chr(95))

        ' S'il y a * qui devrait être _ décaler!
        If Pos + 1 < text.Length AndAlso text.Substring(Pos, SelectionLength) = "-" Then
            ' A caret on a separator steps to the next field: in "12-__-____" a caret at index 2
            ' moves to 3, the first month position.
            Pos += 1
        End If

        ' tester le premier chard ou le curseur est
        If Pos < text.Length Then
            ' Past the template's end no letter is found and the key goes unhandled to the box.
            fieldLetter = ToTest.Substring(Pos, 1)
        End If


        ' Remplacer le premier chard par ce qui est taper				
        If Pos + 1 < text.Length Then
            ' Example: "12-05-____", caret 0, five characters selected, "3" typed: "3" plus "_-__"
            ' (digits blanked, separator kept) plus "-____" gives "3_-__-____".
            text = text.Substring(0, Pos) & Charactere & NoNSeparator.Replace(text.Substring(Pos + 1, SelectionLength - 1), "_") & text.Substring(Pos + SelectionLength)
        Else
            ' At the last position only the typed character is placed; nothing follows it.
            text = text.Substring(0, Pos) & Charactere
        End If
        ' Splitter le resultat
        Splittext = text.Split("-"c)
        ' The position of each letter in FormatsSplit is used as the index of that field in
        ' Splittext; the ignore-case search lets "M" also find a numeric "m" field.
        SearchJours = Splittext(FormatsSplit(CurrentFormat).IndexOf("J", System.StringComparison.CurrentCultureIgnoreCase))
        SearchMois = Splittext(FormatsSplit(CurrentFormat).IndexOf("M", System.StringComparison.CurrentCultureIgnoreCase))
        SearchA = Splittext(FormatsSplit(CurrentFormat).IndexOf("A", System.StringComparison.CurrentCultureIgnoreCase))
        TextChangedinternal = True
        Try
            If fieldLetter = "J" Then
                ' Each blank becomes the LIKE wildcard, so "3_" becomes "3*" and matches every day
                ' value starting with 3.
                Dim found() = g_DateData.mData.Tables("Day").Select("Value like '" & SearchJours.Replace("_", "*") & "'")
                If found.Length = 1 Then
                    ' Afficher la valeur et se mettre à la fin de la valeur
                    FormatMaskedTextAndSelectCalandarAndSetRetour(found(0)("Value").ToString, SearchMois, SearchA, Pos + 2, retour)
                ElseIf found.Length > 1 Then
                    ' Se mettre à la fin
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, SearchMois, SearchA, Pos + 1, retour)
                Else
                    ' With no match, a lone typed digit is retried with a leading 0, so a digit
                    ' that only fits as 0x fills the field at once; if that also fails the key is
                    ' still dropped.
                    If SearchJours.Replace("_", String.Empty).Length < 2 Then
                        Dim NewJours() = g_DateData.mData.Tables("Day").Select("Value like '0" & SearchJours.Replace("_", String.Empty) & "'")
                        If NewJours.Length = 1 Then
                            FormatMaskedTextAndSelectCalandarAndSetRetour(NewJours(0)("Value").ToString, SearchMois, SearchA, Pos + 2, retour)
                        End If
                    End If

                    retour = True
                End If

            ElseIf fieldLetter = "m" Then

                Dim found As DataRow() = g_DateData.mData.Tables("Month").Select("Value like '" & SearchMois.Replace("_", "*") & "'")
                If found.Length = 1 Then
                    ' Afficher la valeur et se mettre à la fin de la valeur
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, found(0)("Value").ToString, SearchA, Pos + 2, retour)
                ElseIf found.Length > 1 Then
                    ' Se mettre à la fin
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, SearchMois, SearchA, Pos + 1, retour)
                Else
                    If SearchMois.Replace("_", String.Empty).Length < 2 Then
                        Dim NewJours() = g_DateData.mData.Tables("Month").Select("Value like '0" & SearchMois.Replace("_", String.Empty) & "'")
                        If NewJours.Length = 1 Then
                            FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, NewJours(0)("Value").ToString, SearchA, Pos + 2, retour)
                        End If
                    End If
                    retour = True
                End If

            ElseIf fieldLetter = "M" Then
                ' Names are matched against the Desc column of the current language, so letters
                ' typed in a name field pick a month by its prefix.
                Dim found As DataRow() = g_DateData.mData.Tables("Month").Select("Desc" & CurrentLangCode & " like '" & SearchMois.Replace("_", "*") & "'")
                If found.Length = 1 Then
                    Dim fix As Integer = 1
                    ' Finds the end of the name field by scanning the box text to the next "-",
                    ' and the caret is placed just past it.
                    Do While mskText.Chars(Pos + fix) <> "-"
                        fix += 1
                    Loop
                    ' Afficher la valeur et se mettre à la fin de la valeur
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, found(0)("Desc" & CurrentLangCode).ToString, SearchA, Pos + fix + 1, retour)
                ElseIf found.Length > 1 Then
                    ' Se mettre à la fin
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, SearchMois, SearchA, Pos + 1, retour)
                Else
                    retour = True
                End If

            ElseIf fieldLetter = "A" Then
                Dim found As DataRow() = g_DateData.mData.Tables("Year").Select("Value like '" & SearchA.Replace("_", "*") & "'")
                If found.Length = 1 Then
                    ' Afficher la valeur et se mettre à la fin de la valeur
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, SearchMois, found(0)("Value").ToString, Pos + 2, retour)
                ElseIf found.Length > 1 Then
                    FormatMaskedTextAndSelectCalandarAndSetRetour(SearchJours, SearchMois, SearchA, Pos + 1, retour)
                Else
                    retour = True
                End If

            End If
        Catch
            ' Any failure, such as a field index outside Splittext, swallows the key and leaves
            ' the text unchanged.
            retour = True
        End Try
        ' A full-length text is converted at once, so the last digit typed sets Value without
        ' waiting for focus to leave.
        If mskText.Length = ToTest.Length Then
            CalculateValueFromString()
            retour = True
        End If
        TextChangedinternal = False
        Return retour
    End Function

    ''' <summary>
    ''' Reads day, month and year from the box in CurrentFormat and sets Value; a month name becomes
    ''' its number through the Month table. A day past the month's end is clamped: 31 with month 4
    ''' becomes 30, and 29 in February of a non-leap year becomes 28. Any failure, including a year
    ''' or month of 0 refused by DaysInMonth, leaves Value unchanged.
    ''' </summary>
    Private Sub CalculateValueFromString()
        ' Length is compared with the edit format's template, so partial input is not converted.
        If mskText.Length = FormatsString(g_DateEditFormat).Length Then
            Dim Jour, Mois, Annees As Integer
            Dim DateString() As String = mskText.Split(Separator)
            Dim ADate As Date
            Try
                If FormatsSplit(CurrentFormat).IndexOf("A") > -1 Then
                    Annees = CInt(DateString(FormatsSplit(CurrentFormat).IndexOf("A")))
                End If

                If FormatsSplit(CurrentFormat).IndexOf("M") > -1 Then
                    Mois = CInt(g_DateData.mData.Tables("Month").Select("Desc" & CurrentLangCode & " = '" & DateString(FormatsSplit(CurrentFormat).IndexOf("M")) & "'")(0)("Value"))
                End If

                If FormatsSplit(CurrentFormat).IndexOf("m") > -1 Then
                    Mois = CInt(DateString(FormatsSplit(CurrentFormat).IndexOf("m")))
                End If

                If FormatsSplit(CurrentFormat).IndexOf("J") > -1 Then
                    Jour = CInt(DateString(FormatsSplit(CurrentFormat).IndexOf("J")))
                End If
                If Date.DaysInMonth(Annees, Mois) < Jour Then
                    Jour = Date.DaysInMonth(Annees, Mois)
                End If
                ADate = New Date(Annees, Mois, Jour)
                ' Only dates after the null date are taken, so a typed date at or before the
                ' sentinel is not stored.
                If ADate > mNullDate Then
                    Value = ADate
                End If
            Catch : End Try
        End If
    End Sub

    ''' <summary>
    ''' Redraws the text so a month name appears in the new language; name matching in CreateDate
    ''' and CalculateValueFromString then uses that language too.
    ''' </summary>
    Public Sub ChangeLang(codeLangue As String)
        Me.CurrentLangCode = codeLangue
        SetDateText()
    End Sub

    ''' <summary>
    ''' After clearing, the popup calendar opens on today.
    ''' </summary>
    Public Sub Clear()
        Me.Value = mNullDate
        mFrm.mcPoPupCalendar.MaxSelectionCount = 1
        mFrm.mcPoPupCalendar.SelectionStart = Now
    End Sub

    ''' <summary>
    ''' Subscribed only while the popup is shown: ShowCaladar adds it and mFrmClose removes it.
    ''' </summary>
    Private Sub DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs)
        Value = e.Start
        mFrmClose()
    End Sub

    Private Sub frm_LostFocus(sender As System.Object, e As System.EventArgs) Handles mFrm.InternalLostFocus, mFrm.LostFocus
        If CheckCalandarShowed() Then
            ' Keeps the popup open while focus is in the box, in the popup, or moving because
            ' ShowCaladar is still running.
            If mskCalandarText.Focused Or mFrm.Focused Or mCreatingCalader Then

            Else
                mFrmClose()
                RaiseEvent ILostFocus(Me)
            End If
        End If
    End Sub

    Private Sub mskCalandarText_KeyUp(sender As Object, e As KeyEventArgs) Handles mskCalandarText.KeyUp
        ' When backspace or delete leaves only blanks and separators, Value becomes the null date;
        ' KeyPress passes backspace to the box, so this is where deleting clears the value.
        If mskCalandarText.Text.Replace("_", " ").Replace(Separator, " ").Trim.IsNullOrEmpty AndAlso Value <> mNullDate Then
            Value = mNullDate
        End If
    End Sub

    Private Sub InternalLostFocus() Handles mskCalandarText.LostFocus
        ' Raised on each focus loss of the text box, even without a change.
        RaiseEvent ValueChange(Me, Value)
    End Sub

    Private Sub lblPopupCalendar_MouseDown(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True
        Refresh()
    End Sub

    Private Sub lblPopupCalendar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False
        Refresh()
    End Sub

    Private Sub mFrmClose()
        If IsNothing(mFrm) = False Then
            If mFrm.Disposing = False And mFrm.IsDisposed = False Then
                ' Removing the handler here lets ShowCaladar add it again without stacking a
                ' second subscription after a close.
                RemoveHandler mFrm.DateSelected, AddressOf DateSelected
                mFrm.Visible = False
            End If
        End If
    End Sub

    Private Sub mskCalandarText_FontChanged(sender As Object, e As EventArgs) Handles mskCalandarText.FontChanged
        ' The control's size follows the text box.
        Size = Me.mskCalandarText.Size
    End Sub

    Private Sub mskCalandarText_MaskInputRejected(sender As Object, e As EventArgs)

    End Sub

    Private Sub mskCalandarText_SizeChanged(sender As Object, e As EventArgs) Handles mskCalandarText.SizeChanged
        Size = Me.mskCalandarText.Size
    End Sub

    Private Sub MyTimerTick() Handles mTimerCheckMove.Tick
        If IsNothing(Me) = False Then
            If Me.Disposing = False And Me.IsDisposed = False Then
                ' Closes the popup once the control has moved on screen, for example when its form
                ' is dragged, and then stops the timer.
                If mOriginalPos <> Me.PointToScreen(New Point(0, 0)) Then
                    mFrmClose()
                    mTimerCheckMove.Stop()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the drop-down arrow over the label's area after the base painting: a classic combo
    ''' button where visual styles are unsupported, a themed one otherwise, with the state taken
    ''' from the label's Enabled and the pressed flag.
    ''' </summary>
    Protected Overrides Sub OnPaint(pe As PaintEventArgs)

        MyBase.OnPaint(pe)

        Dim gdi As Graphics = pe.Graphics
        Dim lblDrawPopup As New Rectangle(lblPopupCalendar.Left, lblPopupCalendar.Top, lblPopupCalendar.Width, lblPopupCalendar.Height)

        ' Draw the arrow by using DrawComboButton or DrawDropDownButton
        If Not ComboBoxRenderer.IsSupported Then
            ' XP
            If lblPopupCalendar.Enabled Then
                If btnEtatPress Then
                    ControlPaint.DrawComboButton(gdi, lblDrawPopup, ButtonState.Pushed)
                Else
                    ControlPaint.DrawComboButton(gdi, lblDrawPopup, ButtonState.Normal)
                End If
            Else
                ControlPaint.DrawComboButton(gdi, lblDrawPopup, ButtonState.Inactive)
            End If
        Else
            ' VSTYLE
            If lblPopupCalendar.Enabled Then
                If btnEtatPress Then
                    ComboBoxRenderer.DrawDropDownButton(gdi, lblDrawPopup, Windows.Forms.VisualStyles.ComboBoxState.Pressed)
                Else
                    ComboBoxRenderer.DrawDropDownButton(gdi, lblDrawPopup, Windows.Forms.VisualStyles.ComboBoxState.Normal)
                End If
            Else
                ComboBoxRenderer.DrawDropDownButton(gdi, lblDrawPopup, Windows.Forms.VisualStyles.ComboBoxState.Disabled)
            End If
        End If
    End Sub

    ''' <summary>
    ''' ValueChanged is raised first, then ValueChange with the current Value.
    ''' </summary>
    Protected Overridable Sub OnValueChanged(eventargs As EventArgs)
        RaiseEvent ValueChanged(Me, eventargs)
        RaiseEvent ValueChange(Me, Value)
    End Sub

#End Region

#Region "Method Hérités"

    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If IsNothing(DataBindings) = False Then
            DataBindings.Clear()
        End If
        ' Existing bindings are replaced; formatting is on, each change is pushed to the source at
        ' once, and DBNull from the source shows as the null date.
        DataBindings.Add(PorpertyName, Datasource, Datamember, True, DataSourceUpdateMode.OnPropertyChanged, mNullDate)

    End Sub

    Private Sub SetDateText()
        ' The null date is shown as an empty box.
        mskCalandarText.Text = If(mValue = mNullDate, String.Empty, FormatDateToString(CurrentFormat, mValue, Separator, CurrentLangCode))
        ' Selecting all lets the next typed character replace the whole text.
        Me.mskCalandarText.SelectAll()
    End Sub

    ''' <summary>
    ''' Indexed by EvrorenDateFormat, so the order must follow that enumeration. The separator is
    ''' escaped with "\" to stay a literal. "&gt;L&lt;LL" makes the first letter of the month name
    ''' upper case and the other two lower case. Rebuilt whenever Separator changes.
    ''' </summary>
    Private Sub SetFormatMask()
        ' "0" is a required digit and "L" a required letter; the first entry is the month-name
        ' layout, the last starts with the year, and the middle two match because the day and
        ' month order is set by FormatMaskedText.
        FormatsMask = {
            "00\" & Separator & ">L<LL\" & Separator & "0000",
            "00\" & Separator & "00\" & Separator & "0000",
            "00\" & Separator & "00\" & Separator & "0000",
            "0000\" & Separator & "00\" & Separator & "00"}

    End Sub

    Private Sub ShowCaladar()
        ' The start position is kept for the placement below and for the timer's move check.
        mOriginalPos = Me.PointToScreen(New Point(0, 0))
        mTimerCheckMove.Start()

        mCreatingCalader = True
        AddHandler mFrm.DateSelected, AddressOf DateSelected
        With mFrm
            ' Shown fully transparent first so it does not appear at its old place before being
            ' moved.
            .Opacity = 0
            .Show(Me)
            .PointToClient(mOriginalPos)

            If ShowCalandarOver Then
                ' Above the control with a 2-pixel gap.
                .Top = mOriginalPos.Y - 2 - .Height
            Else
                ' Below the control with a 2-pixel gap.
                .Top = mOriginalPos.Y + Height + 2

            End If
            If ShowCalandarRightAlinged Then
                ' Lines up the right edges of the popup and the control.
                .Left = mOriginalPos.X + Width - .Width
            Else
                .Left = mOriginalPos.X
            End If
            If Me.Value = mNullDate Then
                ' With no date the calendar opens on today.
                .mcPoPupCalendar.SelectionStart = Now
            End If
            ' Example: control at screen Y 500, height 20, popup height 160: Top is 522, and with
            ' the working area ending at 600 the bottom 682 overflows, so Top becomes 440. Only
            ' the bottom edge is clamped.
            If .Top + .Height > Screen.FromControl(Me).WorkingArea.Y + Screen.FromControl(Me).WorkingArea.Height Then
                .Top = Screen.FromControl(Me).WorkingArea.Y + Screen.FromControl(Me).WorkingArea.Height - .Height
            End If
            .Opacity = 100
            .Visible = True
        End With
        mCreatingCalader = False
    End Sub
#End Region

#Region "Code Editeur"

    Private Sub ShowPopupButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPopupCalendar.Click
        ' A click toggles the popup.
        If CheckCalandarShowed() Then
            mFrmClose()
        Else
            ShowCaladar()
        End If
    End Sub

    ''' <summary>
    ''' The popup is disposed with the control and the reference dropped.
    ''' </summary>
    Private Sub ucDropDownCalandar_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If IsNothing(mFrm) = False Then
            If mFrm.Disposing = False And mFrm.IsDisposed = False Then
                RemoveHandler mFrm.DateSelected, AddressOf DateSelected
                mFrm.Dispose()
            End If
            mFrm = Nothing
        End If
    End Sub

    Private Sub ucDropDownCalandar_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        Me.mskCalandarText.Enabled = Me.Enabled
        ' MyDefaultColors is reset to the window colour, which LostFocus then applies as the
        ' background.
        Me.MyDefaultColors = SystemColors.Window
    End Sub

    Private Sub ucDropDownCalandar_GotFocus(sender As Object, e As EventArgs) Handles mskCalandarText.GotFocus
        ' On retourne aux informations de saisies
        If m_Read_Only = False Then

            TextChangedinternal = True
            ' The mask is switched before SetDateText so text laid out in the edit format fits it.
            mskCalandarText.Mask = FormatsMask(g_DateEditFormat)
            CurrentFormat = g_DateEditFormat
            SetDateText()
            TextChangedinternal = False
            ' Highlights the control while it is being edited.
            Me.BackColor = g_DisplayColors.SelectedColor

        End If
        ' backspace l'effaces
        Me.mskCalandarText.SelectAll()
    End Sub


    Private Sub ucDropDownCalandar_KeyDown(sender As Object, e As KeyEventArgs) Handles mskCalandarText.KeyDown, mFrm.KeyDown, Me.KeyDown
    End Sub

    Private Const WM_CHAR As Integer = &H102
    ''' <summary>
    ''' A character typed in the box (WM_CHAR) reaches the KeyPress handler here, before the masked
    ''' box takes it: Mono's masked box raises no KeyPress event. A handled key goes no further.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
        If m.Msg = WM_CHAR AndAlso mskCalandarText.Focused Then
            Dim e As New KeyPressEventArgs(ChrW(m.WParam.ToInt32))
            ucDropDownCalandar_KeyPress(mskCalandarText, e)
            If e.Handled Then Return True
        End If
        Return MyBase.ProcessKeyPreview(m)
    End Function

    Private Sub ucDropDownCalandar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If m_Read_Only = False Then
            ' Lower-cased, so a shifted letter triggers the same shortcut.
            Dim Charactere As String = e.KeyChar.ToString.ToLower()
            ' A shortcut letter applies only with the caret at the start or a box holding just
            ' separators and blanks; elsewhere letters go to CreateDate, as when typing a month
            ' name.
            If Charactere = "t" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                ' Dates come from the database server's clock via GetCurrentDateTime, time of day
                ' included; KeepHours decides whether Value shows that time.
                Me.Value = G_DBConnection.GetCurrentDateTime() ' Today
                e.Handled = True
            ElseIf Charactere = "a" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddDays(14) ' Today() + 2 Semaines
                e.Handled = True
            ElseIf Charactere = "b" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddMonths(1) ' Today() + 1 Mois
                e.Handled = True
            ElseIf Charactere = "c" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddMonths(6) ' Today() + 6 Mois
                e.Handled = True
            ElseIf Charactere = "d" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddMonths(18) ' Today() + 18 Mois
                e.Handled = True
            ElseIf Charactere = "e" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddYears(1) ' Today() + 1 Année 
                e.Handled = True
            ElseIf Charactere = "f" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddYears(2) ' Today() + 2 Année 
                e.Handled = True
            ElseIf Charactere = "g" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddYears(3) ' Today() + 3 Année 
                e.Handled = True
            ElseIf Charactere = "h" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddYears(4) ' Today() + 4 Année 
                e.Handled = True
            ElseIf Charactere = "z" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddMonths(11) ' Today() + 11 Mois
                e.Handled = True
            ElseIf Charactere = "s" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddDays(7) ' Today() + 7 Jours
                e.Handled = True
            ElseIf Charactere = "m" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                Me.Value = G_DBConnection.GetCurrentDateTime().AddDays(1) ' Today() + 1 Jour
                e.Handled = True
            ElseIf Charactere = "y" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                ' January 1 of tomorrow's year, so on the last day of a year it gives January 1 of
                ' the next year.
                Me.Value = DateSerial(G_DBConnection.GetCurrentDateTime().AddDays(1).Year, 1, 1) '1er Janvier 
                e.Handled = True
            ElseIf TypeOf Me.ParentForm Is BelmeRen.EvrorenForm _
                AndAlso Charactere = "l" And (mskCalandarText.SelectionStart = 0 Or mskCalandarText.Text.Replace(Separator, String.Empty).Trim.IsNullOrEmpty) Then
                ' Reads back the date UpdateSaveDate stored for the user of the EvrorenForm.
                Me.Value = G_DBConnection.GetDataScalar("SELECT LastDate FROM UserDate WHERE FKEmployer = " & CType(Me.ParentForm, BelmeRen.EvrorenForm).m_user.ID, mNullDate)
                e.Handled = True
            Else
                ' Backspace is left to the masked box; KeyUp then clears Value if the box is
                ' empty.
                If Charactere = Chr(8) Then
                    e.Handled = False
                Else
                    ' Any other character is applied by CreateDate, whose result decides whether
                    ' the box still receives it.
                    e.Handled = CreateDate(Charactere)
                End If

            End If

            If e.Handled Then
                ' The character is blanked; ProcessKeyPreview keeps a handled key from the box.
                e.KeyChar = ChrW(0)
            End If
        End If

    End Sub

    Private Sub ucDropDownCalandar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If IsNothing(Value) Then
            Value = mNullDate
        End If
        If IsDBNull(Value) Then
            Value = mNullDate
        End If
        ' Year 1, the default Date, is treated as no date.
        If Value.Year = 1 Then
            Value = mNullDate
        End If
        ' Snapshot of the value the control held when it loaded.
        LoadedWithValue = Value
        ' This list must match the shortcuts in KeyPress. "l" is added only on a EvrorenForm,
        ' where it works.
        Dim ToolTip1_Text As String = "t = Aujourd'hui" & vbNewLine &
            "z = Aujourd'hui + Mois 11" & vbNewLine &
            "h = Aujourd'hui + Années 4" & vbNewLine &
            "g = Aujourd'hui + Années 3" & vbNewLine &
            "f = Aujourd'hui + Années 2" & vbNewLine &
            "e = Aujourd'hui + Année 1" & vbNewLine &
            "d = Aujourd'hui + Mois 18" & vbNewLine &
            "c = Aujourd'hui + Mois 6" & vbNewLine &
            "b = Aujourd'hui + Mois 1" & vbNewLine &
            "a = Aujourd'hui + Jours 14" & vbNewLine &
            "s = Aujourd'hui + Jours 7" & vbNewLine &
            "m = Aujourd'hui + Jours 1" & vbNewLine &
            "y = 1 Janvier de l'année courante"
        If TypeOf Me.ParentForm Is BelmeRen.EvrorenForm Then
            ToolTip1_Text &= vbNewLine & "l = Dernière date utilisé"
        End If
        ' The shortcut list is shown as the drop-down button's tooltip.
        ToolTip1.SetToolTip(Me.lblPopupCalendar, ToolTip1_Text)
    End Sub

    Private Sub ucDropDownCalandar_LostFocus(sender As Object, e As EventArgs) Handles MyBase.LostFocus, mskCalandarText.LostFocus

        ' Handles focus loss of both the control and the text box.
        If m_Read_Only = False Then

            TextChangedinternal = True

            ' Sauf si la date a déjà pris le focus on revient dans le mode affichage (éviter a/m/j - 0D lors du sort focus du ucDropDownCalandar).
            If Me.Focused = False And mskCalandarText.Focused = False Then
                mskCalandarText.Mask = FormatsMask(g_DateDisplayFrormat)
                CurrentFormat = g_DateDisplayFrormat
            End If
            ' Rewrites the text from mValue, which discards unfinished input such as "12-__-____".
            SetDateText()
            TextChangedinternal = False
            ' Restores the background saved in MyDefaultColors.
            Me.BackColor = MyDefaultColors


        End If

    End Sub

    Private Sub FormatMaskedText(ByVal Day As String, ByVal Month As String, ByVal Year As String)

        ' No separators are written because the mask supplies them as literals; "_" blanks become
        ' spaces, the mask's empty positions, and a format not listed writes nothing.
        Select Case CurrentFormat
            Case EvrorenDateFormat.JJ_MMM_AAAA
                Me.mskText = Day.Replace("_", " ") & Month.Replace("_", " ") & Year.Replace("_", " ")
            Case EvrorenDateFormat.JJ_mm_AAAA
                Me.mskText = Day.Replace("_", " ") & Month.Replace("_", " ") & Year.Replace("_", " ")
            Case EvrorenDateFormat.AAAA_mm_JJ
                Me.mskText = Year.Replace("_", " ") & Month.Replace("_", " ") & Day.Replace("_", " ")
            Case EvrorenDateFormat.mm_JJ_AAAA
                Me.mskText = Month.Replace("_", " ") & Day.Replace("_", " ") & Year.Replace("_", " ")
        End Select


    End Sub

    ''' <summary>
    ''' Writes the fields, puts the caret at the given position without a selection, and marks the
    ''' key handled through the ByRef flag.
    ''' </summary>
    Private Sub FormatMaskedTextAndSelectCalandarAndSetRetour(ByVal Day As String, ByVal Month As String, ByVal Year As String, ByVal selectStartPosition As Integer, ByRef retour As Boolean)
        FormatMaskedText(Day, Month, Year)
        mskCalandarText.Select(selectStartPosition, 0)
        retour = True

    End Sub

#End Region

End Class
