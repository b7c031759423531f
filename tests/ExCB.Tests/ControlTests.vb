' Exercises the ExCB control end to end through the Host base, which shows a Form holding one
' control before each test. Each test builds columns with AddColumn, fills them with AddRows and
' then opens or closes the list with Press, which raises a left or right mouse-down on the drop
' button. User actions are replayed by calling the controls' protected On... methods through
' Raise, and private state such as the embedded picture boxes, column attributes and image fields
' is read by reflection. Every assertion checks what the user would see: cell texts, colours,
' sizes, the counter label and the ItemSelected or DropDownChanged events.
Imports System.IO
Imports DT = ExCB.ExCB.DataType

' One test for each of the control's jobs, on a control held by a shown Form.
Public Class ControlTests
    Inherits Host

    <Fact>
    Public Sub AddColumn_And_AddRow_Show_Every_DataType()
        Dim Pic As New Bitmap(5, 5)
        Dim PicFile As String = Path.Combine(Path.GetTempPath, "excb_test.png")
        ' A real PNG on disk lets the last picture column take a file path instead of a Bitmap.
        Pic.Save(PicFile, Imaging.ImageFormat.Png)
        CB.AddColumn("Text", ForeColor:=Color.Red, BackColor:=Color.Yellow)
        CB.AddColumn("Date", DataType:=DT._Date, Format:="yyyy-MM-dd")
        CB.AddColumn("Num", DataType:=DT._Numeric, Format:="0.00")
        CB.AddColumn("Txt", DataType:=DT._LogicTxt)
        CB.AddColumn("Img", DataType:=DT._LogicImg, ForeColor:=Color.Blue)
        CB.AddColumn("Pic", DataType:=DT._Image, ImgWidth:=20, ImgHeight:=30)
        CB.AddColumn("File", DataType:=DT._Image)
        AddRows({"a", New Date(2001, 2, 3), 3.5, True, False, Pic, PicFile})
        Press()
        Dim Row As ListViewItem = CB.Items(0)
        ' Each data type formats its own cell: the date and number use the column's Format, the
        ' logic text cell for True shows Chr(254), the logic picture cell for False shows
        ' Chr(168), and the two picture cells carry "0" and "1".
        Assert.Equal({"a", "2001-02-03", "3.50", Chr(254), Chr(168), "0", "1"}, Row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(S) S.Text))
        Assert.Equal(Color.Yellow, Row.SubItems(0).BackColor)
        Assert.Equal(Color.Red, Row.SubItems(0).ForeColor)
        ' The shared row image list is expected to be 32 pixels high, above the 30-pixel picture
        ' column.
        Assert.Equal(32, CB.MyLV1.SmallImageList.ImageSize.Height)
        ' The Yes/No picture is recoloured, and each picture cell holds its own picture box.
        Dim Img_No As Object = CB.GetType.GetField("Img_No", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(CB)
        ' Because the "Img" column has a ForeColor, it gets its own recoloured No picture rather
        ' than the control's shared one.
        Assert.NotSame(Img_No, CB._ColAttr(4)._cbNo)
        Dim Boxes = CB.MyLV1._EmbeddedControls.Cast(Of Object).Select(Function(E) E.Control).Cast(Of PictureBox).ToArray
        ' Three boxes: one each for the logic picture cell, the Bitmap cell and the file cell.
        Assert.Equal(3, Boxes.Length)
        Assert.Same(CB._ColAttr(4)._cbNo, Boxes(0).Image)
        Assert.Same(Pic, Boxes(1).Image)
        Assert.Equal(New Size(20, 30), Boxes(1).Size)
        ' The file cell holds the 5 by 5 picture read back from the saved PNG.
        Assert.Equal(New Size(5, 5), Boxes(2).Image.Size)
    End Sub

    <Fact>
    Public Sub Button_Drops_Down_And_Closes_The_List()
        Dim Changes As New List(Of Boolean)
        AddHandler CB.DropDownChanged, Sub(D) Changes.Add(D)
        CB.MaxRowsDisp = 2
        CB.AddColumn("A", 50)
        CB.AddColumn("B", 60)
        AddRows({"1", "x"}, {"2", "y"}, {"3", "z"})
        ' Clearing here keeps only the events raised by the two presses below.
        Changes.Clear()
        Press()
        Assert.True(CB.MyLV1.Visible)
        Assert.Equal("3", CB.Label1.Text)
        ' The control widens to the column widths 50 + 60 = 110 plus 21 pixels.
        Assert.Equal(110 + 21, CB.Width)
        ' With MaxRowsDisp = 2 the list height is the header height, plus 1, plus two rows of
        ' image height + 1 each.
        Assert.Equal(CB.Sizes.ListHeader_Height + 1 + 2 * (CB.MyLV1.SmallImageList.ImageSize.Height + 1), CB.MyLV1.Height)
        Press()
        Assert.False(CB.MyLV1.Visible)
        ' One True for opening and one False for closing, in that order.
        Assert.Equal({True, False}, Changes)
        ' Not Filterable: a click in the text box opens the list too.
        Raise(CB.TextBox1, "OnClick", EventArgs.Empty)
        Assert.True(CB.MyLV1.Visible)
        ' Read-only hides the button, locks the text box and disables the list.
        CB.Read_Only = True
        Assert.False(CB.Button1.Visible)
        Assert.True(CB.TextBox1.ReadOnly)
        Assert.False(CB.MyLV1.Enabled)
    End Sub

    <Fact>
    Public Sub Typing_Filters_The_List()
        CB.Filterable = True
        CB.AddColumn("Name")
        AddRows({"Anna"}, {"Bob"}, {"Hannah"})
        ' Setting the text filters at once: "ann" matches "Anna" and "Hannah" ignoring case, so
        ' the counter reads 2.
        CB.TextBox1.Text = "ann"
        Assert.Equal("2", CB.Label1.Text)
        Raise(CB.TextBox1, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        Assert.Equal({"Anna", "Hannah"}, Listed(0))
        Press()
        ' A right press clears the typed text and puts all three rows back.
        Press(MouseButtons.Right)
        Assert.Equal("", CB.TextBox1.Text)
        Assert.Equal(3, CB.Items.Count)
        CB.TextBox1.Text = "bob"
        Raise(CB.TextBox1, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        Assert.Equal({"Bob"}, Listed(0))
        Press()
        CB.TextBox1.Text = ""
        ' Opening with an empty filter text restores the full list.
        Press()
        Assert.Equal(3, CB.Items.Count)
        ' Not Filterable: typed characters are discarded.
        CB.Filterable = False
        Dim Key As New KeyPressEventArgs("a"c)
        Raise(CB.TextBox1, "OnKeyPress", Key)
        ' The key is swallowed by setting its character to the null character.
        Assert.Equal(vbNullChar, Key.KeyChar)
    End Sub

    <Fact>
    Public Sub Picking_A_Row_Or_Its_Picture_Selects_It()
        ' -2 marks "no event yet", so it differs from both -1 and any row index.
        Dim Picked As Object() = Nothing, At As Integer = -2, Events As Integer = 0
        AddHandler CB.ItemSelected, Sub(A, I)
                                        Picked = A
                                        At = I
                                        Events += 1
                                    End Sub
        CB.DisplayColumn = 1
        CB.AddColumn("Yes", DataType:=DT._LogicImg)
        CB.AddColumn("Name")
        AddRows({True, "Al"}, {False, "Bo"})
        Press()
        ' Selecting a row copies its DisplayColumn cell into the text box, closes the list and
        ' raises ItemSelected with the row's values and index.
        CB.Items(1).Selected = True
        Assert.Equal("Bo", CB.TextBox1.Text)
        Assert.False(CB.MyLV1.Visible)
        Assert.Equal({CObj(False), "Bo"}, Picked)
        Assert.Equal(1, At)
        Press()
        Events = 0
        ' Embedded control 0 is row 0's Yes picture; clicking it selects that row.
        Raise(CB.MyLV1._EmbeddedControls(0).Control, "OnClick", EventArgs.Empty)
        Assert.Equal("Al", CB.TextBox1.Text)
        ' The old row's deselection raises nothing.
        Assert.Equal(1, Events)
        Assert.Equal(0, At)
        Assert.Equal(True, Picked(0))
    End Sub

    <Fact>
    Public Sub Header_Click_Sorts_Up_Then_Down()
        CB.AddColumn("Name")
        CB.AddColumn("Pic", DataType:=DT._Image)
        CB.AddColumn("Fixed", Sortable:=False)
        AddRows({"b", New Bitmap(1, 1), "1"}, {"C", New Bitmap(2, 2), "2"}, {"a", New Bitmap(3, 3), "3"})
        Press()
        ' The first click on a column sorts it up, case-insensitively, and records 1 in that
        ' column's _Sort.
        Raise(CB.MyLV1, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"a", "b", "C"}, Listed(0))
        Assert.Equal({1, 0, 0}, CB._ColAttr.Select(Function(A) A._Sort))
        ' A second click on the same column reverses it and records 2.
        Raise(CB.MyLV1, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"C", "b", "a"}, Listed(0))
        Assert.Equal({2, 0, 0}, CB._ColAttr.Select(Function(A) A._Sort))
        ' Column 2 was added with Sortable:=False, so the order and sort marks stay.
        Raise(CB.MyLV1, "OnColumnClick", New ColumnClickEventArgs(2))
        Assert.Equal({"C", "b", "a"}, Listed(0))
        ' Each picture still belongs to its row: clicking the top row's picture picks "C".
        Dim Top = CB.MyLV1._EmbeddedControls.Cast(Of Object).First(Function(E) E.Control.Image.Width = 2)
        Raise(Top.Control, "OnClick", EventArgs.Empty)
        Assert.Equal("C", CB.TextBox1.Text)
        ' SelectedIndex counts rows in their current sorted order.
        Assert.Equal(0, CB.SelectedIndex)
    End Sub

    <Fact>
    Public Sub Columns_Resize_And_Reorder_Only_Where_Allowed()
        CB.Resizable = True
        CB.AddColumn("Free", 50)
        CB.AddColumn("Fixed", 60, Resizable:=False, Reordable:=False)
        AddRows({"1", "2"})
        Press()
        Dim Free As New ColumnWidthChangingEventArgs(0, 90)
        ' Column 0 is resizable, so the width change goes through.
        Raise(CB.MyLV1, "OnColumnWidthChanging", Free)
        Assert.False(Free.Cancel)
        Dim Fixed As New ColumnWidthChangingEventArgs(1, 90)
        Raise(CB.MyLV1, "OnColumnWidthChanging", Fixed)
        Assert.True(Fixed.Cancel)
        ' A fixed column cancels the change and keeps its width of 60.
        Assert.Equal(60, Fixed.NewWidth)
        ' Reordable is off for the whole control, so no column moves.
        Dim Move As New ColumnReorderedEventArgs(0, 1, CB.Columns(0))
        Raise(CB.MyLV1, "OnColumnReordered", Move)
        Assert.True(Move.Cancel)
        ' With Reordable on for the control, the move is accepted.
        CB.Reordable = True
        Move = New ColumnReorderedEventArgs(0, 1, CB.Columns(0))
        Raise(CB.MyLV1, "OnColumnReordered", Move)
        Assert.False(Move.Cancel)
    End Sub

    <Fact>
    Public Sub Rows_Are_Selected_By_Code()
        Dim At As Integer = -2
        AddHandler CB.ItemSelected, Sub(A, I) At = I
        CB.AddColumn("Name")
        CB.AddColumn("Yes", DataType:=DT._LogicTxt)
        ' No row yet: nothing matches.
        Assert.Null(CB.RowSelect(0, "Bob"))
        AddRows({"Bob", True}, {"Al", False})
        ' Before the list was ever opened, as after a filter, the row is put back first.
        CB.SelectedIndex = 1
        Assert.Equal(1, CB.SelectedIndex)
        Assert.Equal("Al", CB.Text)
        Assert.Equal(1, At)
        ' An index past the last row clears both the selection and the text.
        CB.SelectedIndex = 5
        Assert.Equal(-1, CB.SelectedIndex)
        Assert.Equal("", CB.Text)
        ' A match in the first row stays selected.
        CB.Text = "BOB"
        Assert.True(CB.Items(0).Selected)
        Assert.Equal(0, CB.SelectedIndex)
        Assert.Equal("Bob", CB.Text)
        ' Text matching no row leaves nothing selected.
        CB.Text = "Cy"
        Assert.Empty(CB.MyLV1.SelectedItems)
        ' With two arguments RowSelect returns the matching row's index: "al" finds row 1,
        ' ignoring case.
        Assert.Equal(1, CB.RowSelect(0, "al"))
        ' A third argument asks for that column's value in the matched row instead: Bob's Yes cell
        ' is True.
        Assert.Equal(True, CB.RowSelect(0, "Bob", 1))
        Assert.Equal("Al", CB.RowSelect(1, False, 0))
        Assert.Null(CB.RowSelect(0, "Cy"))
        ' The failed match raises ItemSelected with -1.
        Assert.Equal(-1, At)
        Assert.Equal(-1, CB.SelectedIndex)
        Assert.Empty(CB.MyLV1.SelectedItems)
    End Sub

    <Fact>
    Public Sub Clear_Empties_Rows_And_Columns_Then_Refills()
        CB.AddColumn("Name")
        CB.AddColumn("Pic", DataType:=DT._Image)
        AddRows({"Al", New Bitmap(1, 1)}, {"Bo", New Bitmap(1, 1)})
        Press()
        Dim OldBox As Control = CB.MyLV1._EmbeddedControls(0).Control
        ' Clear without arguments disposes the rows' picture boxes but keeps the columns.
        CB.Clear()
        Assert.True(OldBox.IsDisposed)
        Assert.Equal(0, CB.Count)
        Assert.Empty(CB.Items)
        Assert.Equal(2, CB.Columns.Count)
        AddRows({"Cy", New Bitmap(1, 1)})
        Press()
        Assert.Equal({"Cy"}, Listed(0))
        ' Clear(True) removes the columns as well.
        CB.Clear(True)
        Assert.Empty(CB.Columns)
        ' The new columns count their pictures afresh: one more picture column than before.
        CB.AddColumn("Name")
        CB.AddColumn("Pic", DataType:=DT._Image)
        CB.AddColumn("Yes", DataType:=DT._LogicImg)
        AddRows({"Di", New Bitmap(2, 2), True})
        Press()
        Assert.Equal({"Di"}, Listed(0))
        Assert.Equal("1", CB.Label1.Text)
        ' The one row has two picture cells, the Pic and the Yes picture, so two boxes.
        Assert.Equal(2, CB.MyLV1._EmbeddedControls.Count)
    End Sub

    <Fact>
    Public Sub Appearance_Properties_Lay_Out_The_Control()
        ' Co_ takes its colours in order: header back and fore, list back and fore, then text box
        ' back and fore.
        CB.Colors = New Global.ExCB.Co_(Color.Red, Color.Blue, Color.White, Color.Black, Color.Green, Color.Gold)
        Assert.Equal(Color.Green, CB.TextBox1.BackColor)
        Assert.Equal(Color.Gold, CB.TextBox1.ForeColor)
        ' TopLeft puts the counter above the text box, aligned left.
        CB.CounterLoc = Global.ExCB.ExCB._CounterLoc.TopLeft
        Assert.True(CB.Label1.Visible)
        Assert.Equal(0, CB.Label1.Top)
        Assert.True(CB.TextBox1.Top > 0)
        Assert.Equal(ContentAlignment.MiddleLeft, CB.Label1.TextAlign)
        ' BottomRight puts the counter below the text box, aligned right.
        CB.CounterLoc = Global.ExCB.ExCB._CounterLoc.BottomRight
        Assert.Equal(0, CB.TextBox1.Top)
        Assert.True(CB.Label1.Top > 0)
        Assert.Equal(ContentAlignment.MiddleRight, CB.Label1.TextAlign)
        CB.CounterLoc = Global.ExCB.ExCB._CounterLoc.None
        Assert.False(CB.Label1.Visible)
        CB.BorderStyle = BorderStyle.None
        Assert.Equal(BorderStyle.None, CB.TextBox1.BorderStyle)
        CB.Font = New Font("Arial", 14)
        Assert.Equal(14, CB.TextBox1.Font.Size)
        Assert.Equal(14, CB.MyLV1.Font.Size)
        CB.MinimumWidth = 10
        ' A requested minimum of 10 is raised to 37, and the text box takes that width.
        Assert.Equal(37, CB.MinimumWidth)
        Assert.Equal(37, CB.TextBox1.Width)
        CB.GridLines = False
        Assert.False(CB.MyLV1.GridLines)
    End Sub

    <Fact>
    Public Sub Helpers_Give_Images_Colors_And_Counts()
        Dim Pic As New Bitmap(2, 2)
        CB.AddColumn("Name")
        CB.AddColumn("Pic", DataType:=DT._Image)
        ' With no rows there is no picture to return.
        Assert.Null(CB.GetImage(0))
        AddRows({"Al", Pic}, {"Bo", Nothing})
        Assert.Same(Pic, CB.GetImage(0))
        Assert.Null(CB.GetImage(1))
        ' Indexes past the last row or below zero give Nothing.
        Assert.Null(CB.GetImage(2))
        Assert.Null(CB.GetImage(-1))
        ' Red packs as alpha FF, red FF, green 00, blue 00, giving &HFFFF0000.
        Assert.Equal(&HFFFF0000, CB.ARGB(Color.Red))
        Assert.Equal(2, CB.Count)
        Assert.Equal("Pic", CB.Columns(1).Text)
        Press()
        Assert.Equal("Bo", CB.Items(1).Text)
    End Sub

    <Fact>
    Public Sub Hovering_Fades_The_Button_And_Back()
        Raise(CB.TextBox1, "OnMouseEnter", EventArgs.Empty)
        ' Hovering over the text box colours the button (153, 180, 209) with black text.
        Assert.Equal(Color.FromArgb(153, 180, 209).ToArgb, CB.Button1.BackColor.ToArgb)
        Assert.Equal(Color.Black.ToArgb, CB.Button1.ForeColor.ToArgb)
        ' Leaving the button returns its back colour to white.
        Raise(CB.Button1, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(Color.White.ToArgb, CB.Button1.BackColor.ToArgb)
        Raise(CB.Button1, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(Color.FromArgb(153, 180, 209).ToArgb, CB.Button1.BackColor.ToArgb)
        Raise(CB.TextBox1, "OnMouseLeave", EventArgs.Empty)
        ' Leaving the text box sets the button's text colour to white.
        Assert.Equal(Color.White.ToArgb, CB.Button1.ForeColor.ToArgb)
    End Sub

End Class
