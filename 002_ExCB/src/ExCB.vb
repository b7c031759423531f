' Implements a drop-down combo-box user control whose list is a multi-column ListView holding
' text, dates, numbers, check marks and images. Columns are defined first with AddColumn. AddRow
' then turns each row into strings kept in MyLV1._ItmStr, with pictures stored in MyLV1._Images
' and referenced by index. On each drop-down the list is rebuilt from _SRows (the typed-filter
' matches or all rows) through _DisplayRows and AddSelRow, which also queue image cells in _EC_Tmp
' for embedding. Picking a row hides the list, puts the DisplayColumn cell in the text box and
' raises ItemSelected, while the shared _Wrk flag marks changes made by code so the filter and
' selection handlers ignore them. Option Compare Text makes every = and <> string comparison here
' case-insensitive.
Option Compare Text
Imports System.ComponentModel

Public Class ExCB

#Region "Decl"
    ''' <summary>
    ''' Starting width of the drop-down: _MaxSiz begins at this value and each AddColumn adds its
    ''' column width, so columns of 80 and 120 give 221.
    ''' </summary>
    Private Const _VSArea As Integer = 21
    ''' <summary>
    ''' One entry per column, indexed by column number, filled by AddColumn and handed to MyLV1 by
    ''' the first AddRow.
    ''' </summary>
    Friend _ColAttr() As _cAttr
    ''' <summary>
    ''' Height of a list row. It is the height of IL, the 1-pixel-wide small image list, so the
    ''' ListView rows are at least this tall, and Button1_MouseDown uses it to size the drop-down.
    ''' </summary>
    Private _ListRowHeight As Integer
    Private IL As New ImageList
    ''' <summary>
    ''' Holds the two 8x13 sort arrows loaded in New; a column's _Sort value minus one indexes it.
    ''' </summary>
    Private IL813 As New ImageList
    ''' <summary>
    ''' Plain check images; AddColumn stores recolored copies of them for each _LogicImg column
    ''' through ChgColor.
    ''' </summary>
    Private Img_No As Image = My.Resources.cbNo    ' Found in My.Resources
    Private Img_Yes As Image = My.Resources.cbYes

    ''' <summary>
    ''' In design mode ExCB_Resize places Button1 and sizes Label1 using this offset from the right
    ''' edge.
    ''' </summary>
    Private _TxtHeight As Integer = 20  ' Holds both textbox and label heights        
    Private _LblBoxH As Integer = 32    ' Total height of the TextBox & Label controls area
    ''' <summary>
    ''' True until the first header is painted, which then raises the list row height to the font's
    ''' line height once.
    ''' </summary>
    Private _1stCol As Boolean = True
    ''' <summary>
    ''' True until the first AddRow after construction or Clear, which hands _ColAttr to MyLV1 and
    ''' recalculates sizes.
    ''' </summary>
    Private _1stRow As Boolean = True
    ''' <summary>
    ''' Position of the selected item in the list, or -1 when nothing is selected or after the list
    ''' is rebuilt.
    ''' </summary>
    Private _SelRow As Integer = -1

    ' Columns Attributes

    Private _NCols As Integer = 0
    ''' <summary>
    ''' Number of image-drawn columns (_LogicImg and _Image); it sizes _TCImg and the first
    ''' dimension of _EC_Tmp.
    ''' </summary>
    Private _NCImg As Integer = 0
    ''' <summary>
    ''' Running left offset for the next column, stored as _X by AddColumn.
    ''' </summary>
    Private _ColsX As Integer = 0
    Private _MaxSiz As Integer = _VSArea

    ' Rows data and attributes
    Private _iRows As Integer = -1
    ''' <summary>
    ''' Number of entries in _SRows, the row numbers into MyLV1._ItmStr that the next rebuild shows;
    ''' typing narrows the set and _SelectAllRows restores every row.
    ''' </summary>
    Private _NSRows As Integer = 0
    Private _SRows() As Integer
    ''' <summary>
    ''' Number of items now in the ListView, counted by AddSelRow; Button1_MouseDown compares it
    ''' with the row count to skip a rebuild when all rows are already shown.
    ''' </summary>
    Private _NDRows As Integer = 0
    ''' <summary>
    ''' Embedded image cell data indexed by image-column slot and list position, filled by AddSelRow
    ''' and passed to MyLV1 by _DisplayRows.
    ''' </summary>
    Private _EC_Tmp(,) As _ECT
    ''' <summary>
    ''' Column numbers of the image-drawn columns in the order they were added; i_Of_C turns a
    ''' column number back into its slot here.
    ''' </summary>
    Private _TCImg() As Integer

    ' Miscealleneous flags
    Private _TxtBk As String
    ''' <summary>
    ''' Set when the user edits the text box; the next drop-down then shows the filtered rows
    ''' instead of touching the text.
    ''' </summary>
    Private _TBtyped As Boolean = False
    ''' <summary>
    ''' True when the drop-down was opened with the right mouse button, which clears the text and
    ''' shows all rows.
    ''' </summary>
    Private _MB_Right As Boolean = False
    ''' <summary>
    ''' Raised while code changes the text, selection or list, so that TextChanged,
    ''' ItemSelectionChanged and DrawColumnHeader do nothing for those changes.
    ''' </summary>
    Private _Wrk As Boolean = False

    ' Properties values
    Private _BStyle As BorderStyle = Windows.Forms.BorderStyle.Fixed3D
    Private _CtLoc As _CounterLoc = _CounterLoc.TopRight
    Private _MinWidth As Integer = 87
    ''' <summary>
    ''' Cap on the row slots used for the drop-down height; the list itself still holds every shown
    ''' row.
    ''' </summary>
    Private _MaxDsp As Integer = 8
    Private _RdOnly As Boolean = False
    Private _Filter As Boolean = False
    Private _G_Resiz As Boolean = False
    Private _G_Reord As Boolean = False
    Private _G_Sortab As Boolean = True
    ''' <summary>
    ''' Column whose cell text goes to the text box on selection, and the column that the Text
    ''' setter searches.
    ''' </summary>
    Private _DispCol As Integer = 0
    ''' <summary>
    ''' Sz_ and Co_ appear in the designer through their type converters and are saved as content.
    ''' </summary>
    Private Sizes_ As New Sz_
    Private Colors_ As New Co_
#End Region

#Region "_ExCB.Enums _Cols.DType"

    Public Enum DataType
        _Text     '   Generic
        _Date     '   Generic
        _Numeric  '   Generic
        _LogicTxt '   Bolean ONLY, display as "Wingdings" fonts chr(254);chr(168)
        _LogicImg '   Bolean ONLY, display as image
        _Image    '   Generic, display as image
    End Enum

    Public Enum SizeMode
        _Stretch    ' Default - Can modify aspect ratios when needed
        _Zoom       ' Keeps aspect ratio and places image into a square
    End Enum

    Public Enum _CounterLoc
        None
        TopLeft
        BottomLeft
        TopRight
        BottomRight
    End Enum

#End Region

#Region "_ExCB.Public Properties"
    ' _ExCB Behaviours _ExCB Behaviours
    <Description("Location of the built-in Row counter"), _
    Category("_ExCB specifics")> _
    Public Property BorderStyle() As BorderStyle
        Get
            Return _BStyle
        End Get
        Set(ByVal value As BorderStyle)
            _BStyle = value
            ' _CalcSize picks the measured height of a borderless or a bordered text box from this
            ' value, so every position and the collapsed height follow it.
            _CalcSize()
        End Set
    End Property
    <Description("The font used to display text in the TextBox and List portions of the ExCB"), _
    Category("_ExCB specifics")> _
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
            ' The child controls get the font explicitly, then _CalcSize remeasures the row,
            ' header and text box heights for it.
            Label1.Font = value
            TextBox1.Font = value
            MyLV1.Font = value
            _CalcSize()
        End Set
    End Property
    <Description("Location of the built-in Row counter"), _
    Category("_ExCB specifics")> _
    Public Property CounterLoc() As _CounterLoc
        Get
            Return _CtLoc
        End Get
        Set(ByVal value As _CounterLoc)
            _CtLoc = value
            ' The counter position decides whether the label sits above or below the text box, so
            ' the whole layout is recalculated.
            _CalcSize()
        End Set
    End Property
    <Description("Minimum width of the control (TextBox + Button)"), _
    Category("_ExCB specifics")> _
    Public Property MinimumWidth() As Integer
        Get
            Return _MinWidth
        End Get
        Set(ByVal value As Integer)
            ' Values below 37 are raised to 37, so setting 20 gives 37, and the control is resized
            ' to that width at once.
            _MinWidth = If(value < 37, 37, value)
            Me.Width = _MinWidth
            _CalcSize()
        End Set
    End Property
    <Description("Maximum number of rows to display in the drop-down list"), _
    Category("_ExCB specifics")> _
    Public Property MaxRowsDisp() As Integer
        Get
            Return _MaxDsp
        End Get
        Set(ByVal value As Integer)
            _MaxDsp = value
        End Set
    End Property
    <Description("Controls whether the ExCB can be dropped-down/changed"), _
    Category("_ExCB specifics")> _
    Public Property Read_Only() As Boolean
        Get
            Return _RdOnly
        End Get
        Set(ByVal value As Boolean)
            _RdOnly = value
            Button1.Visible = Not _RdOnly
            TextBox1.ReadOnly = _RdOnly
            MyLV1.Enabled = Not _RdOnly
            If _RdOnly Then TextBox1.BorderStyle = BorderStyle.FixedSingle Else TextBox1.BorderStyle = BorderStyle.Fixed3D
        End Set
    End Property
    <Description("Displays grid lines in the list portion of the control"), _
    Category("_ExCB specifics")> _
    Public Property GridLines() As Boolean
        Get
            Return MyLV1.GridLines
        End Get
        Set(ByVal value As Boolean)
            MyLV1.GridLines = value
        End Set
    End Property
    <Description("Can the list be filtered?"), _
    Category("_ExCB specifics")> _
    Public Property Filterable() As Boolean
        Get
            Return _Filter
        End Get
        Set(ByVal value As Boolean)
            ' Filtering changes how the text box behaves: typed keys filter the rows and Enter
            ' opens the list, while otherwise keys are swallowed and a click opens the list.
            _Filter = value
        End Set
    End Property
    <Description("Can the list columns be resized?"), _
    Category("_ExCB specifics")> _
    Public Property Resizable() As Boolean
        Get
            Return _G_Resiz
        End Get
        Set(ByVal value As Boolean)
            ' Checked together with each column's own Resizable flag in ColumnWidthChanging; both
            ' must be True.
            _G_Resiz = value
        End Set
    End Property
    <Description("Can the list columns be reordered?"), _
    Category("_ExCB specifics")> _
    Public Property Reordable() As Boolean
        Get
            Return _G_Reord
        End Get
        Set(ByVal value As Boolean)
            ' Checked together with each column's own Reordable flag in ColumnReordered; both must
            ' be True.
            _G_Reord = value
        End Set
    End Property
    <Description("Can the list be sorted by columns?"), _
    Category("_ExCB specifics")> _
    Public Property Sortable() As Boolean
        Get
            Return _G_Sortab
        End Get
        Set(ByVal value As Boolean)
            ' Checked in ColumnClick together with the column's own Sortable flag.
            _G_Sortab = value
        End Set
    End Property
    <Description("Index of the column whose values are to be shown in the textbox"), _
    Category("_ExCB specifics")> _
    Public Property DisplayColumn() As Integer
        Get
            Return _DispCol
        End Get
        Set(ByVal value As Integer)
            _DispCol = value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Count() As Integer
        Get
            ' _iRows holds the last row index, so an empty control, with -1, reports 0.
            Return _iRows + 1
        End Get
    End Property
    <Browsable(False)> _
    Public Property SelectedIndex() As Integer
        Get
            Return _SelRow
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values, including -1, clear the selection and the text. A valid index
            ' selects the list item, which raises ItemSelected; all rows are put back first, as
            ' RowSelect does, so that the list holds that row.
            If value < 0 OrElse value > _iRows Then
                MyLV1.SelectedItems.Clear()
                _SelRow = -1
                _Wrk = True
                TextBox1.Text = ""
                _Wrk = False
                Exit Property
            End If
            If _iRows + 1 > MyLV1.Items.Count Then
                _SelectAllRows()
                _DisplayRows()
            End If
            ' The selection handler, not this setter, updates _SelRow and the text box.
            MyLV1.Items(value).Selected = True
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Text() As String
        Get
            ' Returns what the text box shows, which may be typed filter text rather than a row
            ' value.
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            _Wrk = True
            ' RowSelect already sets the text box and the selection. Its Nothing result means no
            ' match.
            Dim InPos As Object = RowSelect(_DispCol, value)
            If InPos Is Nothing Then
                MyLV1.SelectedItems.Clear()
            Else
                MyLV1.Items(InPos).Selected = True
            End If
            _Wrk = False
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Columns() As ListView.ColumnHeaderCollection
        Get
            ' Columns added through this collection get no entry in _ColAttr, which AddColumn
            ' keeps in step with the list.
            Return MyLV1.Columns
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Items() As ListView.ListViewItemCollection
        Get
            ' Only the rows currently in the list, which after filtering can be fewer than Count.
            Return MyLV1.Items
        End Get
    End Property
    <DefaultValue(GetType(System.Drawing.Color), "Transparent")> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            ' Transparent is accepted because New enables SupportsTransparentBackColor before
            ' setting it.
            MyBase.BackColor = value
        End Set
    End Property
    <Description("ExCB default sizes"), _
    Category("_ExCB specifics"), _
    TypeConverter(GetType(Sz_Conv)), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Property Sizes() As Sz_
        Get
            Return Sizes_
        End Get
        Set(ByVal value As Sz_)
            Sizes_ = value
            ' New sizes take effect through _CalcSize, which re-lays out the text box, counter,
            ' button and list heights.
            _CalcSize()
        End Set
    End Property
    <Description("ExCB default colors"), _
    Category("_ExCB specifics"), _
    TypeConverter(GetType(Co_Conv)), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Colors() As Co_
        Get
            Return Colors_
        End Get
        Set(ByVal value As Co_)
            Colors_ = value
            ' Only the text box is recolored here; list and header colors are read from Colors_ in
            ' ExCB_Load, in AddColumn and when headers are drawn.
            TextBox1.BackColor = Colors_.TBoxBackColor
            TextBox1.ForeColor = Colors_.TBoxForeColor
        End Set
    End Property

#End Region

#Region "_ExCB.Public Methods"
    Public Function GetImage(ByVal ImageIndex As Integer) As Image
        ' Image indexes are the slot numbers AddRow stores as text in _Image cells, one per image
        ' cell in the order they were added.
        Dim NI As Image = Nothing
        ' Returns Nothing for a negative or out-of-range index, or before any image was added.
        If ImageIndex >= 0 AndAlso MyLV1._Images IsNot Nothing Then If MyLV1._Images.Length > 0 And MyLV1._Images.Length > ImageIndex Then NI = MyLV1._Images(ImageIndex)
        Return NI
    End Function
    Public Function ARGB(ByVal C As Color) As Integer
        ' Packs the color into one integer with alpha in the high byte.
        Return C.ToArgb
    End Function

    Public Sub Clear(Optional ByVal AlsoColumns As Boolean = False)
        ' Clears the ExCB
        _HideLV()
        ' The list and its embedded image controls go first, then the stored strings and filter
        ' state, so a later AddRow starts again at row 0.
        MyLV1.ECClear()
        MyLV1.Items.Clear()
        MyLV1._ItmStr = Nothing
        _SRows = Nothing
        _NSRows = 0
        _NDRows = 0
        _iRows = -1
        _SelRow = -1
        _1stRow = True
        ' The row height falls back to the configured size, dropping any increase made for image
        ' columns.
        _ListRowHeight = Sizes.ListRow_Height
        _Wrk = True
        TextBox1.Text = ""
        _Wrk = False
        Label1.Text = "0"
        If AlsoColumns Then
            ' With the columns gone, the image-column bookkeeping and widths restart too; the sort
            ' arrow images in IL813 stay loaded.
            MyLV1.Columns.Clear()
            _ColAttr = Nothing
            _NCols = 0
            _NCImg = 0
            _EC_Tmp = Nothing
            _ColsX = 0
            _1stCol = True
            _MaxSiz = _VSArea
        End If
    End Sub

    Public Sub AddColumn(ByVal HeaderText As String, _
                         Optional ByVal Width As Integer = 80, _
                         Optional ByVal Align As HorizontalAlignment = HorizontalAlignment.Left, _
                         Optional ByVal DataType As DataType = DataType._Text, _
                         Optional ByVal Format As String = Nothing, _
                         Optional ByVal ForeColor As Color = Nothing, _
                         Optional ByVal BackColor As Color = Nothing, _
                         Optional ByVal ImgWidth As Integer = 0, _
                         Optional ByVal ImgHeight As Integer = 0, _
                         Optional ByVal SizeMode As SizeMode = SizeMode._Stretch, _
                         Optional ByVal Resizable As Boolean = True, _
                         Optional ByVal Reordable As Boolean = True, _
                         Optional ByVal Sortable As Boolean = True, _
                         Optional ByVal ArrowOnRight As Boolean = False)
        ' Adds a column to the ExCB
        MyLV1.Columns.Add(HeaderText, Width, Align)
        ' _ColAttr grows by one entry; the first column needs a plain ReDim because the array is
        ' still Nothing.
        If _NCols = 0 Then ReDim _ColAttr(0) Else ReDim Preserve _ColAttr(0 To _NCols)
        _ColAttr(_NCols)._Type = DataType
        _ColAttr(_NCols)._Format = Format
        _ColAttr(_NCols)._Align = Align
        ' _X is the sum of the widths added before this column; with widths 80 and then 120 the
        ' two columns get 0 and 80.
        _ColAttr(_NCols)._X = _ColsX
        _ColAttr(_NCols)._Width = Width
        _ColAttr(_NCols).Resizable = Resizable
        _ColAttr(_NCols).Reordable = Reordable
        _ColAttr(_NCols).Sortable = Sortable
        _ColAttr(_NCols)._ArrowOnRight = ArrowOnRight
        ' An omitted color arrives as Color.Empty, which equals Nothing, so the list back color
        ' and Colors_.ListForeColor are used as defaults.
        If BackColor = Nothing Then _ColAttr(_NCols)._BackColor = MyLV1.BackColor Else _ColAttr(_NCols)._BackColor = BackColor
        If ForeColor = Nothing Then _ColAttr(_NCols)._ForeColor = Colors_.ListForeColor Else _ColAttr(_NCols)._ForeColor = ForeColor

        ' Types above _LogicTxt (_LogicImg, _Image) are drawn as embedded images. _TCImg records
        ' their column numbers in order, and _EC_Tmp keeps one slot per such column.
        If _ColAttr(_NCols)._Type > DataType._LogicTxt Then ' If the col contains anything but Logic with text, Single Char
            ReDim Preserve _TCImg(0 To _NCImg)
            _TCImg(_NCImg) = _NCols
            _NCImg += 1
            If _ColAttr(_NCols)._Type = DataType._LogicImg Then
                ' The check images are recolored to the requested fore color before that color is
                ' overwritten below.
                _ColAttr(_NCols)._cbNo = ChgColor(Img_No, _ColAttr(_NCols)._ForeColor)
                _ColAttr(_NCols)._cbYes = ChgColor(Img_Yes, _ColAttr(_NCols)._ForeColor)
            End If
            ' The cell text of an image-drawn column holds an index or a marker character, so
            ' painting it in the back color hides it under the drawn image.
            _ColAttr(_NCols)._ForeColor = _ColAttr(_NCols)._BackColor
            ' Without a size, _Image columns take Sizes_.Image_Width and Image_Height, and
            ' _LogicImg columns a square of Sizes_.YesNo_Height.
            If ImgWidth = 0 _
            Then _ColAttr(_NCols)._ImgWidth = If(_ColAttr(_NCols)._Type = DataType._Image, Sizes_.Image_Width, Sizes_.YesNo_Height) _
            Else _ColAttr(_NCols)._ImgWidth = ImgWidth
            If ImgHeight = 0 _
            Then _ColAttr(_NCols)._ImgHeight = If(_ColAttr(_NCols)._Type = DataType._Image, Sizes_.Image_Height, Sizes_.YesNo_Height) _
            Else _ColAttr(_NCols)._ImgHeight = ImgHeight
            ' The size mode is kept only for _Image columns; AddSelRow always stretches _LogicImg
            ' cells.
            If _ColAttr(_NCols)._Type = DataType._Image Then _ColAttr(_NCols)._SizeMode = SizeMode
        End If
        ' Only an explicit ImgHeight counts here: with ImgHeight 30 and ListRow_Height 18 the row
        ' height becomes at least 32, and IL is resized so the list rows grow with it.
        If ImgHeight + 2 > _ListRowHeight Then
            _ListRowHeight = Math.Max(Math.Max(ImgHeight + 2, Sizes.ListRow_Height), _ListRowHeight)
            IL.ImageSize = New Size(1, _ListRowHeight)
        End If
        _NCols += 1
        _ColsX += Width
        ' _MaxSiz is the drop-down width that Button1_MouseDown uses when it is wider than
        ' _MinWidth.
        _MaxSiz += Width
    End Sub

    Public Sub AddRow(ByVal ItemArray() As Object)
        ' Adds a complete row of data to the ExCB
        If _1stRow Then
            ' Column attributes are passed to MyLV1 once, so all AddColumn calls must come before
            ' the first AddRow after construction or Clear; _CalcSize then sets row and header
            ' heights.
            MyLV1._ColsAttr(_ColAttr)
            _CalcSize()
            _1stRow = False
        End If
        ' ItemArray needs at least _NCols values; each one becomes a string in column order.
        Dim Items(0 To _NCols - 1) As String
        Dim II%
        Dim CAt As _cAttr = Nothing
        For C As Integer = 0 To _NCols - 1
            CAt = _ColAttr(C)
            If CAt._Type = DataType._Image Then
                ' Each _Image cell appends one slot to MyLV1._Images and stores that slot number
                ' as its text, so the third image cell added gets slot 2 and the text "2".
                II = If(MyLV1._Images Is Nothing, 0, MyLV1._Images.Length)
                ReDim Preserve MyLV1._Images(0 To II)
                ' An Image is stored as given and a non-empty string is loaded as a file path; a
                ' failed load or any other value leaves the slot Nothing.
                If TypeOf ItemArray(C) Is Image Then
                    MyLV1._Images(II) = ItemArray(C)
                ElseIf TypeOf ItemArray(C) Is String Then
                    Dim FilePath As String = ItemArray(C)
                    If FilePath > "" Then
                        Try
                            MyLV1._Images(II) = Image.FromFile(FilePath)
                        Catch
                            MyLV1._Images(II) = Nothing
                        End Try
                    Else
                        MyLV1._Images(II) = Nothing
                    End If
                Else
                    MyLV1._Images(II) = Nothing
                End If
                Items(C) = II
            Else
                ' Logic values keep their string form here; AddSelRow turns them into marker
                ' characters only when the list is built.
                Items(C) = ItemArray(C)
                ' Only _Text, _Date and _Numeric (below _LogicTxt) are formatted. On a conversion
                ' error, OK keeps the raw value and Cancel closes the hosting form.
                If CAt._Type < DataType._LogicTxt AndAlso CAt._Format IsNot Nothing Then
                    Try
                        ' Dates and numbers are converted before formatting, so a value that does
                        ' not convert ends up in the error dialog.
                        If CAt._Type = DataType._Date Then Items(C) = Format(CDate(Items(C)), CAt._Format) _
                        Else If CAt._Type = DataType._Numeric Then Items(C) = Format(CDbl(Items(C)), CAt._Format) _
                        Else Items(C) = Format(Items(C), CAt._Format)
                    Catch ex As Exception
                        If MsgBox("Column Index: " & C.ToString & _
                                  ControlChars.Cr & _
                                  "Row Index: " & (_iRows + 1).ToString & _
                                  ControlChars.Cr & _
                                  "SubItem: " & Items(C).ToString & _
                                  ControlChars.Cr & _
                                  ControlChars.Cr & _
                                  ex.Message, _
                                  vbOKCancel, _
                                  "Data conversion error") = vbCancel _
                        Then Me.ParentForm.Close()
                    End Try
                End If
            End If
        Next

        ' The row is stored and added to the filter set, but the list is not rebuilt, so new rows
        ' appear at the next drop-down.
        _iRows += 1
        ReDim Preserve MyLV1._ItmStr(0 To _iRows)
        MyLV1._ItmStr(_iRows) = Items
        ' _SelectRow also hides the list and shows the new number of chosen rows in the counter.
        _SelectRow(_iRows)
    End Sub

    Public Function RowSelect(ByVal ColIndex As Integer, ByVal Value As Object, Optional ByVal GetItem As Int32 = -1) As Object
        ' Selects the first row matching the input Value
        '   Value   : string typed in textbox (Not case sensitive)
        '   Returns : nothing if no match is found
        '           : a boolean for LogicTxt or LogicImg
        '           : an object for GetItem >= 0
        '           : An Int32 for the selected row (Visible)
        If MyLV1.Columns.Count > 0 Then
            Dim Sel As Integer = -1
            ' When a filter has hidden rows, or the list was never built, all rows are put back
            ' first so list position Jc equals the row number in _ItmStr.
            If _iRows + 1 > MyLV1.Items.Count Then
                _SelectAllRows()
                _DisplayRows()
            End If
            ' Logic columns compare against the marker character for CBool(Value); other columns
            ' compare the cell text, ignoring case because of Option Compare Text. The first match
            ' wins, so an equal row further down is never chosen.
            For Jc% = 0 To _iRows
                If MyLV1.Items(Jc).SubItems(ColIndex).Text = If((_ColAttr(ColIndex)._Type = DataType._LogicTxt OrElse _ColAttr(ColIndex)._Type = DataType._LogicImg), _
                                                                _Bool2Char(CBool(Value)), _
                                                                Value _
                                                                ) _
                Then Sel = Jc : Exit For
            Next
            If Sel >= 0 Then
                _SelRow = Sel
                ' _Wrk covers only the text change and is cleared before the selection, so
                ' ItemSelectionChanged runs and raises ItemSelected.
                _Wrk = True
                TextBox1.Text = MyLV1.Items(Sel).SubItems(DisplayColumn).Text
                _Wrk = False
                MyLV1.Items(Sel).Selected = True    ' triggers ItemSelected event
                MyLV1.Select()                      ' otherwise Item is only grayed out
                If GetItem >= 0 Then
                    ' For a logic column the cell marker comes back as a Boolean, otherwise the
                    ' cell text, so an _Image cell returns its image index as a string.
                    Return If((_ColAttr(GetItem)._Type = DataType._LogicTxt OrElse _ColAttr(GetItem)._Type = DataType._LogicImg), _Char2Bool(MyLV1.Items(Sel).SubItems(GetItem).Text), MyLV1.Items(Sel).SubItems(GetItem).Text)
                Else
                    ' Sel is the position in the list as it stands after any rebuild above.
                    Return Sel
                End If
            Else
                ' No match clears the selection and text, then calls the selection handler with no
                ' arguments, which raises ItemSelected with an all-Nothing array and index -1.
                SelectedIndex = -1
                _Wrk = True
                TextBox1.Text = ""
                MyLV1.SelectedItems.Clear()
                _Wrk = False
                MyLV1_ItemSelectionChanged(Nothing, Nothing)
            End If
        End If
        ' Reached when nothing matched or when no columns exist.
        Return Nothing
    End Function
#End Region

#Region "_ExCB.Events & Delegates"
    Private Sub MyLV1_ItemSelectionChanged(ByVal sender As System.Object, _
                                           ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) _
                                           Handles MyLV1.ItemSelectionChanged
        ' Skipped while code selects a row (_Wrk), not the user, and for the old row's
        ' deselection, which is no pick.
        If _Wrk OrElse (e IsNot Nothing AndAlso Not e.IsSelected) Then Exit Sub
        ' RowSel has one value per column; when the handler is called without event arguments it
        ' stays all Nothing.
        Dim NC_1 As Integer = _NCols - 1
        Dim RowSel(0 To NC_1) As Object
        If Not e Is Nothing Then
            Try
                With MyLV1
                    ' e.ItemIndex is the position in the list as filtered and sorted, not
                    ' necessarily the row number in _ItmStr.
                    _SelRow = e.ItemIndex
                    _HideLV()
                    For F As Integer = 0 To NC_1
                        ' Logic cells come back as Booleans; every other cell, including an _Image
                        ' cell's index, comes back as its text.
                        If _ColAttr(F)._Type = DataType._LogicTxt OrElse _ColAttr(F)._Type = DataType._LogicImg _
                        Then RowSel(F) = _Char2Bool(.Items(_SelRow).SubItems(F).Text) _
                        Else RowSel(F) = .Items(_SelRow).SubItems(F).Text
                    Next
                    _Wrk = True
                    ' _Wrk stops TextChanged from refiltering the rows for this text.
                    TextBox1.Text = CStr(RowSel(DisplayColumn))
                    _Wrk = False
                End With
            Catch ex As Exception
                ' Errors are shown in a message box, but ItemSelected is still raised with
                ' whatever RowSel holds.
                MsgBox(ex.Message, , "ItemSelectionChanged")
            End Try
        End If
        RaiseEvent ItemSelected(RowSel, _SelRow)
    End Sub

    Private Sub ClearArrow()
        ' Resets the first column found with a sort arrow, realigns its header and repaints;
        ' ColumnClick keeps at most one column sorted, so stopping there is enough.
        For C As Integer = 0 To _NCols - 1
            With _ColAttr(C)
                If ._Sort > 0 Then
                    ._Sort = 0
                    SetItem(._Align, C)
                    MyLV1.Invalidate(True)
                    Exit For
                End If
            End With
        Next
    End Sub

    Private Sub MyLV1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles MyLV1.ColumnClick
        ' Both the control-wide Sortable setting and the column's own flag must be True.
        If _G_Sortab Then
            If _ColAttr(e.Column).Sortable Then
                With MyLV1
                    ' Other columns lose their arrow first, so only the clicked column shows one.
                    For C As Integer = 0 To _NCols - 1
                        If C <> e.Column Then
                            If _ColAttr(C)._Sort > 0 Then
                                _ColAttr(C)._Sort = 0
                                SetItem(_ColAttr(C)._Align, C)
                                .Invalidate(True)
                            End If
                        End If
                    Next
                    For C As Integer = 0 To _NCols - 1
                        If C = e.Column Then
                            ' _Sort alternates between 1 and 2 on each click, starting at 1; IL813
                            ' holds the arrow for each value at index _Sort - 1.
                            If _ColAttr(C)._Sort = 1 Then _ColAttr(C)._Sort = 2 Else _ColAttr(C)._Sort = 1
                            SetItem(_ColAttr(C)._Align, C)
                            ' Assigning a new sorter makes the ListView sort its items at once;
                            ' _SelectRow removes the sorter again when the filter set changes.
                            .ListViewItemSorter = New SortLV(e.Column, _ColAttr(C)._Type, _ColAttr(C)._Sort)
                        End If
                    Next
                End With
            End If
        End If
    End Sub

    Private Sub SetItem(ByVal HA As HorizontalAlignment, ByVal Index As Integer)
        ' This subroutine forces column alignement to change even if the column is empty
        Dim ItemInfo As Defs.HDITEM = Nothing
        ItemInfo.mask = 4
        ItemInfo.fmt = 32768 Or HA
        ' Called after each change of a column's _Sort, so the header item is refreshed through a
        ' direct message to the header window.
        Defs.SendMessage(MyLV1.Header.Handle, 4620, Index, ItemInfo)
    End Sub

    Private Sub MyLV1_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles MyLV1.DrawColumnHeader
        ' Headers are not painted while code is rebuilding or changing the list.
        If _Wrk Then Exit Sub
        e.DrawDefault = False
        ' Fills the header with Colors_.HeadBackColor and draws a raised frame: a dark outline,
        ' light top and left edges, and darker bottom and right edges.
        Dim HeadBrush As New SolidBrush(Colors_.HeadBackColor)
        e.Graphics.FillRectangle(HeadBrush, e.Bounds)
        Dim Bounds As Rectangle = e.Bounds
        Bounds.Width -= 1
        Bounds.Height -= 2
        e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, Bounds)
        Bounds.Width -= 1
        Bounds.Height -= 1
        e.Graphics.DrawLine(SystemPens.ControlLightLight, Bounds.X, Bounds.Y, Bounds.Right, Bounds.Y)
        e.Graphics.DrawLine(SystemPens.ControlLightLight, Bounds.X, Bounds.Y, Bounds.X, Bounds.Bottom)
        e.Graphics.DrawLine(SystemPens.ControlDark, Bounds.X + 1, Bounds.Bottom, Bounds.Right, Bounds.Bottom)
        e.Graphics.DrawLine(SystemPens.ControlDark, Bounds.Right, Bounds.Y + 1, Bounds.Right, Bounds.Bottom)
        ' Past the last column, the strip up to the control's right edge is filled in the header
        ' color too.
        If e.ColumnIndex = _NCols - 1 Then
            Dim FillRegion As New Rectangle(e.Bounds.Right, _
                                            e.Bounds.Top, _
                                            Width - e.Bounds.Right, _
                                            e.Bounds.Height)
            e.Graphics.FillRectangle(HeadBrush, FillRegion)
        End If
        HeadBrush.Dispose()

        ' HorizontalAlignment numbers Right as 1 and Center as 2, while TextFormatFlags uses 1 for
        ' HorizontalCenter and 2 for Right, so the two bits are swapped: Right gives 1 Or 4 = 5,
        ' and 5 Xor 1 Xor 2 = 6, which is Right plus VerticalCenter; Left gives 4 and is kept.
        Dim Flags As TextFormatFlags = e.Header.TextAlign Or TextFormatFlags.VerticalCenter
        If Flags > TextFormatFlags.VerticalCenter Then Flags = Flags Xor TextFormatFlags.HorizontalCenter Xor TextFormatFlags.Right
        ' The width of one space pads the header text on both sides.
        Dim Mes As Size = TextRenderer.MeasureText(" ", e.Font)
        Dim DrW As Integer = Mes.Width    ' Extra LRS buffer for text
        Bounds = Rectangle.Inflate(e.Bounds, -DrW, 0)
        TextRenderer.DrawText(e.Graphics, e.Header.Text, e.Font, Bounds, Colors_.HeadForeColor, Flags)

        If _ColAttr(e.ColumnIndex).Sortable Then
            If _ColAttr(e.ColumnIndex)._Sort > 0 Then
                ' The 8x13 arrow is centered vertically, so a 24-pixel header puts it 5 pixels
                ' down; ArrowOnRight moves it past the padded text area to the right end.
                e.Graphics.DrawImage(IL813.Images(_ColAttr(e.ColumnIndex)._Sort - 1), _
                                     e.Bounds.X + (DrW - 8) \ 2 + If(_ColAttr(e.ColumnIndex)._ArrowOnRight, Bounds.Width + DrW - 3, 2) _
                                     , e.Bounds.Y + (e.Bounds.Height - 13) \ 2 _
                                     , 8, 13 _
                                     )
            End If
        End If
        ' Get the text height to adjust the list row height
        If _1stCol Then
            Sizes_.ListRow_Height = Math.Max(Sizes_.ListRow_Height, Mes.Height)
            _ListRowHeight = Math.Max(Sizes_.ListRow_Height, _ListRowHeight)
            _1stCol = False
        End If
    End Sub

    Private Sub MyLV1_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles MyLV1.DrawSubItem
        ' Sub-items use the standard painting; only the headers are drawn by hand.
        e.DrawDefault = True
    End Sub

    Private Sub MyLV1_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles MyLV1.ColumnWidthChanging
        ' Unless resizing is allowed both for the whole control and for the column, the drag is
        ' cancelled and the width is held at the value given to AddColumn.
        If (_G_Resiz And _ColAttr(e.ColumnIndex).Resizable) Then Exit Sub
        e.Cancel = True
        e.NewWidth = _ColAttr(e.ColumnIndex)._Width
    End Sub

    Private Sub MyLV1_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles MyLV1.ColumnReordered
        Dim J% ' = Index of Column with OLDDisplayIndex
        ' Finds the column that sat at the old display position; if none matches, J stays 0 and
        ' column 0's flag decides.
        For C As Int32 = 0 To _NCols - 1
            If Columns.Item(C).DisplayIndex = e.OldDisplayIndex Then
                J = C
                Exit For
            End If
        Next
        ' Reordering needs both the control-wide flag and the column's own Reordable flag.
        If Not (_G_Reord And _ColAttr(J).Reordable) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' ItemArray holds one value per column, Booleans for logic columns and text otherwise; Index
    ''' is the list position, or -1 when nothing matched.
    ''' </summary>
    Public Event ItemSelected(ByVal ItemArray As System.Array, ByVal Index As Integer)
    ''' <summary>
    ''' Raised with True when the list opens, and with False by every _HideLV call, even when the
    ''' list was already hidden.
    ''' </summary>
    Public Event DropDownChanged(ByVal IsDroppedDown As Boolean)

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        ' Without filtering, the text box acts as a button: a click opens or closes the list.
        If Not _Filter Then Button1_MouseDown(Nothing, Nothing)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If _Filter Then
            ' With filtering on, Enter opens the list of matching rows as a left click would; any
            ' other key is typed normally.
            If e.KeyChar = ControlChars.Cr _
            Then _MB_Right = False : Button1_MouseDown(Nothing, Nothing) : Exit Sub
        Else
            ' Without filtering, every key is replaced by a null character, so typed keys do not
            ' reach the text.
            e.KeyChar = vbNullChar
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If _Wrk Then Exit Sub
        ' Each user edit rebuilds the filter set from scratch. A row is chosen when any of its
        ' stored strings contains Text (the text box contents), ignoring case, so "an" matches
        ' "Dan" and "ANT". Each match calls _SelectRow, which updates the counter and hides the
        ' list.
        Label1.Text = "0"
        _NSRows = 0 : _SRows = Nothing
        Dim Itm() As String
        For I% = 0 To _iRows
            Itm = MyLV1._ItmStr(I)
            For C As Integer = 0 To _NCols - 1
                If InStr(Itm(C), Text, CompareMethod.Text) > 0 Then
                    _SelectRow(I)
                    Exit For
                End If
            Next
        Next
        ' The list itself is rebuilt from the new set at the next drop-down.
        _TBtyped = True
    End Sub

    Private Sub Button1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseDown
        ' A second press while the list is open closes it.
        If MyLV1.Visible Then _HideLV() : Exit Sub
        ' Calls from code pass no arguments and count as a left click.
        _MB_Right = If(e Is Nothing, False, e.Button = MouseButtons.Right)
        _Wrk = True
        ' After typing, the list is rebuilt from the filtered rows and the typed text is
        ' remembered in _TxtBk.
        If _TBtyped Then
            _DisplayRows()
            If TextBox1.Text <> _TxtBk Then _TxtBk = TextBox1.Text
            _TBtyped = False
        Else
            ' With no typed change, an empty text box or a right click shows every row, rebuilding
            ' only when the list does not hold all of them; otherwise the list stays as it was.
            If TextBox1.Text = "" OrElse _MB_Right Then
                TextBox1.Text = ""
                If _iRows + 1 <> _NDRows Then
                    _SelectAllRows()
                    _DisplayRows()
                End If
            End If
        End If
        Label1.Text = MyLV1.Items.Count.ToString
        ' The drop-down is as wide as the columns plus _VSArea, but never narrower than
        ' MinimumWidth.
        Width = Math.Max(_MaxSiz, _MinWidth)
        MyLV1.Visible = True
        ' Height uses the item count plus one row slot, capped at MaxRowsDisp, with each slot one
        ' pixel taller than a row. For example, 3 items, a cap of 8, header 20 and rows 18 give 4
        ' slots and 20 + 1 + 4 * 19 = 97 pixels below the text area.
        Dim LvDH As Integer = Math.Min(_MaxDsp, MyLV1.Items.Count + 1)
        Dim LVHeight As Integer = Sizes_.ListHeader_Height + 1 + LvDH * (_ListRowHeight + 1)
        Height = _LblBoxH + LVHeight
        MyLV1.Height = LVHeight
        RaiseEvent DropDownChanged(True)
        _Wrk = False
    End Sub

    Private Sub TextBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseEnter
        Fade(Button1, True)
    End Sub

    Private Sub TextBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave
        Fade(Button1, False)
    End Sub

    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseEnter
        Fade(sender, True)
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseLeave
        Fade(sender, False)
    End Sub

    Private Sub Fade(ByVal Ctrl As Control, ByVal Hovering As Boolean)
        ' Animates the back color between white and the hover blue, and the fore color between
        ' white and black, in 15 steps of one sixteenth of the distance each, then sets the exact
        ' end colors. The pauses shrink from 30 to 2 ms, blocking the calling thread for about 240
        ' ms in all.
        Const qSteps As Int16 = 14

        ' ********************  from
        Dim sR As Int16 = If(Hovering, 255, 153)
        Dim sG As Int16 = If(Hovering, 255, 180)
        Dim sB As Int16 = If(Hovering, 255, 209)

        Dim sRF As Int16 = If(Hovering, 255, 0)
        Dim sGF As Int16 = If(Hovering, 255, 0)
        Dim sBF As Int16 = If(Hovering, 255, 0)

        ' ********************  to
        Dim dR As Int16 = If(Hovering, 153, 255)
        Dim dG As Int16 = If(Hovering, 180, 255)
        Dim dB As Int16 = If(Hovering, 209, 255)

        Dim dRF As Int16 = If(Hovering, 0, 255)
        Dim dGF As Int16 = If(Hovering, 0, 255)
        Dim dBF As Int16 = If(Hovering, 0, 255)

        ' ********************  steps
        Dim QuantR As Int16 = Math.Round((dR - sR) / 16, 0)
        Dim QuantG As Int16 = Math.Round((dG - sG) / 16, 0)
        Dim QuantB As Int16 = Math.Round((dB - sB) / 16, 0)

        Dim QuantRF As Int16 = Math.Round((dRF - sRF) / 16, 0)
        Dim QuantGF As Int16 = Math.Round((dGF - sGF) / 16, 0)
        Dim QuantBF As Int16 = Math.Round((dBF - sBF) / 16, 0)

        ' ********************  current color
        Dim cR As Int16 = sR
        Dim cG As Int16 = sG
        Dim cB As Int16 = sB

        Dim cRF As Int16 = sRF
        Dim cGF As Int16 = sGF
        Dim cBF As Int16 = sBF

        For StepNo As Int16 = 0 To qSteps
            cR += QuantR
            cG += QuantG
            cB += QuantB

            cRF += QuantRF
            cGF += QuantGF
            cBF += QuantBF

            Ctrl.BackColor = Color.FromArgb(cR, cG, cB)
            Ctrl.ForeColor = Color.FromArgb(cRF, cGF, cBF)

            Ctrl.Refresh()

            System.Threading.Thread.Sleep(30 - (StepNo * 2))
        Next

        ' ******************** Start/End Colors
        If Hovering Then
            Ctrl.BackColor = Color.FromArgb(153, 180, 209)
            Ctrl.ForeColor = Color.Black
        Else
            Ctrl.BackColor = Color.White
            Ctrl.ForeColor = Color.White
        End If
    End Sub

#End Region

#Region "_ExCB.Built-in functions"

    Private Sub ExCB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts collapsed to the text and counter area, with the list hidden.
        Me.Height = _LblBoxH
        MyLV1.Visible = False
        MyLV1.Font = Font
        MyLV1.BackColor = Colors_.ListBackColor
        MyLV1.ForeColor = Colors_.ListForeColor
        Label1.Font = Font
        TextBox1.BorderStyle = _BStyle
        TextBox1.Font = Font
        TextBox1.BackColor = Colors_.TBoxBackColor
        TextBox1.ForeColor = Colors_.TBoxForeColor

        MyLV1._HeaderHeight = Sizes_.ListHeader_Height
        MyLV1.HeadBackColor = Colors_.HeadBackColor
        MyLV1.HeadForeColor = Colors_.HeadForeColor
        ' IL is a 1-pixel-wide image list as tall as a row, which makes the list rows at least
        ' that tall.
        MyLV1.SmallImageList = IL
        _ListRowHeight = Sizes_.ListRow_Height
        IL.ImageSize = New Size(1, _ListRowHeight)
        MyLV1.Sortable = _G_Sortab
    End Sub

    Private Sub ExCB_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Only in the designer: the dragged width, at least 37, becomes MinimumWidth and the
        ' children are laid out again.
        If DesignMode Then
            If Me.Width < 37 Then Me.Width = 37
            _MinWidth = Me.Width
            TextBox1.Width = _MinWidth
            Label1.Width = _MinWidth - _TxtHeight
            Button1.Left = _MinWidth - _TxtHeight
            _CalcSize()
        End If
    End Sub

    Private Sub _SelectRow(ByVal Row As Integer)
        ' Appends Row to the filter set; ReDim Preserve creates the array when it is still
        ' Nothing.
        ReDim Preserve _SRows(0 To _NSRows)
        _SRows(_NSRows) = Row
        _NSRows += 1
        Label1.Text = _NSRows.ToString
        _HideLV()
        ' Removing the sorter keeps the next rebuild in _SRows order.
        MyLV1.ListViewItemSorter = Nothing
    End Sub

    Private Sub _SelectAllRows()
        ' Fills _SRows with 0 to _iRows so that the next _DisplayRows shows every row in added
        ' order; with no rows the array is empty and the count is 0.
        ReDim _SRows(0 To _iRows)
        For R As Int32 = 0 To _iRows
            _SRows(R) = R
        Next
        _NSRows = _iRows + 1
        Label1.Text = _NSRows.ToString
    End Sub

    Private Sub _DisplayRows()
        ' Rebuilds the list from _SRows: the sort arrow is cleared, embedded images and items are
        ' removed, and each chosen row is added at its position R.
        ClearArrow()
        MyLV1.ECClear()
        MyLV1.Items.Clear()
        _NDRows = 0
        If _NSRows > 0 Then
            ' ReDim Preserve may change only the last dimension, so _NCImg must stay the same
            ' between rebuilds once this array exists; Clear(True) drops it with the columns.
            If _NCImg > 0 Then ReDim Preserve _EC_Tmp(0 To _NCImg - 1, 0 To _NSRows - 1)
            For R As Int32 = 0 To _NSRows - 1
                AddSelRow(_SRows(R), R)
            Next
            ' Embedded image controls are created in a second pass, after every item exists, from
            ' the data that AddSelRow stored in _EC_Tmp.
            If _NCImg > 0 Then
                For R As Int32 = 0 To _NSRows - 1
                    For C As Int32 = 0 To _NCImg - 1
                        With _EC_Tmp(C, R)
                            MyLV1._AddEmbeddedControl(.Row, .Col, .Img, .Width, .Height, .SzMod)
                        End With
                    Next
                Next
            End If
        End If
    End Sub

    Private Function i_Of_C(ByVal C As Integer) As Integer
        ' Gets the index of a Column number in the array (_ColAttr)
        Dim I As Integer
        ' With _TCImg = {1, 4}, column 4 gives slot 1; a column not in the list gives _NCImg.
        For I = 0 To _NCImg - 1
            If _TCImg(I) = C Then Exit For
        Next
        Return I
    End Function

    Private Sub AddSelRow(ByVal FxdRow As Integer, ByVal SelRow As Integer)
        ' FxdRow is the row number in _ItmStr and SelRow the list position it gets; per-sub-item
        ' fonts and colors need UseItemStyleForSubItems set to False.
        Dim NewRow As New ListViewItem(MyLV1._ItmStr(FxdRow))
        NewRow.UseItemStyleForSubItems = False
        For C As Int32 = 0 To _NCols - 1
            If (_ColAttr(C)._Type = DataType._LogicTxt OrElse _ColAttr(C)._Type = DataType._LogicImg) Then
                If _ColAttr(C)._Type = DataType._LogicTxt Then NewRow.SubItems(C).Font = New Font("Wingdings", Sizes_.YesNo_Height, FontStyle.Regular)
                ' Stored "True" or "False" strings become marker characters, drawn in Wingdings
                ' for _LogicTxt and hidden under the image for _LogicImg.
                NewRow.SubItems(C).Text = _Bool2Char(CBool(NewRow.SubItems(C).Text))
            End If
            NewRow.SubItems(C).BackColor = _ColAttr(C)._BackColor
            NewRow.SubItems(C).ForeColor = If(_ColAttr(C)._Type > DataType._LogicTxt, _ColAttr(C)._BackColor, _ColAttr(C)._ForeColor)
        Next
        MyLV1.Items.Add(NewRow)
        For C As Int32 = 0 To _NCols - 1
            _Wrk = True
            ' Each image-drawn cell is queued in _EC_Tmp at its slot and list position: _LogicImg
            ' picks the recolored yes or no image from the marker, and _Image looks up
            ' MyLV1._Images by the stored index.
            If _ColAttr(C)._Type = DataType._LogicImg Then
                Dim X As Integer = i_Of_C(C)
                With _EC_Tmp(X, SelRow)
                    .Row = SelRow
                    .Col = C
                    .Img = If(_Char2Bool(NewRow.SubItems(C).Text), _ColAttr(C)._cbYes, _ColAttr(C)._cbNo)
                    .Width = _ColAttr(C)._ImgWidth
                    .Height = _ColAttr(C)._ImgHeight
                    .SzMod = SizeMode._Stretch
                End With
            ElseIf _ColAttr(C)._Type = DataType._Image Then
                Dim X As Integer = i_Of_C(C)
                With _EC_Tmp(X, SelRow)
                    .Row = SelRow
                    .Col = C
                    .Img = MyLV1._Images(Val(NewRow.SubItems(C).Text))
                    .Width = _ColAttr(C)._ImgWidth
                    .Height = _ColAttr(C)._ImgHeight
                    .SzMod = _ColAttr(C)._SizeMode
                End With
            End If
            _Wrk = False
        Next
        _NDRows += 1
        ' Any earlier selection position is void once the list is rebuilt.
        _SelRow = -1
    End Sub

    Private Sub _HideLV()
        ' Collapses the control back to the text area and MinimumWidth.
        MyLV1.Visible = False
        Me.Height = _LblBoxH
        Me.Width = _MinWidth
        RaiseEvent DropDownChanged(False)
    End Sub

    Private Function ChgColor(ByVal pbFrom As Image, ByVal ColorTo As Color) As Image
        ChgColor = Nothing
        ' Black needs no remapping, so the original image is returned rather than a copy.
        If ColorTo = Color.Black Then Return pbFrom

        ' Only pixels that are exactly black are replaced by ColorTo; all other colors stay as
        ' they were.
        Dim cm As New Imaging.ColorMap With {.OldColor = Color.Black, .NewColor = ColorTo}
        Dim remapTable() As Imaging.ColorMap = {cm}

        Dim ia As New Imaging.ImageAttributes
        ia.SetRemapTable(remapTable, Imaging.ColorAdjustType.Bitmap)

        ' The clone is drawn through the remap attributes into a new bitmap of the same size,
        ' which the caller keeps.
        Dim bmpTemp As Bitmap = pbFrom.Clone
        ChgColor = New Bitmap(bmpTemp.Width, bmpTemp.Height)

        Dim g As Graphics = Graphics.FromImage(ChgColor)
        g.DrawImage(bmpTemp, _
                    Rectangle.Round(ChgColor.GetBounds(GraphicsUnit.Pixel)), _
                    0, _
                    0, _
                    ChgColor.Width, _
                    ChgColor.Height, _
                    GraphicsUnit.Pixel, _
                    ia _
                    )
        g.Dispose()
        bmpTemp.Dispose()
        ia.Dispose()
    End Function

    Private Sub _CalcSize()
        ' Sizing locations, etc... Depending on user choices ans/or modifications
        Dim TB1 As New TextBox With {.Font = Font, .BorderStyle = Windows.Forms.BorderStyle.None}
        Dim TB2 As New TextBox With {.Font = Font, .BorderStyle = Windows.Forms.BorderStyle.FixedSingle}
        Dim Ht1% = TB1.Height
        Dim Ht2% = TB2.Height
        Dim LabHeight = Ht2 - 7
        TextBox1.BorderStyle = _BStyle
        TextBox1.Width = _MinWidth
        Label1.Height = LabHeight
        ' A borderless text box uses the shorter height, and every other style the bordered one.
        Dim LabHt1% = If(_BStyle = BorderStyle.None, Ht1, Ht2)
        Label1.Visible = _CtLoc > _CounterLoc.None
        ' TopLeft is 1, BottomLeft 2, TopRight 3 and BottomRight 4, so And 1 is nonzero only for
        ' TopLeft and TopRight, which put the counter above the text box.
        If (_CtLoc And _CounterLoc.TopLeft) > 0 Then
            Label1.Top = 0
            TextBox1.Top = LabHeight
        Else
            TextBox1.Top = 0
            Label1.Top = LabHt1
        End If
        ' Only TopRight (3) and BottomRight (4) exceed BottomLeft (2), so the right-hand
        ' positions right-align the count.
        Label1.TextAlign = If(_CtLoc > _CounterLoc.BottomLeft, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
        ' The collapsed height always reserves room for the counter, even when CounterLoc is None
        ' and the label is hidden.
        _LblBoxH = LabHt1 + LabHeight
        ' With the counter above, the list starts one pixel above the bottom of the area; with it
        ' below, the list moves up by the label height and covers the counter, so heights 20 and
        ' 13 give a list top of 32 or 19.
        MyLV1.Top = _LblBoxH - 1 - If((_CtLoc And _CounterLoc.TopLeft) = 0, LabHeight, 0)
        Me.Height = _LblBoxH
        Button1.Top = TextBox1.Top + 1
        ' The button is a square as tall as the text box, set against the control's right edge,
        ' and the counter label fills the width to its left.
        Button1.Width = LabHt1
        Button1.Height = LabHt1 - 1
        Button1.Left = Me.Width - LabHt1
        Label1.Width = Button1.Left
        Dim LineHeight% = TextRenderer.MeasureText(" ", Font).Height
        ' Rows and header are never shorter than one line of the font, and the header keeps 4
        ' pixels to spare.
        _ListRowHeight = Math.Max(Math.Max(LineHeight, Sizes.ListRow_Height), _ListRowHeight)
        MyLV1._HeaderHeight = Math.Max(Sizes.ListHeader_Height, LineHeight + 4)
        TB1.Dispose() : TB2.Dispose()
    End Sub

    Private Function _Bool2Char(ByVal VarBool As Boolean) As String
        ' Logic cells store one of two marker characters; _Char2Bool reads the first as True and
        ' any other text as False.
        Return If(VarBool, Chr(254), Chr(168))
    End Function

    Private Function _Char2Bool(ByVal VarChar As String) As Boolean
        Return VarChar = Chr(254)
    End Function

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' The transparent back color works because the style is enabled just before.
        BackColor = Color.Transparent
        _BStyle = Windows.Forms.BorderStyle.Fixed3D
        IL813.ImageSize = New Size(8, 13)
        ' Order matters: SortA is index 0, used when _Sort is 1, and SortD is index 1, used when
        ' _Sort is 2.
        IL813.Images.Add(My.Resources.SortA)   ' Check Resources folder for names via VS IDE
        IL813.Images.Add(My.Resources.SortD)
    End Sub

#End Region


End Class
