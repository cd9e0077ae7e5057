' Turns a data-bound list box into an icon list. ActivateIconList names a column of the bound
' DataTable or DataView that holds file extensions. It fills an ImageList with the icon associated
' with each extension and switches to owner drawing, after which OnDrawItem draws each row's icon
' followed by its DisplayMember text. Icons are obtained through empty temporary files named by
' extension, because Icon.ExtractAssociatedIcon needs an existing file.
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class EvrorenListbox
    Inherits ListBox

    Private m_ImageList As ImageList
    Private m_ColExtension As String = String.Empty

    ''' <summary>
    ''' Counts the selected items, not all items.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Return Me.SelectedIndices.Count
        End Get
    End Property


    Public Event ParentHandlesDraw(ByVal sender As Object, ByVal e As DrawItemEventArgs)
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        If Not m_ColExtension.IsNullOrEmpty Then
            Dim Ext As String = String.Empty
            Dim Icon As String = String.Empty

            If e.Index > -1 Then
                ' Text and extension come from the DataRowView at the item's index, taken from a
                ' bound DataView or a DataTable's DefaultView; other data sources leave both
                ' empty.
                If TypeOf Me.DataSource Is DataView AndAlso e.Index < DirectCast(Me.DataSource, DataView).Count Then
                    Dim LaRowView As DataRowView = DirectCast(Me.DataSource, DataView).Item(e.Index)
                    Ext = LaRowView(m_ColExtension).ToString
                    Icon = LaRowView.Item(Me.DisplayMember).ToString
                ElseIf TypeOf Me.DataSource Is DataTable AndAlso e.Index < DirectCast(Me.DataSource, DataTable).DefaultView.Count Then
                    Dim LaRow As DataRowView = DirectCast(Me.DataSource, DataTable).DefaultView.Item(e.Index)
                    Ext = LaRow(m_ColExtension).ToString
                    Icon = LaRow.Item(Me.DisplayMember).ToString
                End If
            End If
            If e.Index > -1 Then
                e.DrawBackground()
                e.DrawFocusRectangle()
                ' Extensions are matched with a leading dot, so "pdf" becomes ".pdf", like the
                ' keys made by AddIconInList.
                If Ext.Length > 0 AndAlso Not Ext.StartsWith(".") Then Ext = "." + Ext
                Dim rect As Rectangle = e.Bounds
                Dim mi As Size = m_ImageList.ImageSize
                ' Icons taller than a row are scaled to ItemHeight, keeping their proportions;
                ' e.g. a 32x32 icon in a 16-pixel row is drawn 16x16 and the text starts 16 pixels
                ' in.
                If mi.Height > ItemHeight Then

                    mi.Width = mi.Width * ItemHeight / mi.Height
                    mi.Height = ItemHeight
                End If

                ' An extension with no image draws no icon, but the text keeps its offset.
                If m_ImageList.Images.ContainsKey(Ext) Then
                    e.Graphics.DrawImage(m_ImageList.Images(Ext), rect.Left, rect.Top, mi.Width, mi.Height)
                End If
                Using br As New SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(Icon, e.Font, br, rect.Left + mi.Width, rect.Top)
                End Using
            End If
            MyBase.OnDrawItem(e)
        Else
            ' With no extension column, drawing is left to ParentHandlesDraw handlers; in normal
            ' draw mode (Mono draws such lists through OnDrawItem) the base call draws the item.
            RaiseEvent ParentHandlesDraw(Me, e)
            If DrawMode = Windows.Forms.DrawMode.Normal Then MyBase.OnDrawItem(e)
        End If
    End Sub


    Public WriteOnly Property ActivateIconList As String
        Set(ByVal value As String)
            Dim dt As DataTable = Nothing
            m_ColExtension = value.Trim
            If TypeOf (Me.DataSource) Is DataView Then
                dt = DirectCast(Me.DataSource, DataView).Table
            ElseIf TypeOf (Me.DataSource) Is DataTable Then
                dt = DirectCast(Me.DataSource, DataTable)
            End If
            ' The list is rebuilt: it is emptied, the empty key is given the transparent image,
            ' then one image is added per distinct extension, since AddIconInList skips keys
            ' already present.
            If value.Trim <> String.Empty AndAlso dt IsNot Nothing AndAlso dt.Columns.Contains(value) Then
                If IsNothing(m_ImageList) Then m_ImageList = New ImageList Else m_ImageList.Images.Clear()
                m_ImageList.Images.Add("", My.Resources.Transparent)
                For Each drv As DataRow In dt.Rows
                    Dim extention = drv(value).ToString
                    AddIconInList(extention)
                Next
                ' OwnerDrawFixed routes drawing through OnDrawItem with one row height for all
                ' items.
                DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            Else
                ' A blank column name, an unbound list or a missing column disposes the images and
                ' restores normal drawing.
                If m_ImageList IsNot Nothing Then
                    m_ImageList.Images.Clear()
                    m_ImageList.Dispose()
                End If
                DrawMode = Windows.Forms.DrawMode.Normal
            End If
        End Set
    End Property

#Region "ImageList"

    Public Sub AddIconFileToList(ByVal FileName As String)
        If IsNothing(m_ImageList) Then m_ImageList = New ImageList
        ' Only existing files count; the image is keyed by extension, so all files of one type
        ' share one image.
        If Not IsNothing(m_ImageList) And File.Exists(FileName) Then
            Dim info As New FileInfo(FileName)
            Dim extention As String = info.Extension
            AddIconInList(extention)
        End If

    End Sub

    Public Sub AddIconExtToList(ByVal extF As String)
        If IsNothing(m_ImageList) Then m_ImageList = New ImageList
        If Not IsNothing(m_ImageList) Then
            AddIconInList(extF)
        End If
    End Sub

    Private Sub AddIconInList(ByVal extF As String)
        If extF.Length > 0 AndAlso Not extF.StartsWith(".") Then extF = "." + extF
        If m_ImageList.Images.ContainsKey(extF) = False Then
            ' Upper-casing first sends any casing of this extension to the bundled resource image.
            If extF.ToUpper = ".B2B2C" Then
                m_ImageList.Images.Add(extF, My.Resources.telephoneRouge)
            Else
                ' An empty file named ExtractIcon plus the extension is created under this Image
                ' folder once and then reused, so the shell can report the icon registered for
                ' that extension.
                Dim strpath = g_FolderIntermediaireTemp + "Image"
                If Directory.Exists(strpath) = False Then
                    System.IO.Directory.CreateDirectory(strpath)
                End If
                strpath = strpath + "\ExtractIcon" + extF
                If File.Exists(strpath) = False Then
                    ' If the file cannot be created, no file exists and the transparent image is
                    ' stored for that extension instead.
                    Try
                        Dim fs = New FileStream(strpath, FileMode.OpenOrCreate, FileAccess.Write)
                        fs.Close()
                    Catch ex As Exception

                    End Try
                End If

                Dim theIcon As Icon = Nothing
                If File.Exists(strpath) Then theIcon = Icon.ExtractAssociatedIcon(strpath)
                If Not IsNothing(theIcon) Then
                    ' The icon is copied to a bitmap before the icon itself is disposed.
                    m_ImageList.Images.Add(extF, theIcon.ToBitmap)
                    theIcon.Dispose()
                Else
                    m_ImageList.Images.Add(extF, My.Resources.Transparent)
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub EvrorenListbox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If m_ImageList IsNot Nothing Then
            m_ImageList.Images.Clear()
            m_ImageList.Dispose()
        End If
    End Sub
End Class
