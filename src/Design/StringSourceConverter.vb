' Lets a designer serialize a string source as code: converting one to an InstanceDescriptor
' yields a call to its type's public parameterless constructor with no arguments, so only the type
' is kept and none of the object's state. Other conversions go to the base converter.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Reflection

Namespace Design

    Public NotInheritable Class StringSourceConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            ' Answering True here tells the designer that code generation is supported; every
            ' other target falls through to the base class.
            If destinationType.Equals(GetType(InstanceDescriptor)) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType.Equals(GetType(InstanceDescriptor)) Then
                Dim ci As ConstructorInfo = value.GetType.GetConstructor(System.Type.EmptyTypes)
                Return New InstanceDescriptor(ci, New Object() {})
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

    End Class

End Namespace
