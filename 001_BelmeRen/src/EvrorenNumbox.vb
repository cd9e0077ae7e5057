' A WinForms TextBox that holds a Decimal amount, shows it with a display format and optional
' symbols, and can take its sign from two clickable image labels instead of a typed minus.
' KeyPress filters keystrokes, TextChanged parses the resulting text back into Value, and the
' Value setter writes formatted text and raises ValueChanged and ValueChange. These handlers share
' the InternalModif flag, which stops the setter from rewriting text the user is typing. Focus
' handlers swap the text format and back color, and a ValueChange handler draws a red frame behind
' the box when the amount is negative or the minus label is selected.
Imports Evroren
Public Class EvrorenNumbox
    Inherits System.Windows.Forms.TextBox
    Implements ITabOnEnterPossible
    ''' <summary>
    ''' Holds the signed amount when AfficherSigne is Aucun; in any other mode the Value setter
    ''' stores only the magnitude here, and the sign lives in m_SigneIndex.
    ''' </summary>
    Private m_value As Decimal = 0
    Private InternalModif As Boolean = False
    Public Event ValueChanged As System.EventHandler
    Public MyStatus As e_ControlStatus = e_ControlStatus.Normal
    ''' <summary>
    ''' The back color that LostFocus restores after the focus highlight; SetBackColor and
    ''' BackColorString keep it in step with colors set through them.
    ''' </summary>
    Private MyDefaultColors As Color = Me.BackColor
    Private m_TabOnEnter As Boolean = True


    Private HasFocus As Boolean = False
    Private lblCarreRouge As New Label
    Private ToolTipPlus As New ToolTip
    Private WithEvents lblPlus As New Label
    Private WithEvents lblMoin As New Label
    Property GLCode As Integer

    Property FKGLConfigurationPayeTypeCompte As Integer

    Property dataColumnName As String


    Public Enum eAfficherSigne
        Aucun = 0
        OuiPlus = 1
        OuiMoin = 2
        Automatic = 3
    End Enum
    Private Enum eSigneIndex
        plus = 0
        moin = 1
    End Enum
    ''' <summary>
    ''' Sign multipliers indexed by eSigneIndex: plus gives 1 and moin gives -1, so the getters
    ''' return m_value times one of them, e.g. 40 with moin reads as -40.
    ''' </summary>
    Private m_SigneValue() As Integer = {1, -1}
    Private m_SigneIndex As eSigneIndex = eSigneIndex.plus
    Private m_AfficherSigne As eAfficherSigne

    Property TabOnEnter() As Boolean Implements ITabOnEnterPossible.TabOnEnter
        Get
            Return m_TabOnEnter
        End Get
        Set(value As Boolean)
            m_TabOnEnter = value
        End Set
    End Property
    Property SetBackColor As Color
        Get
            Return Me.BackColor
        End Get
        Set(Value As Color)
            Me.BackColor = Value
            MyDefaultColors = Value
        End Set
    End Property
    ''' <summary>
    ''' The text is "A,R,G,B,style", with the font style as its number; e.g. setting "255,0,0,0,1"
    ''' gives opaque black in bold. Four fields change only the color, and fewer than four change
    ''' nothing.
    ''' </summary>
    Property ForeColorString As String
        Get
            Return Me.ForeColor.A.ToString & "," & Me.ForeColor.R.ToString & "," & Me.ForeColor.G.ToString & "," & Me.ForeColor.B.ToString & "," & Me.Font.Style
        End Get
        Set(Value As String)
            If IsNothing(Value) = False Then
                Dim items() As String = Value.Split(",")
                If items.Length > 3 Then
                    Me.ForeColor = Color.FromArgb(items(0), items(1), items(2), items(3))
                End If
                If items.Length > 4 Then
                    Me.Font = New Font(Me.Font.Name, Me.Font.Size, CType(items(4), FontStyle))
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same A,R,G,B text as ForeColorString but has no style field; a color set here also
    ''' becomes the one LostFocus restores.
    ''' </summary>
    Property BackColorString As String
        Get
            Return Me.BackColor.A.ToString & "," & Me.BackColor.R.ToString & "," & Me.BackColor.G.ToString & "," & Me.BackColor.B.ToString
        End Get
        Set(Value As String)
            If IsNothing(Value) = False Then
                Dim items() As String = Value.Split(",")
                If items.Length > 3 Then
                    Me.BackColor = Color.FromArgb(items(0), items(1), items(2), items(3))
                    MyDefaultColors = Me.BackColor
                End If
            End If
        End Set
    End Property

    Property AllowNegative As Boolean
    Property SymbolAfter As String = ""
    Property SymbolBefore As String = ""
    Property SelectAllOnFocus As Boolean = True
    Property DisplayFormat As String = "#,###,###,##0.00"

    ''' <summary>
    ''' Used only to round typed input in TextChanged; the number of decimals shown comes from
    ''' DisplayFormat.
    ''' </summary>
    Property DecimalPrecision As Integer = 2


    ''' <summary>
    ''' The getter applies the sign multiplier. The setter does nothing when the signed amount is
    ''' unchanged, so equal assignments raise no events.
    ''' </summary>
    Property Value() As Decimal
        Get
            Return m_value * m_SigneValue(m_SigneIndex)
        End Get

        Set(ByVal Value As Decimal)
            ' With no sign labels, m_value takes the value as given, negative included, and the
            ' text shows it with its minus.
            If m_AfficherSigne = EvrorenNumbox.eAfficherSigne.Aucun Then
                If m_value <> Value Then
                    m_value = Value
                    If Me.InternalModif = False Then
                        Me.Text = Me.SymbolBefore & Value.ToString(Me.DisplayFormat) & Me.SymbolAfter
                    End If
                    RaiseEvent ValueChanged(Me, New System.EventArgs())
                    onValueChange()
                End If
            Else
                ' In sign mode, e.g. setting -12.5 stores 12.5, selects moin, lights the minus
                ' image and shows "12.50", so the text always holds the magnitude.
                If m_value * m_SigneValue(m_SigneIndex) <> Value Then
                    ' Zero leaves m_SigneIndex as it was, so a cleared amount keeps the current
                    ' sign for the next one typed.
                    If Value = 0 Then
                        m_value = 0
                    ElseIf Value < 0 Then
                        m_value = -Value
                        m_SigneIndex = EvrorenNumbox.eSigneIndex.moin
                        setImages(False)
                    Else
                        m_value = Value
                        m_SigneIndex = EvrorenNumbox.eSigneIndex.plus
                        setImages(True)
                    End If

                    If Me.InternalModif = False Then
                        Me.Text = Me.SymbolBefore & m_value.ToString(Me.DisplayFormat) & Me.SymbolAfter
                    End If
                    RaiseEvent ValueChanged(Me, New System.EventArgs())
                    onValueChange()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Object wrapper for data binding. Reads return the signed Decimal, and writes go through
    ''' EvrorenCDec and then the Value setter, so formatting and both events still apply.
    ''' </summary>
    Property BindableValue() As Object
        Get
            Return m_value * m_SigneValue(m_SigneIndex)
        End Get

        Set(ByVal Value As Object)
            Me.Value = mEvroren.EvrorenCDec(Value)
        End Set
    End Property

    Property ChangeColorOnFocus As Boolean = True
    ''' <summary>
    ''' Clears every existing binding first, so after this call the control has just the one binding
    ''' given.
    ''' </summary>
    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If IsNothing(Me.DataBindings) = False Then
            Me.DataBindings.Clear()
        End If


        Me.DataBindings.Add(PorpertyName, Datasource, Datamember)
    End Sub

    Public Event ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal)

    ''' <summary>
    ''' Sends the signed Value. The control's own handler of ValueChange updates the red frame, so
    ''' overriding this without calling the base version stops that update.
    ''' </summary>
    Protected Overridable Sub onValueChange()
        RaiseEvent ValueChange(Me, Value)
    End Sub
    ''' <summary>
    ''' Disposes the sign labels, frame label and tooltip; lblCarreRouge may have been moved onto
    ''' the container, and this removes it from there too.
    ''' </summary>
    Private Sub EvrorenNumbox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If IsNothing(lblPlus) = False Then
            lblPlus.Dispose()
            lblPlus = Nothing
        End If
        If IsNothing(lblMoin) = False Then
            lblMoin.Dispose()
            lblMoin = Nothing
        End If
        If IsNothing(lblCarreRouge) = False Then
            lblCarreRouge.Dispose()
            lblCarreRouge = Nothing
        End If
        If IsNothing(ToolTipPlus) = False Then
            ToolTipPlus.Dispose()
            ToolTipPlus = Nothing
        End If
    End Sub
    Private Sub InternalOnKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Stays True until InternalTextChanged ends, so the Value setter does not rewrite Text and
        ' move the caret while the user is typing. A key that leaves Text unchanged clears it here.
        InternalModif = True
        Dim AvailableKey As String = "-0123456789,."
        ' In sign mode, "-" and "+" only switch the selected sign label and never reach the text.
        If m_AfficherSigne <> EvrorenNumbox.eAfficherSigne.Aucun AndAlso e.KeyChar = "-" Then
            lblMoin_Click(Nothing, Nothing)
            e.Handled = True
            InternalModif = False
        ElseIf m_AfficherSigne <> EvrorenNumbox.eAfficherSigne.Aucun AndAlso e.KeyChar = "+" Then
            lblPlus_Click(Nothing, Nothing)
            e.Handled = True
            InternalModif = False
        ElseIf AvailableKey.IndexOf(e.KeyChar) > -1 Or e.KeyChar = Chr(8) Then
            ' A point typed into an empty box becomes "0." with the caret after it; setting Text
            ' here runs TextChanged at once.
            If Me.Text.ToString.Trim = String.Empty And e.KeyChar = "." Then
                Me.Text = "0."
                Me.SelectionStart = 2
                e.Handled = True
            End If

            ' And binds tighter than Or, so a key is blocked when it is a second separator, a
            ' second minus, or any minus while AllowNegative is off.
            If (Text.Contains(".") Or Text.Contains(",")) And (e.KeyChar = "." Or e.KeyChar = ",") Or Me.Text.Contains("-") And e.KeyChar = "-" Or e.KeyChar = "-" And Not AllowNegative Then
                e.Handled = True
                InternalModif = False
            End If
            ' A backspace with nothing before the caret changes no text either.
            If e.KeyChar = Chr(8) And SelectionStart = 0 And SelectionLength = 0 Then
                InternalModif = False
            End If
            ' Runs before the key reaches the text, so ValueChange here carries the amount from
            ' before the keystroke.
            onValueChange()
        Else

            InternalModif = False
            e.Handled = True
        End If
    End Sub
    Private Sub InternalTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Dim TextToConvert As String = Me.Text, DecValue As Decimal = 0
        ' A minus typed anywhere but first is moved to the front. Assigning Text runs TextChanged
        ' again on the rebuilt text, while this pass goes on with the copy taken above.
        If Me.Text.IndexOf("-"c) > 0 Then
            Me.Text = "-" + Me.Text.Replace("-", "")
        End If

        If SymbolAfter.Length > 0 Then
            TextToConvert = TextToConvert.Replace(SymbolAfter, "")
        End If
        If SymbolBefore.Length > 0 Then
            TextToConvert = TextToConvert.Replace(SymbolBefore, "")
        End If
        ' Text that is not a number (the box's own "1,234.50", its comma made a point) and any
        ' exception during conversion leave Value at its previous amount.
        Try
            DecValue = mEvroren.EvrorenCDec(TextToConvert.Replace(" ", "").Replace(",", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).Replace(".", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator), m_value)


            ' Rounds to DecimalPrecision with Math.Round's default midpoint-to-even rule, e.g.
            ' 2.345 becomes 2.34 at precision 2.
            DecValue = mEvroren.EvrorenCDec(Math.Round(DecValue, DecimalPrecision))
            ' In sign mode the typed digits are a magnitude and the selected label supplies the
            ' sign, e.g. "12" with minus selected becomes -12.
            DecValue = DecValue * m_SigneValue(m_SigneIndex)
            If DecValue <> Me.Value Then
                Me.Value = DecValue
            End If


        Catch
        End Try

        ' Clears the flag that KeyPress set, whether or not the text converted.
        InternalModif = False
    End Sub

    Private Sub InternalGotFocuse(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        InternalModif = True
        ' Value already carries the sign, so multiplying by it again shows the magnitude: 5 with
        ' moin gives -5 times -1, so "5.00". Symbols are left off while editing.
        Me.Text = (Me.Value * m_SigneValue(m_SigneIndex)).ToString(Me.DisplayFormat)
        ' HasFocus makes the next MouseDown select all, since the click that gives focus would
        ' otherwise just place the caret.
        If Me.SelectAllOnFocus = True Then
            HasFocus = True
        End If
        InternalModif = False
        If Me.ChangeColorOnFocus = True Then
            Me.BackColor = g_DisplayColors.SelectedColor
        End If
    End Sub
    Private Sub InternalLostFocuse(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Text that is neither formatted zero, the formatted Value nor empty is reformatted with
        ' its symbols. The flag stops the Value setter from overwriting it during the TextChanged
        ' this causes.
        If Text <> Me.SymbolBefore & mEvroren.EvrorenCDec(0).ToString(Me.DisplayFormat) & Me.SymbolAfter And Text <> Me.SymbolBefore & Me.Value().ToString(Me.DisplayFormat) & Me.SymbolAfter And Text <> "" Then
            InternalModif = True
            Me.Text = Me.SymbolBefore & mEvroren.EvrorenCDec(Text.Replace(" ", "").Replace(",", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).Replace(".", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)).ToString(Me.DisplayFormat) & Me.SymbolAfter
            InternalModif = False
        ElseIf Text = "" Then
            Value = 0
        End If
        If Me.ChangeColorOnFocus = True Then
            Me.BackColor = MyDefaultColors
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        ' Builds the sign labels hidden; they appear only when AfficherSigne is set to a mode that
        ' shows them.
        LoadSigne()


    End Sub
    Private Sub LoadSigne()
        lblPlus.Visible = False
        lblMoin.Visible = False
        m_SigneIndex = EvrorenNumbox.eSigneIndex.plus
        With lblPlus
            .Name = "lblPlus"
            .AutoSize = False
            .Top = -1
            .Left = 1
            ' Label heights follow the control's height at construction, and nothing here resizes
            ' them later.
            .Height = Me.Height - 2
            .Width = 28

            .Image = Global.BelmeRen.My.Resources.Resources.G_Add
            .Parent = Me
            .BringToFront()
            .Enabled = True
        End With

        With lblMoin
            .Name = "lblMoin"
            .AutoSize = False
            .Top = lblPlus.Top
            .Left = lblPlus.Left + lblPlus.Width + 1
            .Height = Me.Height - 2
            .Width = 28

            .Image = Global.BelmeRen.My.Resources.Resources.Minus_Disable
            .Parent = Me
            .BringToFront()

            .Enabled = True
        End With
        ' Tooltips for the two sign labels.
        ToolTipPlus.SetToolTip(lblPlus, "Débit")
        ToolTipPlus.SetToolTip(lblMoin, "Crédit")
    End Sub
    Private Sub lblMoin_Click(sender As System.Object, e As System.EventArgs) Handles lblMoin.Click
        ' A ReadOnly box ignores sign changes, both from clicks and from the "-" and "+" keys.
        If Me.ReadOnly = False Then
            Me.setImages(False)
            ' The image is always refreshed, but events fire only when the sign really changes,
            ' flipping Value without touching m_value or Text, e.g. 40 becomes -40.
            If m_SigneIndex <> EvrorenNumbox.eSigneIndex.moin Then
                m_SigneIndex = EvrorenNumbox.eSigneIndex.moin
                RaiseEvent ValueChanged(Me, New System.EventArgs())
                onValueChange()
            End If
        End If
    End Sub
    Private Sub lblPlus_Click(sender As System.Object, e As System.EventArgs) Handles lblPlus.Click
        If Me.ReadOnly = False Then
            Me.setImages(True)
            If m_SigneIndex <> EvrorenNumbox.eSigneIndex.plus Then
                m_SigneIndex = EvrorenNumbox.eSigneIndex.plus
                RaiseEvent ValueChanged(Me, New System.EventArgs())
                onValueChange()
            End If
        End If
    End Sub
    Private Sub setImages(ActivePlus As Boolean)
        If ActivePlus = True Then
            lblMoin.Image = Global.BelmeRen.My.Resources.Resources.Minus_Disable
            lblPlus.Image = Global.BelmeRen.My.Resources.Resources.G_Add
        Else
            lblMoin.Image = Global.BelmeRen.My.Resources.Resources.Minus
            lblPlus.Image = Global.BelmeRen.My.Resources.Resources.G_Add_Disable
        End If
    End Sub
    Property AfficherSigne() As eAfficherSigne
        Get
            Return m_AfficherSigne
        End Get
        Set(ByVal Value As eAfficherSigne)
            m_AfficherSigne = Value
            ' Automatic has no case here, so it only stores the mode: labels keep their
            ' visibility, but KeyPress and the Value setter still treat it as sign mode.
            Select Case m_AfficherSigne
                Case eAfficherSigne.Aucun
                    m_SigneIndex = EvrorenNumbox.eSigneIndex.plus
                    lblPlus.Visible = False
                    lblMoin.Visible = False
                    ' The index is already plus here, so the click only refreshes the images;
                    ' ValueChanged and ValueChange are then raised once explicitly. Going from
                    ' OuiMoin to Aucun turns a Value of -5 into 5.
                    lblPlus_Click(Nothing, Nothing)
                    RaiseEvent ValueChanged(Me, New System.EventArgs())
                    onValueChange()
                Case eAfficherSigne.OuiPlus
                    m_SigneIndex = EvrorenNumbox.eSigneIndex.plus
                    lblPlus.Visible = True
                    lblMoin.Visible = True
                    lblPlus_Click(Nothing, Nothing)
                    RaiseEvent ValueChanged(Me, New System.EventArgs())
                    onValueChange()
                Case eAfficherSigne.OuiMoin
                    m_SigneIndex = EvrorenNumbox.eSigneIndex.moin
                    lblPlus.Visible = True
                    lblMoin.Visible = True
                    lblMoin_Click(Nothing, Nothing)
                    RaiseEvent ValueChanged(Me, New System.EventArgs())
                    onValueChange()
            End Select
            Me.Refresh()
        End Set
    End Property
    Private Sub MouseEnter_Button(sender As System.Object, e As System.EventArgs) Handles lblPlus.MouseEnter, lblMoin.MouseEnter
        ' Shows an arrow over the sign labels instead of the text box cursor.
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub MouseLeave_Button(sender As System.Object, e As System.EventArgs) Handles lblPlus.MouseLeave, lblMoin.MouseLeave
        Me.Cursor = Me.DefaultCursor
    End Sub

    Private Sub EvrorenNumbox_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles Me.ValueChange
        ' For a NumboxControlEdit nothing is done. Otherwise the frame shows for a negative
        ' m_value, which is possible only in Aucun mode, or for the minus sign, even when the
        ' amount is zero.
        If TypeOf Me Is NumboxControlEdit Then
        ElseIf m_value < 0 Or m_SigneIndex = EvrorenNumbox.eSigneIndex.moin Then
            With lblCarreRouge
                .Name = "lblCarreRouge"
                .AutoSize = False
                ' The red label is two pixels larger than the box and sits one pixel up and left
                ' of it, behind it in the same container, so a one-pixel red border shows around
                ' the box and moves with the same anchors.
                .Location = Me.Location + New Size(-1, -1)
                .Size = Me.Size + New Size(2, 2)
                .Anchor = Me.Anchor
                .BackColor = Color.Red
                .Parent = Me.Parent
                .SendToBack()
                .Enabled = True
                .Visible = True
            End With
            Me.BringToFront()
        Else
            ' Hiding the frame and moving it back into the control takes it out of the container.
            lblCarreRouge.Visible = False
            lblCarreRouge.Parent = Me
        End If


    End Sub

    Private Sub EvrorenNumbox_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Only the first click after focus selects all text; clearing HasFocus lets later clicks
        ' place the caret normally.
        If HasFocus = True AndAlso SelectAllOnFocus Then
            Me.Focus()
            Me.SelectAll()
            HasFocus = False
        End If
    End Sub

End Class
