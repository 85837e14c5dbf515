' Defines a button description holding a button type, caption, command parameter and group-start
' flag, plus a TypeConverter attached to it so the Windows Forms designer can write instances into
' generated code. The converter accepts only existing items as input. For output it builds an
' InstanceDescriptor that rebuilds an item through its single-argument constructor, and leaves the
' other properties for the designer to write separately.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Globalization

Namespace InnerControls
<Serializable()> _
<TypeConverterAttribute(GetType(EllipsButtonItemConverter))> _
Public Class EllipsButtonItem

    Property ButtonType As DialogButton.ButtonTypeEnum = DialogButton.ButtonTypeEnum.None
    Property Text As String = ""
    Property CommandParameter As String = ""
    Property BeginGroup As Boolean = False
    ''' <summary>
    ''' Falls back to the standard caption for the button type when Text is empty, so an item built
    ''' with only a ButtonType still shows a label.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Text <> "" Then
            Return Text
        Else
            Return DialogButton.GetButtonText(Me.ButtonType)
        End If
    End Function

    Sub New()

    End Sub
    Sub New(ByVal ButType As DialogButton.ButtonTypeEnum, ByVal Txt As String, ByVal CmdParam As String, Optional ByVal mBeginGroup As Boolean = False)
        Me.ButtonType = ButType
        Me.Text = Txt
        Me.CommandParameter = CmdParam
        Me.BeginGroup = mBeginGroup
    End Sub

    ''' <summary>
    ''' The converter's InstanceDescriptor targets this constructor. If its signature changes,
    ''' GetConstructor returns Nothing and ConvertTo falls back to the base conversion.
    ''' </summary>
    Sub New(ByVal ButType As DialogButton.ButtonTypeEnum)
        Me.ButtonType = ButType
    End Sub
End Class

Public Class EllipsButtonItemConverter
    Inherits TypeConverter

    Public Sub New()

    End Sub
    Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType.Equals(GetType(EllipsButtonItem)) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        ' No string parsing is offered here; any other value goes to the base converter, which
        ' throws for types it cannot handle.
        If TypeOf value Is EllipsButtonItem Then
            Return value
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        If destinationType.Equals(GetType(Global.System.ComponentModel.Design.Serialization.InstanceDescriptor)) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is Nothing Then
            Throw New ArgumentException()
        End If
        If destinationType.Equals(GetType(Global.System.ComponentModel.Design.Serialization.InstanceDescriptor)) AndAlso TypeOf value Is EllipsButtonItem Then
            Dim constructor As ConstructorInfo = GetType(EllipsButtonItem).GetConstructor(New Type() {GetType(DialogButton.ButtonTypeEnum)})
            If constructor IsNot Nothing Then
                Dim ColumnCriteria As EllipsButtonItem = CType(value, EllipsButtonItem)
                ' Only ButtonType is passed as a constructor argument. The False isComplete flag
                ' tells the designer serializer that Text, CommandParameter and BeginGroup still
                ' need their own property assignments.
                Return New Global.System.ComponentModel.Design.Serialization.InstanceDescriptor(constructor, New List(Of Object)(New Object() {ColumnCriteria.ButtonType}), False)
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function


End Class

End Namespace
