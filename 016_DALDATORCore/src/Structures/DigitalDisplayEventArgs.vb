' Defines two immutable value types exchanged with a digital display. Input data is built either
' from a text value (IsNumeric False) or from a numeric value with its average, unit and format
' (IsNumeric True). Both forms also carry the bitmap size and default color. Output data returns
' the rendered bitmap, text, average, active switch contact and color. The = operator on input
' data lets callers detect a real change in display content.
Imports DALDATOR.Core.INTERFACEs

Namespace Structures
    <DebuggerNonUserCode()>
    <DebuggerDisplay("{ToString}")>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    Public Structure DigitalDisplayInputData

        Public Sub New(ByVal vInputData As DigitalDisplayInputData)
            ' Me.New starts from default fields, which a structure needs before its ReadOnly
            ' fields are assigned.
            Me.New
            value = vInputData.value
            valueAvg = vInputData.valueAvg
            Unit = vInputData.Unit
            Format = vInputData.Format
            BitmapContainerSize = vInputData.BitmapContainerSize
            DefaultColor = vInputData.DefaultColor
            IsNumeric = vInputData.IsNumeric
        End Sub

        Public Sub New(ByVal value As String,
                 ByVal vBitmapContainerSize As System.Drawing.Size,
                 ByVal vDefaultColor As System.Drawing.Color)
            Me.New
            ' Text input leaves valueAvg at 0 and Unit and Format at Nothing.
            Me.value = value
            Me.BitmapContainerSize = vBitmapContainerSize
            Me.DefaultColor = vDefaultColor
            Me.IsNumeric = False
        End Sub

        Public Sub New(ByVal value As Double,
                       ByVal valueAvg As Double,
                       ByVal vUnit As String,
                       ByVal vFormat As String,
                       ByVal vBitmapContainerSize As System.Drawing.Size,
                       ByVal vDefaultColor As System.Drawing.Color)
            Me.New
            Me.value = value
            Me.valueAvg = valueAvg
            Me.Unit = vUnit
            Me.Format = vFormat
            Me.BitmapContainerSize = vBitmapContainerSize
            Me.DefaultColor = vDefaultColor
            Me.IsNumeric = True


        End Sub
        ''' <summary>
        ''' Declared as Object so it can hold either a String or a boxed Double.
        ''' </summary>
        Public ReadOnly value As Object
        Public ReadOnly valueAvg As Double
        Public ReadOnly Unit As String
        Public ReadOnly Format As String
        Public ReadOnly BitmapContainerSize As Size
        Public ReadOnly DefaultColor As Drawing.Color
        Public ReadOnly IsNumeric As Boolean

        Public Shared Operator =(ByVal obj1 As DigitalDisplayInputData, ByVal obj2 As DigitalDisplayInputData) As Boolean

            ' Checks the runtime types before the late-bound comparison below, which could
            ' otherwise convert a string to a number. For example, "5" as a String against 5.0 as
            ' a Double gives String ≠ Double, so the result is False. When either value is
            ' Nothing, this check is skipped.
            If obj1.value IsNot Nothing AndAlso obj2.value IsNot Nothing AndAlso obj1.value.GetType.Name <> obj2.value.GetType.Name Then
                Return False
            End If
            ' DefaultColor and IsNumeric are not compared, so two inputs that differ only in color
            ' count as equal. Unit and Format use VB string comparison, so Nothing equals "".
            If obj1.value <> obj2.value OrElse
                obj1.valueAvg <> obj2.valueAvg OrElse
                obj1.Unit <> obj2.Unit OrElse
                obj1.Format <> obj2.Format OrElse
                obj1.BitmapContainerSize <> obj2.BitmapContainerSize Then
                Return False
            End If

            Return True

        End Operator

        Public Shared Operator <>(ByVal obj1 As DigitalDisplayInputData, ByVal obj2 As DigitalDisplayInputData) As Boolean
            Return Not obj1 = obj2
        End Operator

        Public Overrides Function ToString() As String
            Dim txtValue As String = CStr(value)
            ' The numbers follow the current culture, so 2.5 may print as 2,5.
            Dim txtValueAvg As String = CStr(valueAvg)
            ' Empty or Nothing units and formats print as null. A text input therefore prints as
            ' {value=ON; valueAvg=0; Unit=null; Format="null"}.
            Dim txtUnit As String = "null"
            If Not String.IsNullOrEmpty(Unit) Then
                txtUnit = Unit
            End If
            Dim txtFormat As String = "null"
            If Not String.IsNullOrEmpty(Format) Then
                txtFormat = Format
            End If
            Return "{" & String.Format("value={0}; valueAvg={1}; Unit={2}; Format=""{3}""", txtValue, txtValueAvg, txtUnit, txtFormat) & "}"

        End Function

    End Structure

    <DebuggerDisplay("{ToString}")>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    <DebuggerNonUserCode()>
    Public Structure DigitalDisplayOutputData

        Public Sub New(ByVal vOutputData As DigitalDisplayOutputData)
            Me.New
            ' The copy shares the same Bitmap object, because only the reference is copied.
            Me.Bitmap = vOutputData.Bitmap
            Me.Text = vOutputData.Text
            Me.valueAvg = vOutputData.valueAvg
            Me.ActiveSwitchContact = vOutputData.ActiveSwitchContact
            Me.ActiveColor = vOutputData.ActiveColor
        End Sub

        Public Sub New(ByVal vBitmap As Drawing.Bitmap,
                       ByVal vText As String,
                       ByVal valueAvg As Double,
                       ByVal vActiveSwitchContact As INTERFACEs.ISwitchContact,
                       ByVal vActiveColor As System.Drawing.Color)
            Me.New
            Me.Bitmap = vBitmap
            Me.Text = vText
            Me.valueAvg = valueAvg
            Me.ActiveSwitchContact = vActiveSwitchContact
            Me.ActiveColor = vActiveColor
        End Sub
        Public Overrides Function ToString() As String
            ' Shows only Text; the bitmap, average, contact and color are left out.
            Return "{" & "Text=""" & Text & """}"
        End Function
        Public ReadOnly Bitmap As Drawing.Bitmap
        Public ReadOnly Text As String
        Public ReadOnly valueAvg As Double
        Public ReadOnly ActiveSwitchContact As ISwitchContact
        Public ReadOnly ActiveColor As System.Drawing.Color
    End Structure
End Namespace
