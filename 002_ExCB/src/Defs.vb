Imports System.Runtime.InteropServices
''' <summary>
''' Friend keeps these declarations inside this assembly; the Public fields below are shared by
''' every piece of code in it.
''' </summary>
Friend Module Defs
    'HDLAYOUT Structure for setting the Listview Header Height
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HDLAYOUT
        ''' <summary>
        ''' Field order mirrors the native HDLAYOUT: a pointer to the RECT the header may use, then
        ''' a pointer to the WINDOWPOS it fills in. Sequential layout keeps that order when
        ''' marshalled.
        ''' </summary>
        Public prc As IntPtr
        Public pwpos As IntPtr
    End Structure

    'WINDOWPOS Structure for setting the Listview Header Height
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure WINDOWPOS
        ''' <summary>
        ''' Field order and types must stay as they are, because HeaderControl reads and writes this
        ''' structure directly in native memory.
        ''' </summary>
        Public hWnd As IntPtr
        Public hWndInsertAfter As IntPtr
        Public x As Integer
        Public y As Integer
        Public cx As Integer
        Public cy As Integer
        Public flags As UInteger
    End Structure

    'RECT Structure for setting the Listview Header Height
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        ''' <summary>
        ''' Same ordering rule. Right and Bottom are edges, not sizes, so width is Right - Left.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    '_EC - Structure containing EmbeddedControls Data
    <Serializable()> _
    Public Structure _EC
        Public Row As Integer
        Public Col As Integer
        Public Control As Control
        Public Item As ListViewItem
        Public Type As Integer
    End Structure

    '_ECT - Structure keeping, per image column and displayed row, the picture to embed
    Public Structure _ECT
        Public Row As Integer
        Public Col As Integer
        Public Img As Image
        Public Width As Integer
        Public Height As Integer
        Public SzMod As ExCB.SizeMode
    End Structure


    '_LVIStr - Structure containing ListViewItems Data
    Public Structure _LVIStr
        Public Value As Object
        Public Type As Integer        '0=String(Text); 1=NumBer(Integer), 2=Decimal Number(Single); 4=Boolean((True or Yes) or (False or No))
        Public hAlign As System.Windows.Forms.HorizontalAlignment
        Public _Font As Font
        Public BC As Color
        Public FC As Color
    End Structure

    '_cAttr - Structure containing ListViewColumn Attributes
    Public Structure _cAttr
        Public _Type As Integer                'ExCB.DataType: 0=_Text; 1=_Date; 2=_Numeric; 3=_LogicTxt; 4=_LogicImg; 5=_Image
        Public _Format As String
        Public _Align As System.Windows.Forms.HorizontalAlignment
        Public _X As Integer
        Public _Width As Integer
        Public Resizable As Boolean
        Public Reordable As Boolean
        Public Sortable As Boolean
        Public _ArrowOnRight As Boolean
        Public _BackColor As Color
        Public _ForeColor As Color
        Public _cbNo As Image
        Public _cbYes As Image
        Public _SizeMode As ExCB.SizeMode
        Public _Sort As Integer                '0=Unsorted; 1=Ascending; 2=Descending
        Public _ImgIdx As Integer
        Public _ImgHeight As Integer
        Public _ImgWidth As Integer
    End Structure

    'HDITEM - Header item, as the native header reads it up to fmt
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HDITEM
        Public mask As Integer
        Public cxy As Integer
        Public pszText As IntPtr
        Public hbm As IntPtr
        Public cchTextMax As Integer
        Public fmt As Integer
    End Structure

    '_TBox - Structure TextBox Control
    Public Structure _TBox
        Public _Xcd As Integer
        Public _Ycd As Integer
        Public _Text As String
        Public _TBox As TextBox
    End Structure

    'Align - Align Values Enumeration
    Public Enum Align
        ''' <summary>
        ''' These numbers match HorizontalAlignment (Left 0, Right 1, Center 2). MyLV.WndProc tests
        ''' a HorizontalAlignment field against these cases, so the values must not change.
        ''' </summary>
        _Left = 0
        _Right = 1
        _Center = 2
    End Enum

    'EditType - E. Type Values Enumeration
    <Flags()> _
    Public Enum EditType
        ''' <summary>
        ''' Each value is a separate bit, so kinds can be combined, e.g. TextBox Or CheckBox = 5.
        ''' </summary>
        _None = 0
        TextBox = 1
        ComboBox = 2
        CheckBox = 4
        Date_Picker = 8
        NumericUD = 16
    End Enum

    'Picture Action Values Enumeration
    Public Enum PicAction
        _Add
        _Del
    End Enum

    'V A R I A B L E S
    Public _iSz As Sz_ = New Sz_
    ''' <summary>
    ''' There is one instance of each for the whole assembly, so every reader sees the same sizes
    ''' and colours.
    ''' </summary>
    Public _Colors As Co_ = New Co_

    Public _Ts_Auto As ToolStripItem
    Public _Ts_Change As ToolStripItem
    Public _Ts_Normal As ToolStripItem
    Public _Ts_Zoom As ToolStripItem

    Public _INVAL As Object
    ''' <summary>
    ''' A date literal with only a time carries the date 1/1/0001, so this equals DateTime.MinValue.
    ''' </summary>
    Public NULLDATE As DateTime = #12:00:00 AM#

    'DECLARATIONS 

    'Handle messages
    Public Const WM_USER = &H400
    Public Const WM_NOTIFY = &H4E
    Public Const WM_NOTIFYREFLECT = WM_USER + &H1C00
    Public Const WM_NCHITTEST = &H84
    Public Const WM_PAINT = &HF
    Public Const WM_PARENTNOTIFY = &H210
    Public Const WM_LBUTTONDOWN = &H201
    Public Const WM_LBUTTONUP = &H202
    Public Const WM_MOUSEMOVE = &H200
    Public Const WM_TIMER = &H113

    'Listview Header messages
    Public Const LVM_FIRST As Integer = &H1000
    ''' <summary>
    ''' &amp;H1000 + 31 = &amp;H101F. It asks the list for the window handle of its header.
    ''' </summary>
    Public Const LVM_GETHEADER As Integer = (LVM_FIRST + 31)
    Public Const LVM_GETITEMPOSITION As Integer = LVM_FIRST + 16
    Public Const HDM_LAYOUT As Integer = 4613

    'mouse land on Listview Header
    Public Const HTTRANSPARENT = (-1)

    Public Const TCM_GETITEMRECT As Integer = &H130A

    'Declarations to get Errors Description
    Public Declare Auto Function LocalAlloc Lib "Kernel32" (ByVal flags As Integer, ByVal count As Integer) As IntPtr
    Public Declare Auto Function LocalFree Lib "Kernel32" (ByVal pointer As IntPtr) As IntPtr

    ''' <summary>
    ''' Bound to the ANSI entry point, with lParam passed as a plain Integer.
    ''' </summary>
    Public Declare Function SendMessageLong Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As Integer) As Integer

    Public Declare Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Rectangle) As Integer
    Public Declare Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As HDITEM) As Integer
End Module
