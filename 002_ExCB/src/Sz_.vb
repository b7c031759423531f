Imports System
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Globalization
''' <summary>
''' Shown in the Properties window as one expandable "a; b; c; d; e" entry, through Sz_Conv.
''' </summary>
<TypeConverterAttribute(GetType(Sz_Conv))> _
Public Class Sz_
    'V a r i a b l e s
    Private _ImgH As Integer = 13           'Images default Height
    Private _ImgW As Integer = 13           'Images default Width
    ''' <summary>
    ''' 20 and 16 are also the smallest values the header and row setters accept.
    ''' </summary>
    Private _HeadH As Integer = 20          'Listview Header default Height
    Private _RowH As Integer = 16           'Listview Rows Header default Height
    Private _YN_H As Integer = 13           'CheckBoxes default Height

    'P r o p e r t i e s 
    'Images Height
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("The Height of the Images in pixels")> _
    Public Property Image_Height() As Integer
        Get
            Return (_ImgH)
        End Get
        Set(ByVal value As Integer)
            _ImgH = value
        End Set
    End Property

    'Images Width
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("The Width of the Images in pixels")> _
    Public Property Image_Width() As Integer
        Get
            Return (_ImgW)
        End Get
        Set(ByVal value As Integer)
            _ImgW = value
        End Set
    End Property

    'Listview Header Height
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("The Height of the List Header in pixels")> _
    Public Property ListHeader_Height() As Integer
        Get
            Return (_HeadH)
        End Get
        Set(ByVal value As Integer)
            ' Designer edits, string conversion and the five-value constructor all go through
            ' these setters, so every path enforces the limits.
            If value < 20 Then Throw New ArgumentOutOfRangeException("ListHeader_Height", "Value must be greather than 19")
            _HeadH = value
        End Set
    End Property

    'Listview Rows Height
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("The Height of the List Rows in pixels")> _
    Public Property ListRow_Height() As Integer
        Get
            Return (_RowH)
        End Get
        Set(ByVal value As Integer)
            If value < 16 Then Throw New ArgumentOutOfRangeException("ListRow_Height", "Value must be greather than 15")
            _RowH = value
        End Set
    End Property

    'Im. "CheckBoxes" Height
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("The Height of the 'CheckBoxes' in pixels")> _
    Public Property YesNo_Height() As Integer
        Get
            Return (_YN_H)
        End Get
        Set(ByVal value As Integer)
            _YN_H = value
        End Set
    End Property

    'C o n s t r u c t o r s
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns through the property setters, so the header and row limits apply here too. Sz_Conv
    ''' looks up exactly this five-integer signature for its InstanceDescriptor.
    ''' </summary>
    Public Sub New(ByVal IH As Integer, ByVal IW As Integer, ByVal HH As Integer, ByVal Ro As Integer, ByVal CB As Integer)
        Image_Height = IH
        Image_Width = IW
        ListHeader_Height = HH
        ListRow_Height = Ro
        YesNo_Height = CB
    End Sub

    'Here goes the format string for the converter
    Public Overrides Function ToString() As String
        ' Uses the order Sz_Conv.ConvertFrom parses; the defaults give "13; 13; 20; 16; 13".
        Return (String.Format("{0}; {1}; {2}; {3}; {4}", _ImgH, _ImgW, _HeadH, _RowH, _YN_H))
    End Function

End Class

'This makes it possible using the Properties win. to expand and change members of Sz_ Class
Class Sz_Conv
    Inherits System.ComponentModel.ExpandableObjectConverter

    'This changes the members of Sz_ Class
    Public Overrides Function GetCreateInstanceSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Lets the Properties window rebuild an Sz_ from its edited sub-properties through
        ' CreateInstance.
        Return True

    End Function

    'This handles Sz_ Class Instances
    Public Overrides Function CreateInstance(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal propertyValues As System.Collections.IDictionary) As Object
        Dim _S As Sz_ = New Sz_

        With _S
            ' The property is passed ByRef, so VB writes the parsed result back through its
            ' setter. A value that fails to parse is written back as 0, which the two height
            ' setters reject with ArgumentOutOfRangeException.
            Integer.TryParse(propertyValues.Item("Image_Height"), .Image_Height)
            Integer.TryParse(propertyValues.Item("Image_Width"), .Image_Width)
            Integer.TryParse(propertyValues.Item("ListHeader_Height"), .ListHeader_Height)
            Integer.TryParse(propertyValues.Item("ListRow_Height"), .ListRow_Height)
            Integer.TryParse(propertyValues.Item("YesNo_Height"), .YesNo_Height)

        End With

        Return _S

    End Function

    'Variable to convert in this case converts "String" to Sz_ Object
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)

    End Function

    'Convert a string to a _Sizes Type
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Try
                Dim sr As String = value.ToString
                ' CInt accepts the space after each ";", so "13; 13; 20; 16; 13" gives five
                ' integers. Parts after the fifth are ignored.
                Dim ii() As Integer = Array.ConvertAll(sr.Split(";"c), Function(p As String) CInt(p))

                Dim S As Sz_ = New Sz_
                With S
                    .Image_Height = ii(0)
                    .Image_Width = ii(1)
                    .ListHeader_Height = ii(2)
                    .ListRow_Height = ii(3)
                    .YesNo_Height = ii(4)
                End With
                Return S

            Catch
                ' Fewer than five parts, a part that is not a number, or a height below its limit
                ' all end here as ArgumentException.
                Throw New ArgumentException("Cannot convert '" + CStr(value) + "' to type Integer")
            End Try

        End If

        Return MyBase.ConvertFrom(context, culture, value)

    End Function

    'Convert a value to a string 
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Dim S As Sz_
        If destinationType Is GetType(System.String) AndAlso TypeOf value Is Sz_ Then
            S = DirectCast(value, Sz_)
            Return (String.Format("{0}; {1}; {2}; {3}; {4}", S.Image_Height, S.Image_Width, S.ListHeader_Height, S.ListRow_Height, S.YesNo_Height))
        End If

        'Code to convert a Sz_ to InstanceDescriptor
        If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is Sz_ Then
            ' Lets the designer serialize the value as a call to the five-integer constructor. The
            ' argument list must keep that constructor's parameter order.
            Dim ci As ConstructorInfo = GetType(Sz_).GetConstructor(New Type() {GetType(Integer), GetType(Integer), GetType(Integer), GetType(Integer), GetType(Integer)})
            S = DirectCast(value, Sz_)
            Return New InstanceDescriptor(ci, New Integer() {S.Image_Height, S.Image_Width, S.ListHeader_Height, S.ListRow_Height, S.YesNo_Height})
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)

    End Function

End Class
