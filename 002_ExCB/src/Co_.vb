' Holds the six colors for a list header, the list rows and a text box, and lets a designer
' property grid show them as one expandable entry. Co_Conv turns an instance into a
' comma-separated list of color names and parses such a list back into a new Co_. CreateInstance
' rebuilds the object from the grid's per-property values, so each edit produces a new Co_ rather
' than changing the old one. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization

''' <summary>
''' Binds the converter below to this type, so the property grid uses it to display, expand and
''' parse the value.
''' </summary>
<TypeConverterAttribute(GetType(Co_Conv))> _
Public Class Co_
    ''' <summary>
    ''' These defaults match the names ConvertFrom falls back to: Bisque and Black for the header,
    ''' and Window and WindowText for the rows and the text box.
    ''' </summary>
    Private _HeadBC As Color = Color.Bisque
    Private _HeadFC As Color = Color.Black
    Private _ListBC As Color = SystemColors.Window
    Private _ListFC As Color = SystemColors.WindowText
    Private TBoxBC As Color = SystemColors.Window
    Private TBoxFC As Color = SystemColors.WindowText

    '()P r o p e r t i e s
    'List Header BackColor Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("List Header BackColor")> _
    Public Property HeadBackColor() As Color
        Get
            Return _HeadBC
        End Get
        Set(ByVal value As Color)
            _HeadBC = value
        End Set
    End Property

    'List Header ForeColor Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("List Header ForeColor")> _
    Public Property HeadForeColor() As Color
        Get
            Return _HeadFC
        End Get
        Set(ByVal value As Color)
            _HeadFC = value
        End Set
    End Property

    'List Items BackColor Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("List Rows BackColor")> _
    Public Property ListBackColor() As Color
        Get
            Return _ListBC
        End Get
        Set(ByVal value As Color)
            _ListBC = value
        End Set
    End Property

    'List Items ForeColor Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("List Rows ForeColor")> _
    Public Property ListForeColor() As Color
        Get
            Return _ListFC
        End Get
        Set(ByVal value As Color)
            _ListFC = value
        End Set
    End Property

    'BackColor TBox Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("TextBox BackColor")> _
    Public Property TBoxBackColor() As Color
        Get
            Return TBoxBC
        End Get
        Set(ByVal value As Color)
            TBoxBC = value
        End Set
    End Property

    'ForeColor TBox Property
    <CategoryAttribute("_ExCB specifics"), DescriptionAttribute("TextBox ForeColor")> _
    Public Property TBoxForeColor() As Color
        Get
            Return TBoxFC
        End Get
        Set(ByVal value As Color)
            TBoxFC = value
        End Set
    End Property

    '(\C o n s t r u c t o r s)
    Public Sub New()
    End Sub

    Public Sub New(ByVal HBC As Color, _
                   ByVal HFC As Color, _
                   ByVal LBC As Color, _
                   ByVal LFC As Color, _
                   ByVal BBC As Color, _
                   ByVal BFC As Color)

        ' Arguments map in this order: header back, header fore, list back, list fore, text box
        ' back, text box fore. The string parsed in ConvertFrom uses the same order.
        HeadBackColor = HBC
        HeadForeColor = HFC
        ListBackColor = LBC
        ListForeColor = LFC
        TBoxBackColor = BBC
        TBoxForeColor = BFC

    End Sub

    Public Sub New(ByVal HBC As String, _
                   ByVal HFC As String, _
                   ByVal LBC As String, _
                   ByVal LFC As String, _
                   ByVal BBC As String, _
                   ByVal BFC As String)

        ' Color.FromName gives a known color for a recognised name such as "Bisque". An
        ' unrecognised name yields a color that is not a known color, with zero ARGB, and raises
        ' no exception.
        HeadBackColor = Color.FromName(HBC)
        HeadForeColor = Color.FromName(HFC)
        ListBackColor = Color.FromName(LBC)
        ListForeColor = Color.FromName(LFC)
        TBoxBackColor = Color.FromName(BBC)
        TBoxForeColor = Color.FromName(BFC)

    End Sub

End Class

Class Co_Conv
    Inherits System.ComponentModel.ExpandableObjectConverter

    'This makes possible to change members in this class using the Prop. window
    Public Overrides Function GetCreateInstanceSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Returning True makes the property grid call CreateInstance with all current sub-property
        ' values each time one of them is edited.
        Return True

    End Function

    'This changes Co_ Class instances
    Public Overrides Function CreateInstance(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal propertyValues As System.Collections.IDictionary) As Object
        ' The dictionary is keyed by the property names exactly as declared on Co_. Renaming a
        ' property without changing its key here breaks the rebuild.
        Dim CO As New Co_

        With CO
            .HeadBackColor = DirectCast(propertyValues.Item("HeadBackColor"), Color)
            .HeadForeColor = DirectCast(propertyValues.Item("HeadForeColor"), Color)
            .ListBackColor = DirectCast(propertyValues.Item("ListBackColor"), Color)
            .ListForeColor = DirectCast(propertyValues.Item("ListForeColor"), Color)
            .TBoxBackColor = DirectCast(propertyValues.Item("TBoxBackColor"), Color)
            .TBoxForeColor = DirectCast(propertyValues.Item("TBoxForeColor"), Color)

        End With


        Return (CO)

    End Function

    'variable to make possible to convert from a string to Co_ Class
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)

    End Function

    'Convert a string to Co_
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Try
                Dim r As String = CStr(value)
                Dim c(4) As String
                ' Split replaces the five-slot array sized above; its length is the number of
                ' commas plus one, so "Red, Blue" gives two parts. Fewer than six parts makes an
                ' index below fail, which the Catch turns into an ArgumentException. Parts after
                ' the sixth are ignored.
                c = Split(r, ",")

                If Not IsNothing(c) Then

                    If IsNothing(c(0)) Then c(0) = "Bisque"
                    If IsNothing(c(1)) Then c(1) = "Black"
                    If IsNothing(c(2)) Then c(2) = "Window"
                    If IsNothing(c(3)) Then c(3) = "WindowText"
                    If IsNothing(c(4)) Then c(4) = "Window"
                    If IsNothing(c(5)) Then c(5) = "WindowText"

                    ' Trim strips the space that ConvertTo puts after each comma, so "Bisque,
                    ' Black, Window, WindowText, Window, WindowText" round-trips to the default
                    ' colors.
                    Return New Co_(Color.FromName(c(0).Trim), Color.FromName(c(1).Trim), Color.FromName(c(2).Trim), Color.FromName(c(3).Trim), Color.FromName(c(4).Trim), Color.FromName(c(5).Trim))

                End If

            Catch ex As Exception
                ' Every failure inside the Try, including a bad index or a null part, surfaces as
                ' this one ArgumentException carrying the input text.
                Throw New ArgumentException("Can not convert '" + CStr(value) + "' to type Color")
            End Try

        End If

        ' Values that are not strings go to the base converter.
        Return MyBase.ConvertFrom(context, culture, value)

    End Function

    'Convert Object (Co_ Class) to String
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        If destinationType Is GetType(System.String) AndAlso TypeOf value Is Co_ Then
            Dim CO As Co_ = DirectCast(value, Co_)
            ' Color.Name is the known name for named colors. For a color built from ARGB values it
            ' is a hexadecimal string, which FromName does not map back to the same color.
            Return (String.Format("{0}, {1}, {2}, {3}, {4}, {5}", New Object() {CO.HeadBackColor.Name, _
                                                                                CO.HeadForeColor.Name, _
                                                                                CO.ListBackColor.Name, _
                                                                                CO.ListForeColor.Name, _
                                                                                CO.TBoxBackColor.Name, _
                                                                                CO.TBoxForeColor.Name}))

        End If

        ' Other target types, and values that are not Co_, go to the base converter.
        Return MyBase.ConvertTo(context, culture, value, destinationType)

    End Function

End Class
