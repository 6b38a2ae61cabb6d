' Holds the data going into and out of a digital display as two read-only value types. The input
' holds a value, which is a String from one constructor or a boxed Double from the other. It also
' holds an average, a unit, a format, a target size and a default color. The output holds a Bitmap
' with its text, an average, a switch contact and a color. Fields are set only by constructors, so
' a change means building a new instance. The input type's equality decides whether two inputs
' match.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.Drawing
Imports System.ComponentModel
Imports System.Diagnostics


Namespace Structures
    <DebuggerNonUserCode()>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Structure DigitalDisplayOutputData

        ''' <summary>
        ''' Copies of the structure, including the one made by the copy constructor, share this one
        ''' Bitmap object. Nothing in these types disposes it.
        ''' </summary>
        Public ReadOnly Bitmap As Bitmap
        Public ReadOnly Text As String
        'info
        Public ReadOnly valueAvg As Double
        Public ReadOnly ActiveSwitchContact As ISwitchContact
        Public ReadOnly ActiveColor As Color

        ''' <summary>
        ''' Copies only Bitmap and Text. valueAvg, ActiveSwitchContact and ActiveColor keep their
        ''' defaults, and the Bitmap object is shared.
        ''' </summary>
        Public Sub New(ByVal vOutputData As DigitalDisplayOutputData)

            Bitmap = vOutputData.Bitmap
            Text = vOutputData.Text

        End Sub

        Public Sub New(ByVal vBitmap As Bitmap,
                       ByVal vText As String,
                       ByVal valueAvg As Double,
                       ByVal vActiveSwitchContact As ISwitchContact,
                       ByVal vActiveColor As Color)

            Bitmap = vBitmap
            Text = vText
            Me.valueAvg = valueAvg
            ActiveSwitchContact = vActiveSwitchContact
            ActiveColor = vActiveColor

        End Sub

        Public Overrides Function ToString() As String
            ' Only Text is shown, so outputs that differ in bitmap, average or color give the same
            ' debugger text.
            Return "{Text=""" & Text & """}"
        End Function
    End Structure

    <DebuggerNonUserCode()>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Public Structure DigitalDisplayInputData

        ''' <summary>
        ''' IsNumeric shows which constructor filled this field: False with a String, True with a
        ''' boxed Double. A default instance holds Nothing.
        ''' </summary>
        Public ReadOnly value As Object
        Public ReadOnly valueAvg As Double
        Public ReadOnly Unit As String
        Public ReadOnly Format As String
        Public ReadOnly BitmapContainerSize As Size
        Public ReadOnly DefaultColor As Color
        Public ReadOnly IsNumeric As Boolean

        ''' <summary>
        ''' Copies every field, so unlike the output copy constructor nothing is dropped. value
        ''' still refers to the same boxed object.
        ''' </summary>
        Public Sub New(ByVal vInputData As DigitalDisplayInputData)

            value = vInputData.value
            valueAvg = vInputData.valueAvg
            Unit = vInputData.Unit
            Format = vInputData.Format
            BitmapContainerSize = vInputData.BitmapContainerSize
            DefaultColor = vInputData.DefaultColor
            IsNumeric = vInputData.IsNumeric

        End Sub

        ''' <summary>
        ''' Unit and Format stay Nothing and valueAvg stays 0.
        ''' </summary>
        Public Sub New(ByVal value As String,
                       ByVal vBitmapContainerSize As Size,
                       ByVal vDefaultColor As Color)

            Me.value = value
            BitmapContainerSize = vBitmapContainerSize
            DefaultColor = vDefaultColor
            IsNumeric = False

        End Sub

        Public Sub New(ByVal value As Double,
                       ByVal valueAvg As Double,
                       ByVal vUnit As String,
                       ByVal vFormat As String,
                       ByVal vBitmapContainerSize As Size,
                       ByVal vDefaultColor As Color)

            Me.value = value
            Me.valueAvg = valueAvg
            Unit = vUnit
            Format = vFormat
            BitmapContainerSize = vBitmapContainerSize
            DefaultColor = vDefaultColor
            IsNumeric = True

        End Sub

        ''' <summary>
        ''' Values of different runtime types are never equal, so "5" and 5.0 differ. If only one
        ''' value is Nothing, the type check is skipped. DefaultColor and IsNumeric are not
        ''' compared, and VB string comparison treats a Nothing Unit or Format as equal to "".
        ''' </summary>
        Public Shared Operator =(ByVal obj1 As DigitalDisplayInputData, ByVal obj2 As DigitalDisplayInputData) As Boolean

            ' compare both of the Types
            If ((obj1.value IsNot Nothing) AndAlso (obj2.value IsNot Nothing)) Then
                ' Only the short type name is compared, so two types with the same name in
                ' different namespaces pass this check.
                If (obj1.value.GetType.Name <> obj2.value.GetType.Name) Then Return False
            End If

            ' Object = Object is resolved at run time, so two boxed Doubles compare by value. For
            ' example, 5.0 and 5.0 give True although they are separate boxes, and CBool turns the
            ' Object result into a Boolean.
            Return (CBool(obj1.value = obj2.value) _
                AndAlso obj1.valueAvg = obj2.valueAvg _
                AndAlso obj1.Unit = obj2.Unit _
                AndAlso obj1.Format = obj2.Format _
                AndAlso obj1.BitmapContainerSize = obj2.BitmapContainerSize)

        End Operator

        Public Shared Operator <>(ByVal obj1 As DigitalDisplayInputData, ByVal obj2 As DigitalDisplayInputData) As Boolean
            Return Not (obj1 = obj2)
        End Operator

        Public Overrides Function ToString() As String

            ' CStr formats a Double value with the current culture.
            Dim s_value As String = CStr(value)
            Dim s_avg As String = CStr(valueAvg)
            ' Nothing and an empty Unit or Format both print as null. With Unit "V", Format "0.0",
            ' value 12.5 and average 12, the result is {value=12.5; valueAvg=12; Unit=V;
            ' Format="0.0"} when the culture uses a decimal point.
            Dim s_unit As String = "null"
            If String.IsNullOrEmpty(Unit) = False Then s_unit = Unit
            Dim s_format As String = "null"
            If String.IsNullOrEmpty(Format) = False Then s_format = Format
            Return "{" &
                String.Format("value={0}; valueAvg={1}; Unit={2}; Format=""{3}""",
                              s_value, s_avg, s_unit, s_format) & "}"

        End Function

    End Structure
End Namespace
