''' <summary>
''' Stores a control's original bounds, font size and font family, read by resetSizeSetting from the
''' constructor along with anchor and dock. ResizeAt scales those stored values, so repeated factors
''' do not compound; a stored width of 200 at 1.5 gives 300. ResizeAtNormal restores the stored
''' values. ResizeRatio on a docked control only multiplies the current font size, since resizing
''' its bounds shrinks everything. Otherwise it scales the stored bounds and font, then multiplies
''' current values: DataGridView column widths and row heights, ComboBox drop-down width, and
''' absolute TableLayoutPanel row and column styles.
''' </summary>
Public Class Resizer
    Public MyWidth As Integer
    Public MyHeight As Integer
    Public MyTop As Integer
    Public MyLeft As Integer
    Public MyFont As Single
    Public MyFontType As String
    Private MyBottom As Integer
    Public myAnchor As AnchorStyles
    Public myDock As DockStyle

    Public Sub ResizeAt(ByRef TheOwner As Control, ByVal Size As Decimal, ByVal CurrentSize As Decimal)
        TheOwner.Font = New System.Drawing.Font(MyFontType, MyFont * Size)


        With TheOwner
            .Height = CType((MyHeight * Size), Int16)
            .Width = CType((MyWidth * Size), Int16)
            .Top = CType((MyTop * Size), Int16)
            .Left = CType((MyLeft * Size), Int16)
        End With
    End Sub
    Public Sub ResizeRatio(ByRef TheOwner As Control, ByVal Size As Decimal)
        'On vérifie si le control est dock ou fill, si je touche à la dimension complet se qui arrive, tout devient tout petit
        If TheOwner.Dock <> DockStyle.None Then
            TheOwner.Font = New System.Drawing.Font(TheOwner.Font.Name, TheOwner.Font.Size * Size, TheOwner.Font.Style)

            Exit Sub
        End If


        With TheOwner
            .Top = CInt((MyTop * Size))
            .Height = CInt(MyHeight * Size)
            .Left = CInt(MyLeft * Size)
            .Width = CInt(MyWidth * Size)
            .Font = New System.Drawing.Font(TheOwner.Font.Name, MyFont * Size, TheOwner.Font.Style)
        End With
        Dim myColumn As DataGridViewColumn
        Dim myRow As DataGridViewRow
        Dim myRowStyle As RowStyle
        Dim myColumnStyle As ColumnStyle
        If TypeOf TheOwner Is DataGridView Then
            With CType(TheOwner, DataGridView)
                For Each myColumn In .Columns
                    myColumn.Width = CInt(myColumn.Width * Size)
                Next
                For Each myRow In .Rows
                    myRow.Height = CInt(myRow.Height * Size)
                Next
            End With
        ElseIf TypeOf TheOwner Is ComboBox Then
            With CType(TheOwner, ComboBox)
                .DropDownWidth = CInt(.DropDownWidth * Size)

            End With

        ElseIf TypeOf TheOwner Is TableLayoutPanel Then
            With CType(TheOwner, TableLayoutPanel)
                For Each myRowStyle In .RowStyles
                    If myRowStyle.SizeType = SizeType.Absolute Then

                        myRowStyle.Height = CInt(myRowStyle.Height * Size)

                    End If
                Next
                For Each myColumnStyle In .ColumnStyles
                    If myColumnStyle.SizeType = SizeType.Absolute Then

                        myColumnStyle.Width = CInt(myColumnStyle.Width * Size)

                    End If
                Next

            End With
        End If


    End Sub

    Public Sub ResizeAtNormal(ByRef TheOwner As Control)
        TheOwner.Font = New System.Drawing.Font(MyFontType, MyFont)


        With TheOwner
            .Height = MyHeight
            .Width = MyWidth
            .Top = MyTop
            .Left = MyLeft
        End With
    End Sub
    Public Sub New(ByRef TheOwner As Control)
        resetSizeSetting(TheOwner)
        Me.myAnchor = TheOwner.Anchor

        Me.myDock = TheOwner.Dock
    End Sub

    Public Sub resetSizeSetting(ByRef TheOwner As Control)
        MyHeight = TheOwner.Height


        MyWidth = TheOwner.Width


        MyFont = TheOwner.Font.Size


        MyTop = TheOwner.Top


        MyLeft = TheOwner.Left


        MyFontType = TheOwner.Font.Name


        MyBottom = TheOwner.Bottom

    End Sub
End Class
