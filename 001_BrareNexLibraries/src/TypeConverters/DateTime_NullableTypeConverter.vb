' Lets designers and property grids turn text into DateTime_Nullable values and emit construction
' code for them, through the TypeConverter attribute on the structure. Text is parsed by the
' string constructor, and design-time serialization rebuilds an instance from its Date value.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization

Namespace TypeConverters
    Public Class DateTime_NullableTypeConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                ' Uses the constructor's default yyyy-MM-dd format, so blank or unparsable text
                ' gives a null instance rather than an error.
                Return New DateTime_Nullable(CStr(value))
            End If

            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then Return True
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            If destinationType Is GetType(InstanceDescriptor) Then
                ' Points at the Date constructor. A null instance passes MinValue, which that
                ' constructor turns back into null.
                Dim x As System.Reflection.ConstructorInfo = GetType(DateTime_Nullable).GetConstructor(New Type() {GetType(Date)})
                Dim d As DateTime_Nullable = CType(value, DateTime_Nullable)
                Return New InstanceDescriptor(x, New Object() {d.Value})
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
End Namespace
