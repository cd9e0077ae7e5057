''' <summary>
''' A user control that hosts EvrorenForm windows as borderless child forms. With one form docked,
''' the form sits directly on the control and the tab strip stays hidden; once a second form
''' arrives, each form gets its own tab page. DocMe takes a form in and decides where to parent it
''' from the current page count. UndockMe, RemoveTab, CloseThisTab and the close handlers undo that,
''' and fall back to direct hosting when one page is left. CurrentTabIndex and PreviousTabIndex,
''' kept by the SelectedIndexChanged handler, let a removal return to the last viewed tab, and
''' SetMyMinSizeTo then grows the parent form's minimum size to fit the hosted forms.
''' </summary>
Public Class EvrorenDockTabcontrol

    ''' <summary>
    ''' Index of the tab last right-clicked, or -1 when the click missed every tab header or a menu
    ''' action has already used it.
    ''' </summary>
    Dim CurrentTabMenu As Integer = 0
    ''' <summary>
    ''' Selection history used on removal to return to the tab viewed before the current one; it is
    ''' only updated while more than one tab exists.
    ''' </summary>
    Dim PreviousTabIndex As Integer = 0
    Dim CurrentTabIndex As Integer = 0
    ''' <summary>
    ''' Form parented straight to this control while only one form is docked; after a second form is
    ''' docked it is replaced by a blank EvrorenForm so that SetMyMinSizeTo still has a form to
    ''' read.
    ''' </summary>
    Dim MainWindow As EvrorenForm
    Dim Tab_Frm As Dictionary(Of EvrorenForm, TabPage) = New Dictionary(Of EvrorenForm, TabPage)

    ''' <summary>
    ''' Wired to MouseDown, so the tab under a right-click is recorded before the page's context
    ''' menu opens and its items act on it.
    ''' </summary>
    Private Sub TabControl1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CurrentTabMenu = TabClicked(e.Location)
        End If
    End Sub

    Public Sub selectedTab(ByVal Tab As TabPage)
        TabControl1.SelectedTab = Tab
    End Sub

    Public Sub UpdateHistoriqueData()
        ' Calls through only while the form is set and neither disposing nor disposed, so a
        ' refresh after that form has closed does nothing.
        If Not IsNothing(frmHistorique) AndAlso Not frmHistorique.Disposing AndAlso Not frmHistorique.IsDisposed Then
            frmHistorique.UpdateMyData()
        End If
    End Sub
    Public Sub UpdateConsultationFicheClient()
        If Not IsNothing(frmConsultationFicheClient) AndAlso Not frmConsultationFicheClient.Disposing AndAlso Not frmConsultationFicheClient.IsDisposed Then
            frmConsultationFicheClient.UpdateMyData()
        End If
    End Sub
    Public Property frmHistorique As EvrorenForm
    Public Property frmConsultationFicheClient As EvrorenForm
    Public Sub DocMe(ByVal FRM As EvrorenForm)
        Dim i As Integer = 0
        Try
            ' A form already docked is left alone; only the minimum size is recalculated below.
            If Not FRM.InTab Then
                ' Cross-thread branch: every property change and the Show go through FRM.Invoke;
                ' unlike the other branch it adds no tab image and registers no parent activation
                ' handlers.
                If FRM.InvokeRequired Then
                    Dim TP As TabPage = New TabPage(FRM.TextOnglet)
                    FRM.InTab = True
                    FRM.Invoke(New g_SetFormBorderStyle(AddressOf InvokeSetFormBorderStyle), FRM, FormBorderStyle.None)
                    FRM.Invoke(New g_SetFormBool(AddressOf InvokeFormTopLevel), FRM, False)
                    FRM.Invoke(New g_SetControlDock(AddressOf InvokeSetControlDock), FRM, DockStyle.Fill)

                    ' Example: docking A with no pages parents A to this control and adds an empty
                    ' page with tabs hidden; docking B then sees one page, moves A into page 0 and
                    ' B into a new page 1, and shows the tabs.
                    If TabControl1.TabPages.Count = 0 Then
                        TabControl1.Visible = False
                        FRM.Invoke(New g_SetControlControl(AddressOf InvokeSetControlParent), FRM, Me)
                        MainWindow = FRM
                    ElseIf TabControl1.TabPages.Count = 1 Then
                        TabControl1.Visible = True
                        MainWindow.Invoke(New g_SetControlControl(AddressOf InvokeSetControlParent), MainWindow, TabControl1.TabPages(0))
                        MainWindow = New EvrorenForm
                        FRM.Invoke(New g_SetControlControl(AddressOf InvokeSetControlParent), FRM, TP)
                    Else
                        FRM.Invoke(New g_SetControlControl(AddressOf InvokeSetControlParent), FRM, TP)
                    End If
                    TabControl1.TabPages.Add(TP)
                    ' Pending window messages are processed after the page is added, before it is
                    ' selected and the form shown.
                    Application.DoEvents()
                    If TabControl1.Visible Then TabControl1.SelectedTab = TP
                    FRM.Invoke(New g_SetForm(AddressOf InvokeFormShow), FRM)
                    TP.ContextMenuStrip = ContextMenuStrip2


                Else
                    Dim TP As TabPage = New TabPage(FRM.TextOnglet)
                    FRM.InTab = True
                    FRM.TopLevel = False
                    FRM.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    FRM.Dock = DockStyle.Fill
                    If TabControl1.TabPages.Count = 0 Then
                        TabControl1.Visible = False
                        ' addEvents is called on every path so each docked form follows the parent
                        ' form's activation and deactivation.
                        FRM.Parent = Me
                        addEvents(FRM)
                        MainWindow = FRM
                    ElseIf TabControl1.TabPages.Count = 1 Then
                        TabControl1.Visible = True
                        MainWindow.Parent = TabControl1.TabPages(0)
                        MainWindow = New EvrorenForm
                        FRM.Parent = TP
                        addEvents(FRM)
                    Else
                        FRM.Parent = TP
                        addEvents(FRM)
                    End If
                    TabControl1.TabPages.Add(TP)


                    ' The image list is created on first use with 16x16, 32-bit images; each
                    ' form's icon is stored under the form's Name, which is the key the page's
                    ' ImageKey refers to.
                    Dim ImgList As ImageList
                    If TabControl1.ImageList Is Nothing Then
                        ImgList = New ImageList
                        ImgList.ImageSize = New Size(16, 16)
                        ImgList.ColorDepth = ColorDepth.Depth32Bit
                        ImgList.Images.Add(FRM.Name, FRM.Icon)
                        TabControl1.ImageList = ImgList
                    Else
                        TabControl1.ImageList.Images.Add(FRM.Name, FRM.Icon)
                    End If

                    ' Keeps the current header width and fixes the header height at 18 pixels.
                    TabControl1.ItemSize = New Size(TabControl1.ItemSize.Width, 18)
                    TP.ImageKey = FRM.Name
                    TP.BackColor = FRM.BackColor




                    System.Windows.Forms.Application.DoEvents()
                    If TabControl1.Visible Then TabControl1.SelectedTab = TP
                    FRM.Show()
                    TP.ContextMenuStrip = ContextMenuStrip2
                    ' Runs the form's activation logic once with no event arguments, as if the
                    ' parent form had just been activated.
                    FRM.ParentFrameActivated(Nothing, Nothing)

                End If
            End If
        Catch ex As Exception
            ' On any failure the error is written to the logger form, shown modally, and rethrown,
            ' so SetMyMinSizeTo below is skipped.
            g_frmErrorLogger.InsertLineText("<<<<<<<<<<<<<<<<<<<<<<<<<<<<<ERROR>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>")
            g_frmErrorLogger.InsertLineText("Message : " & ex.Message)
            If ex.InnerException IsNot Nothing Then
                g_frmErrorLogger.InsertLineText("InnerException.Message: " & ex.InnerException.Message)
            End If
            g_frmErrorLogger.InsertLineText("StackTrace: " & ex.StackTrace)
            g_frmErrorLogger.InsertLineText("<<<<<<<<<<<<<<<<<<<<<<<<<<<<<ERROR>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>")
            g_frmErrorLogger.Visible = False
            g_frmErrorLogger.ShowDialog()

            Throw ex
        End Try
        SetMyMinSizeTo()
    End Sub


    Public Sub CloseMe()

    End Sub

    ''' <summary>
    ''' Resets the parent's minimum to 1x1, then raises it to the largest need of any hosted form.
    ''' Need is the form's minimum plus the parent's frame around the hosting area. Example: parent
    ''' width 1000, page client width 980, form minimum width 600 gives a minimum width of 620.
    ''' MainWindow is measured against the parent's own client area.
    ''' </summary>
    Private Sub SetMyMinSizeTo()
        If Not ParentForm Is Nothing Then
            ParentForm.MinimumSize = New Size(1, 1)
        End If
        For Each TP As TabPage In TabControl1.TabPages
            If TP.Controls.Count > 0 Then
                ' The first control of a page is taken to be its docked form.
                Dim tpFrm As EvrorenForm = TP.Controls(0)
                If ParentForm.MinimumSize.Width < tpFrm.MinimumSize.Width + (ParentForm.Width - tpFrm.Parent.ClientRectangle.Width) Then
                    ParentForm.MinimumSize = New Size(tpFrm.MinimumSize.Width + (ParentForm.Width - tpFrm.Parent.ClientRectangle.Width), ParentForm.MinimumSize.Height)
                End If
                If ParentForm.MinimumSize.Height < tpFrm.MinimumSize.Height + (ParentForm.Height - tpFrm.Parent.ClientRectangle.Height) Then
                    ParentForm.MinimumSize = New Size(ParentForm.MinimumSize.Width, tpFrm.MinimumSize.Height + (ParentForm.Height - tpFrm.Parent.ClientRectangle.Height))
                End If
            End If
        Next

        Dim FRM As EvrorenForm = MainWindow
        If ParentForm.MinimumSize.Width < FRM.MinimumSize.Width + (ParentForm.Width - ParentForm.ClientRectangle.Width) Then
            ParentForm.MinimumSize = New Size(FRM.MinimumSize.Width + (ParentForm.Width - ParentForm.ClientRectangle.Width), ParentForm.MinimumSize.Height)
        End If
        If ParentForm.MinimumSize.Height < FRM.MinimumSize.Height + (ParentForm.Height - ParentForm.ClientRectangle.Height) Then
            ParentForm.MinimumSize = New Size(ParentForm.MinimumSize.Width, FRM.MinimumSize.Height + (ParentForm.Height - ParentForm.ClientRectangle.Height))
        End If

    End Sub

    ''' <summary>
    ''' Turns the form back into a sizable top-level window, unhooks it from the parent's activation
    ''' events, shows it and drops its page. Any exception is swallowed, and the minimum size is
    ''' recalculated either way.
    ''' </summary>
    Public Sub UndockMe(ByVal sender As Object, ByVal TabPageToDelete As TabPage)
        Try
            Dim FRM As EvrorenForm
            FRM = sender
            FRM.FirstPass = False
            FRM.InTab = False

            FRM.Parent = Nothing
            ' Handler removal is guarded because ParentForm may not be available at this point.
            Try
                RemoveHandler ParentForm.Activated, AddressOf FRM.ParentFrameActivated
                RemoveHandler ParentForm.Deactivate, AddressOf FRM.ParentFrameDeactivated
            Catch
            End Try
            FRM.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            FRM.TopLevel = True
            FRM.Dock = DockStyle.None
            FRM.Show()
            RemoveTab(TabPageToDelete)
        Catch
        End Try
        SetMyMinSizeTo()
    End Sub

    ''' <summary>
    ''' Finds the form's page itself: a page whose first control has the same Name, or an empty page
    ''' when the form is MainWindow, which is the single-form case where page 0 holds no form.
    ''' </summary>
    Public Sub UndockMe(ByVal sender As Object)
        Try
            Dim tab As TabPage
            Dim FRM As EvrorenForm
            FRM = sender
            FRM.FirstPass = False
            For Each item As TabPage In TabControl1.TabPages
                If item.Controls.Count = 0 Then
                    If FRM Is MainWindow Then tab = item
                ElseIf DirectCast(item.Controls(0), EvrorenForm).Name = FRM.Name Then
                    tab = item
                End If
            Next
            FRM.InTab = False

            FRM.Parent = Nothing
            Try
                RemoveHandler ParentForm.Activated, AddressOf FRM.ParentFrameActivated
                RemoveHandler ParentForm.Deactivate, AddressOf FRM.ParentFrameDeactivated
            Catch
            End Try
            FRM.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            FRM.TopLevel = True
            FRM.Dock = DockStyle.None
            FRM.Show()
            RemoveTab(tab)
        Catch
        End Try
        SetMyMinSizeTo()
    End Sub

    ''' <summary>
    ''' The selection handler is detached so that Remove and SelectTab do not rewrite the history.
    ''' Example: tabs 0 to 3, current 3, previous 1; removing 3 selects 1 and resets previous to 0.
    ''' Removing 0 instead shifts previous to 0 and current to 2.
    ''' </summary>
    Public Sub RemoveTab(ByVal TabPageToRemove As TabPage)
        Dim index As Integer = TabControl1.TabPages.IndexOf(TabPageToRemove)
        RemoveHandler TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged

        TabControl1.TabPages.Remove(TabPageToRemove)
        CurrentTabMenu = -1
        If index = CurrentTabIndex Then
            If index < PreviousTabIndex Then
                PreviousTabIndex -= 1
            End If
            CurrentTabIndex = PreviousTabIndex
            PreviousTabIndex = 0

            If TabControl1.TabCount > 0 Then TabControl1.SelectTab(CurrentTabIndex)
        Else
            If index < PreviousTabIndex Then
                PreviousTabIndex -= 1
            ElseIf index = PreviousTabIndex Then
                PreviousTabIndex = 0
            End If
            If index < CurrentTabIndex Then
                CurrentTabIndex -= 1
            End If
            TabControl1.SelectTab(CurrentTabIndex)
        End If
        AddHandler TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged

        ' Back to one page: its form returns to this control and the tabs are hidden. The now
        ' empty page is kept, so the next DocMe sees a count of 1 and moves the form back into it.
        If TabControl1.TabPages.Count = 1 Then
            Dim FRM As EvrorenForm
            FRM = TabControl1.TabPages(0).Controls(0)
            FRM.Parent = Me
            MainWindow = FRM
            TabControl1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same bookkeeping as RemoveTab, but it acts only when the page belongs to the control. The
    ''' collapse to one page runs before reselection and only when the remaining page holds a form.
    ''' </summary>
    Public Sub CloseThisTab(ByVal Tab As TabPage)
        Dim index As Integer = TabControl1.TabPages.IndexOf(Tab)
        If TabControl1.TabPages.Contains(Tab) Then
            RemoveHandler TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged

            TabControl1.TabPages.Remove(Tab)
            If TabControl1.TabPages.Count = 1 Then
                If TabControl1.TabPages(0).Controls.Count > 0 Then
                    Dim FRM As EvrorenForm
                    FRM = TabControl1.TabPages(0).Controls(0)
                    FRM.Parent = Me
                    MainWindow = FRM
                    TabControl1.Visible = False
                    FRM = Nothing
                End If
            End If
            If index = CurrentTabIndex Then
                If index < PreviousTabIndex Then
                    PreviousTabIndex -= 1
                End If
                CurrentTabIndex = PreviousTabIndex
                PreviousTabIndex = 0
                If TabControl1.TabCount > 0 Then
                    TabControl1.SelectTab(CurrentTabIndex)
                End If
            Else
                If index < PreviousTabIndex Then
                    PreviousTabIndex -= 1
                ElseIf index = PreviousTabIndex Then
                    PreviousTabIndex = 0
                End If
                If index < CurrentTabIndex Then
                    CurrentTabIndex -= 1
                End If
                If TabControl1.TabCount > 0 Then
                    TabControl1.SelectTab(CurrentTabIndex)
                End If
            End If
            AddHandler TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged
            SetMyMinSizeTo()
        End If


    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        ' Closes the form in the right-clicked page; the page itself is only removed here when it
        ' holds no form. Errors are swallowed.
        If CurrentTabMenu > -1 Then

            Try
                Dim c As ControlCollection = TabControl1.TabPages(CurrentTabMenu).Controls
                If c.Count > 0 Then

                    Dim FRM As EvrorenForm = c(0)
                    FRM.Close()
                    CurrentTabMenu = -1
                Else
                    CloseThisTab(TabControl1.TabPages(CurrentTabMenu))
                    CurrentTabMenu = -1
                End If
            Catch
            End Try
        End If
        CurrentTabMenu = -1
        SetMyMinSizeTo()
    End Sub

    ''' <summary>
    ''' Linear scan of the tab header rectangles; the first one that contains the point wins, and -1
    ''' means none did.
    ''' </summary>
    Private Function TabClicked(ByVal p As Point) As Integer
        TabClicked = -1
        Dim rectangle As Rectangle
        For i As Integer = 0 To Me.TabControl1.TabCount - 1
            rectangle = Me.TabControl1.GetTabRect(i)
            If (rectangle.Contains(p)) Then
                TabClicked = i
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Undocks the form in the right-clicked page, or just removes the page when it holds no form.
    ''' </summary>
    Private Sub UndockToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndockToolStripMenuItem.Click
        If CurrentTabMenu > -1 Then
            If TabControl1.TabPages(CurrentTabMenu).Controls.Count > 0 Then
                Dim FRM As EvrorenForm
                FRM = TabControl1.TabPages(CurrentTabMenu).Controls.Item(0)
                UndockMe(FRM, TabControl1.TabPages(CurrentTabMenu))
            Else
                RemoveTab(TabControl1.TabPages(CurrentTabMenu))
            End If
        End If
        CurrentTabMenu = -1
        SetMyMinSizeTo()
    End Sub
    ''' <summary>
    ''' Removing before adding keeps a single subscription per form when the same form is docked
    ''' again.
    ''' </summary>
    Private Sub addEvents(ByVal FRM As EvrorenForm)
        Try
            RemoveHandler ParentForm.Activated, AddressOf FRM.ParentFrameActivated
            RemoveHandler ParentForm.Deactivate, AddressOf FRM.ParentFrameDeactivated
        Catch ex As Exception
        End Try
        AddHandler ParentForm.Activated, AddressOf FRM.ParentFrameActivated
        AddHandler ParentForm.Deactivate, AddressOf FRM.ParentFrameDeactivated
    End Sub
    Public Sub UpdateConsultationFicheClientFileUploading(ByVal p1 As String)
        frmConsultationFicheClient.UpdateFicheClientFileUploading(p1)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The history is only updated while there are several tabs; with one tab it keeps its last
        ' values.
        If TabControl1.TabCount > 1 Then
            PreviousTabIndex = CurrentTabIndex
            CurrentTabIndex = TabControl1.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Raised by the tab control with the page index. A page with a form closes that form; an empty
    ''' page is closed directly. Errors are swallowed.
    ''' </summary>
    Private Sub TabControl1_TabClose(ByVal Index As Integer) Handles TabControl1.TabClose
        If Index > -1 Then
            Try
                Dim c As ControlCollection = TabControl1.TabPages(Index).Controls
                If c.Count > 0 Then
                    Dim FRM As EvrorenForm = c(0)
                    FRM.Close()
                Else
                    CloseThisTab(TabControl1.TabPages(Index))
                End If
            Catch
            End Try
        End If
        SetMyMinSizeTo()
    End Sub
End Class
