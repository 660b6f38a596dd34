' Supplies XAML with the members of an enum type as an array of EnumerationMember objects, each
' pairing a value with its display text. ProvideValue walks the values of EnumType and asks
' GetDescription for each one's text. That text is the DescriptionAttribute on the matching field,
' or else the value's name. The constructor only rejects Nothing, while the enum and Nullable
' checks run in the EnumType setter.
Imports System.Windows.Markup
Imports System.ComponentModel
Imports System.Reflection

Public Class EnumerationExtension
    Inherits MarkupExtension
    Private _enumType As Type

    Public Sub New(enumType As Type)
        If IsNothing(enumType) Then
            Throw New ArgumentNullException("enumType")
        End If

        Me._enumType = enumType
    End Sub


    Public Property EnumType() As Type
        Get
            Return Me._enumType
        End Get
        Set(value As Type)
            ' Assigning the type already held does nothing, so no check runs for it.
            If Me._enumType <> value Then
                ' For a Nullable(Of T), the check runs on T, and T is what gets stored.
                Dim underlyingType As Type = If(IsNothing(Nullable.GetUnderlyingType(value)), value, Nullable.GetUnderlyingType(value))

                If Not underlyingType.IsEnum Then
                    Throw New ArgumentException("Type must be an Enum.")
                End If

                Me._enumType = underlyingType

            End If
        End Set
    End Property

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        ' GetValues returns one entry per declared field and throws if EnumType is not an enum
        ' type.
        Dim enumValues = [Enum].GetValues(EnumType)
        Return (From enumValue As Object In enumValues
                Select New EnumerationMember With {.Value = enumValue, .Description = Me.GetDescription(enumValue)}).ToArray()
    End Function

    Private Function GetDescription(enumValue As Object) As String
        Dim desc As String

        ' The value's ToString gives its field name, so GetField finds the declaring field. Only
        ' that field's own DescriptionAttribute is read, and when it has none the name itself is
        ' returned.
        Dim descriptionAttribute As DescriptionAttribute = DirectCast(EnumType.GetField(enumValue.ToString()) _
            .GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False) _
            .FirstOrDefault, Global.System.ComponentModel.DescriptionAttribute)

        If Not IsNothing(descriptionAttribute) Then
            desc = descriptionAttribute.Description
        Else
            desc = enumValue.ToString()
        End If

        Return desc
    End Function
End Class

Public Class EnumerationMember
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property
    Private m_Description As String
    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(value As Object)
            m_Value = value
        End Set
    End Property
    Private m_Value As Object
End Class
