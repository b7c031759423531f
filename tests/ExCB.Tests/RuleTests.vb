' Checks the rules under the control's features: SortLV ordering by text, date and number, filter
' matching, the Sz_ height limits, the designer's text and InstanceDescriptor forms of Sz_ and
' Co_, and how the list header lays itself out when it receives HDM_LAYOUT.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ExCB

' The rules and error paths that the jobs rest on.
Public Class RuleTests
    Inherits Host

    <Fact>
    Public Sub SortLV_Orders_Text_Dates_And_Numbers_Both_Ways()
        ' SortLV takes the column, a type (0 text, 1 date, 2 number) and an order (1 up, 2 down).
        Dim Sorted = Function(Type As Integer, Order As Integer, Texts As String()) As String()
                         Dim Items As ListViewItem() = Texts.Select(Function(T) New ListViewItem(T)).ToArray
                         Array.Sort(Items, New SortLV(0, Type, Order))
                         Return Items.Select(Function(I) I.Text).ToArray
                     End Function
        Assert.Equal({"a", "B", "c"}, Sorted(0, 1, {"c", "a", "B"}))
        Assert.Equal({"c", "B", "a"}, Sorted(0, 2, {"a", "c", "B"}))
        ' CStr uses the current culture, so the sorter parses the dates back the same way.
        Dim D1 As String = CStr(New Date(1999, 12, 20)), D2 As String = CStr(New Date(2000, 1, 10))
        Assert.Equal({D1, D2}, Sorted(1, 1, {D2, D1}))
        Assert.Equal({D2, D1}, Sorted(1, 2, {D1, D2}))
        ' A cell that is no date or number sorts first.
        Assert.Equal({"", D1, D2}, Sorted(1, 1, {D2, "", D1}))
        ' "x" is no number, so it sorts first.
        Assert.Equal({"x", "9", "10"}, Sorted(2, 1, {"10", "x", "9"}))
        ' Numbers compare by value: 9, 10, 100 rather than the text order 10, 100, 9.
        Assert.Equal({"9", "10", "100"}, Sorted(2, 1, {"100", "9", "10"}))
        Assert.Equal({"100", "10", "9"}, Sorted(2, 2, {"9", "100", "10"}))
    End Sub

    <Fact>
    Public Sub Filter_Matches_Any_Column_Ignoring_Case()
        CB.Filterable = True
        CB.AddColumn("Name")
        CB.AddColumn("Team")
        AddRows({"Alpha", "x"}, {"Beta", "HALL"}, {"Gamma", "y"})
        ' "aL" matches "Alpha" in the Name column and "HALL" in the Team column, so two rows pass.
        CB.TextBox1.Text = "aL"
        Assert.Equal("2", CB.Label1.Text)
        Press()
        Assert.Equal({"Alpha", "Beta"}, Listed(0))
    End Sub

    <Fact>
    Public Sub Sizes_Refuse_Heights_Below_Their_Limits()
        Dim S As New Sz_
        ' The header must be at least 20 high and a row at least 16.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.ListHeader_Height = 19)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.ListRow_Height = 15)
        ' The constructor applies the same limits, here to a row height of 15.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New Sz_(13, 13, 20, 15, 13))
        S.ListHeader_Height = 20
        S.ListRow_Height = 16
        ' Fields print in order: image height, image width, header height, row height, Yes/No
        ' height.
        Assert.Equal("13; 13; 20; 16; 13", S.ToString)
    End Sub

    <Fact>
    Public Sub Designer_Text_Form_Of_Sizes_And_Colors()
        Dim SC As TypeConverter = TypeDescriptor.GetConverter(GetType(Sz_))
        Dim S As Sz_ = SC.ConvertFrom("10; 11; 25; 18; 12")
        Assert.Equal("10; 11; 25; 18; 12", SC.ConvertToString(S))
        ' An InstanceDescriptor is the form that designer code is written from; invoking it
        ' rebuilds the same sizes.
        Dim ID As InstanceDescriptor = SC.ConvertTo(S, GetType(InstanceDescriptor))
        Assert.Equal("10; 11; 25; 18; 12", ID.Invoke.ToString)
        Dim Made As Sz_ = SC.CreateInstance(New Hashtable From {{"Image_Height", "1"}, {"Image_Width", "2"}, {"ListHeader_Height", "30"}, {"ListRow_Height", "40"}, {"YesNo_Height", "5"}})
        Assert.Equal("1; 2; 30; 40; 5", Made.ToString)
        ' A non-number, too few fields and a header height of 19 are all refused as
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() SC.ConvertFrom("10; x; 25; 18; 12"))
        Assert.Throws(Of ArgumentException)(Sub() SC.ConvertFrom("10; 11; 25"))
        Assert.Throws(Of ArgumentException)(Sub() SC.ConvertFrom("10; 11; 19; 18; 12"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() SC.CreateInstance(New Hashtable From {{"ListHeader_Height", "x"}}))

        Dim CC As TypeConverter = TypeDescriptor.GetConverter(GetType(Co_))
        ' Colour names include system colours such as Window and WindowText.
        Dim C As Co_ = CC.ConvertFrom("Red, Blue, Window, WindowText, Green, Gold")
        Assert.Equal(Color.Blue, C.HeadForeColor)
        Assert.Equal("Red, Blue, Window, WindowText, Green, Gold", CC.ConvertToString(C))
        Dim Colors As New Hashtable From {{"HeadBackColor", Color.Red}, {"HeadForeColor", Color.Blue}, {"ListBackColor", Color.White},
                                          {"ListForeColor", Color.Black}, {"TBoxBackColor", Color.Green}, {"TBoxForeColor", Color.Gold}}
        Assert.Equal("Red, Blue, White, Black, Green, Gold", CC.ConvertToString(CC.CreateInstance(Colors)))
        Assert.Throws(Of ArgumentException)(Sub() CC.ConvertFrom("Red, Blue"))
    End Sub

    <Fact>
    Public Sub Header_Layout_Takes_The_Set_Height()
        ' Assigning Sizes back to itself makes the control apply the changed height.
        CB.Sizes.ListHeader_Height = 33
        CB.Sizes = CB.Sizes
        Dim Header As Object = GetType(MyLV).GetField("Header", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(CB.MyLV1)
        Dim Rc As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(RECT)))
        Dim Wpos As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(WINDOWPOS)))
        Dim Layout As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(HDLAYOUT)))
        Try
            Marshal.StructureToPtr(New RECT With {.Left = 2, .Top = 0, .Right = 102, .Bottom = 80}, Rc, False)
            Marshal.StructureToPtr(New WINDOWPOS, Wpos, False)
            Marshal.StructureToPtr(New HDLAYOUT With {.prc = Rc, .pwpos = Wpos}, Layout, False)
            Dim M As Message = Message.Create(IntPtr.Zero, HDM_LAYOUT, IntPtr.Zero, Layout)
            Header.GetType.GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Header, {M})
            Dim W As WINDOWPOS = Marshal.PtrToStructure(Wpos, GetType(WINDOWPOS))
            ' For a rectangle from x 2 to 102, the header is placed at x 2, 100 wide and 33 high.
            Assert.Equal({2, 100, 33}, {W.x, W.cx, W.cy})
            ' The rectangle left for the rows starts at 32, one less than the header height.
            Assert.Equal(32, CType(Marshal.PtrToStructure(Rc, GetType(RECT)), RECT).Top)
        Finally
            Marshal.FreeHGlobal(Rc)
            Marshal.FreeHGlobal(Wpos)
            Marshal.FreeHGlobal(Layout)
        End Try
    End Sub

End Class
