Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing


''' <summary>
''' A ListView that keeps picture boxes over chosen cells and gives its header a set height.
''' </summary>
Public Class MyLV
    Inherits System.Windows.Forms.ListView
    'V a r i a b l e s
    Public _ItmStr() As Array                   'Items (Values and formating info)
    Friend Sortable As Boolean = True           'Define if the list is sortable or not
    Private IL813 As ImageList = New ImageList  'An ImageList to capture the Item Images
    Private _CAtt() As _cAttr                   'Columns Attributes (Alignment, Item Type, Image Attributes)
    Friend Header As HeaderControl              'Addrress the Listview Header Control
    ''' <summary>
    ''' 20 matches the smallest header height Sz_ allows. It is read only when the header handles
    ''' HDM_LAYOUT.
    ''' </summary>
    Private _HeadHeight As Integer = 20         'Listview Default Header Height
    Private _HeadBC As Color = MyBase.BackColor 'Listview Header BackColor Property Variable
    Private _HeadFC As Color = MyBase.ForeColor 'Listview Header ForeColor Property Variable
    Public _EmbeddedControls As ArrayList = New ArrayList
    Public _Images() As Image                   'Listview (Control) IL813 ImageList Images

    'I. Header Height
    Public WriteOnly Property _HeaderHeight() As Integer
        Set(ByVal value As Integer)
            ' Takes effect the next time the header lays itself out.
            _HeadHeight = value
        End Set
    End Property

    'I. Header BackColor 
    Public WriteOnly Property HeadBackColor() As Color
        Set(ByVal value As Color)
            _HeadBC = value

        End Set
    End Property

    'I. Header ForeColor
    Public WriteOnly Property HeadForeColor() As Color
        Set(ByVal value As Color)
            _HeadFC = value

        End Set
    End Property

    'Constructors
    Public Sub New()
        ' Details view is needed for the header and for the column positions WndProc computes.
        View = View.Details
        Me.GridLines = True
        Me.BorderStyle = BorderStyle.FixedSingle

        ' One selected row at a time, matching the picture click handler, which clears the
        ' selection and selects a single row.
        Me.MultiSelect = False
        Me.FullRowSelect = True

    End Sub

    'Get the Control Window Handle
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        ' The header window exists only once the list's handle does, so it is hooked here. A
        ' recreated handle gets a new HeaderControl.
        Header = New HeaderControl(Me)
        MyBase.OnHandleCreated(e)

    End Sub

    'WndProc to mover Controls (Checkboxes and/or Images...) to any position in the Listview 
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const DX As Integer = 3

        ' On every paint, each picture is placed before the list draws itself, so it follows row
        ' moves and column resizing.
        If m.Msg = WM_PAINT Then
            For Each ec As _EC In _EmbeddedControls
                Dim columnIndex As Integer = ec.Col
                Dim position As Integer = Columns(columnIndex).DisplayIndex
                Dim w As Integer = 0

                ' Sums the widths of the columns shown to its left in display order, so reordered
                ' columns are handled. Columns of 60 and 80 before it give w = 140.
                If position > 0 Then
                    For Each h As ColumnHeader In Columns
                        If h.DisplayIndex < position Then
                            w += h.Width
                        End If
                    Next
                End If

                Dim x As Integer
                Dim columnWidth As Integer = Columns(columnIndex).Width
                ' _ColsAttr must have been given an entry for every column that holds a picture.
                Dim itemWidth As Integer = _CAtt(columnIndex)._ImgWidth
                Dim itemBounds As Rectangle = ec.Item.GetBounds(ItemBoundsPortion.Entire)

                ' A picture wider than column width - 3 is shrunk to that. A column of 10 with an
                ' image of 13 gives 7.
                If columnWidth - DX < itemWidth Then
                    itemWidth = columnWidth - DX
                End If

                Select Case _CAtt(columnIndex)._Align
                    Case Align._Left
                        x = w + 2

                    Case Align._Center
                        ' With w 140, column 100 and image 13: x = 140 + 87 \ 2 = 183.
                        x = w + (columnWidth - itemWidth) \ 2

                    Case Align._Right
                        x = w + columnWidth - itemWidth - 1

                End Select

                Dim rc As Rectangle = New Rectangle(x, itemBounds.Top, itemWidth, itemBounds.Height)

                ' Centres the control vertically in the row. A row of 20 with a control of 13
                ' moves it down 3.
                rc.Offset(0, (rc.Height - ec.Control.Height) \ 2)
                rc.Height = ec.Control.Height
                ec.Control.Bounds = rc

            Next
        End If

        MyBase.WndProc(m)

    End Sub

    'The Column Attributes Array Property 
    Public Sub _ColsAttr(ByVal ColAttrib As Object)
        _CAtt = ColAttrib

    End Sub

    'AddEmbeddedControl
    Public Sub _AddEmbeddedControl(ByVal Row As Integer, ByVal Col As Integer, ByVal Img As Image, ByVal Width As Integer, ByVal Height As Integer, ByVal SzMod As ExCB.SizeMode)
        Dim pb As System.Windows.Forms.PictureBox = New PictureBox
        With pb
            .Image = Img
            .SizeMode = If(SzMod = ExCB.SizeMode._Zoom, PictureBoxSizeMode.Zoom, PictureBoxSizeMode.StretchImage)
            .Width = Width
            .Height = Height
            ' Tag is the entry's index in _EmbeddedControls, which the click handler reads back.
            ' This holds only while entries are removed all at once, as ECClear does.
            .Tag = _EmbeddedControls.Count

        End With

        Dim Ctrl As _EC
        With Ctrl
            .Control = pb
            .Col = Col
            .Row = Row
            ' The row must already exist. The entry keeps the item itself, so the picture follows
            ' its row after a sort.
            .Item = Items(Row)

        End With

        _EmbeddedControls.Add(Ctrl)
        AddHandler pb.Click, AddressOf _embeddedControl_Click
        Controls.Add(pb)

    End Sub

    'ECClear - Clear All the EmbeddedControls
    Public Sub ECClear()
        For i As Integer = _EmbeddedControls.Count - 1 To 0 Step -1
            Dim pb As PictureBox = _EmbeddedControls.Item(i).Control
            RemoveHandler pb.Click, AddressOf _embeddedControl_Click
            pb.Dispose()
        Next
        _EmbeddedControls.Clear()
        ' Removes every child control of the list, not only the picture boxes.
        Controls.Clear()

    End Sub

    'Select Listview (Parent) EmbeddedControls
    Private Sub _embeddedControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SelectedItems.Clear()
        ' Item.Index is the row's current position, which can differ from the Row it was added at.
        Items(_EmbeddedControls.Item(sender.Tag).Item.Index).Selected = True

    End Sub

    'L i s t v i e w    H e a d e r    M a n i p u l a t i o n
    Friend Class HeaderControl
        Inherits NativeWindow
        Private LV As MyLV

        Public Sub New(ByVal L As MyLV)
            'First, get the LV object
            Me.LV = L
            'Second, We capture the owner Listview handle
            'and get the Listview Header handle
            AssignHandle(SendMessage(LV.Handle, LVM_GETHEADER, IntPtr.Zero, IntPtr.Zero))

        End Sub

        ''' <summary>
        ''' Subclasses the header window. Handling HDM_LAYOUT without calling the base replaces the
        ''' default header layout.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            'Here we get HDM_LAYOUT messages (4613) and try to resize the
            'Listview Header to the desired height from here
            If m.Msg = HDM_LAYOUT Then
                Dim hdLayout As HDLAYOUT = DirectCast(m.GetLParam(GetType(HDLAYOUT)), HDLAYOUT)
                Dim rc As RECT = DirectCast(Marshal.PtrToStructure(hdLayout.prc, GetType(RECT)), RECT)
                Dim wpos As WINDOWPOS = DirectCast(Marshal.PtrToStructure(hdLayout.pwpos, GetType(WINDOWPOS)), WINDOWPOS)

                'MiSC: WINDOWPOS
                wpos.hWnd = Me.Handle
                wpos.hWndInsertAfter = IntPtr.Zero
                wpos.flags = &H20 'NoZOrder = &H20
                wpos.x = rc.Left
                wpos.y = rc.Top
                wpos.cx = rc.Right - rc.Left
                ' The header gets _HeadHeight pixels across the full width offered, and the list's
                ' rows then start one pixel above that; 20 gives a top of 19.
                wpos.cy = LV._HeadHeight

                'NEXT: RECT m.msg = 4613
                rc.Top = wpos.cy - 1

                'APPLY DATA TO MEMORY
                Marshal.StructureToPtr(rc, hdLayout.prc, False)
                ' fDeleteOld is False because these structures hold no references that would need
                ' freeing.
                Marshal.StructureToPtr(wpos, hdLayout.pwpos, False)

            Else
                MyBase.WndProc(m)
            End If

        End Sub

    End Class

End Class
