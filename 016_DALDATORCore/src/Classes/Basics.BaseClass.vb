Namespace Classes
    ''' <summary>
    ''' Helpers the base classes use to find the DALDATORBaseClass and the control behind an object
    ''' (the object itself, a wrapper of it, or its derived control) and to test for null or empty.
    ''' </summary>
    Partial Public Class Basics

#Region "BaseClass / Control"

        ''' <summary>
        ''' The base class an object carries: the object itself when it is one, else the BaseClass of
        ''' its IBaseClassEx wrapper (base form, base user control, …); Nothing otherwise.
        ''' </summary>
        Public Shared Function GetBaseClass(ByVal value As Object) As INTERFACEs.IBaseClass
            If value Is Nothing Then Return Nothing
            If TypeOf value Is INTERFACEs.IBaseClass Then Return DirectCast(value, INTERFACEs.IBaseClass)
            If TypeOf value Is INTERFACEs.IBaseClassEx Then Return DirectCast(value, INTERFACEs.IBaseClassEx).BaseClass
            Return Nothing
        End Function

        Public Shared Function GetBaseClassEx(ByVal value As Object) As INTERFACEs.IBaseClassEx
            If TypeOf value Is INTERFACEs.IBaseClassEx Then Return DirectCast(value, INTERFACEs.IBaseClassEx)
            Return Nothing
        End Function

        ''' <summary>
        ''' The control an object stands for: the control itself, or the derived control of its base
        ''' class; Nothing when there is none.
        ''' </summary>
        Public Shared Function GetControl(ByVal value As Object) As Control
            If value Is Nothing Then Return Nothing
            If TypeOf value Is Control Then Return DirectCast(value, Control)
            Dim vBaseClass As INTERFACEs.IBaseClass = GetBaseClass(value)
            If vBaseClass IsNot Nothing AndAlso TypeOf vBaseClass.DerivedClass Is Control Then Return DirectCast(vBaseClass.DerivedClass, Control)
            Return Nothing
        End Function

        ''' <summary>
        ''' True for controls and classes built on the DALDATOR base classes (IBaseClassEx).
        ''' </summary>
        Public Shared Function IsDALDATORFrameworkCompatible(ByVal value As Object) As Boolean
            Return TypeOf value Is INTERFACEs.IBaseClassEx
        End Function

        ''' <summary>
        ''' True when sender is the class parent of the base class.
        ''' </summary>
        Public Shared Function IsClassParent(ByVal sender As Object, ByVal vBaseClass As INTERFACEs.IBaseClass) As Boolean
            If sender Is Nothing OrElse vBaseClass Is Nothing OrElse vBaseClass.ClassParent Is Nothing Then Return False
            Return sender Is vBaseClass.ClassParent OrElse GetBaseClass(sender) Is GetBaseClass(vBaseClass.ClassParent)
        End Function

        ''' <summary>
        ''' True when sender is the derived class (the form or control) of the base class.
        ''' </summary>
        Public Shared Function IsDerivedClass(ByVal sender As Object, ByVal vBaseClass As INTERFACEs.IBaseClass) As Boolean
            If sender Is Nothing OrElse vBaseClass Is Nothing OrElse vBaseClass.DerivedClass Is Nothing Then Return False
            Return sender Is vBaseClass.DerivedClass
        End Function

        ''' <summary>
        ''' How sender stands to the base class: "ClassParent", "DerivedClass", "ClassChild" or
        ''' "Class" (none of these).
        ''' </summary>
        Public Shared Function GetBaseClassControlRelationship(ByVal sender As Object, ByVal vBaseClass As INTERFACEs.IBaseClass) As String
            If IsClassParent(sender, vBaseClass) Then Return "ClassParent"
            If IsDerivedClass(sender, vBaseClass) Then Return "DerivedClass"
            Dim vSenderBaseClass As INTERFACEs.IBaseClass = GetBaseClass(sender)
            If vSenderBaseClass IsNot Nothing AndAlso vSenderBaseClass.ClassParent IsNot Nothing AndAlso
               GetBaseClass(vSenderBaseClass.ClassParent) Is vBaseClass Then Return "ClassChild"
            Return "Class"
        End Function

        ''' <summary>
        ''' Switches a container's automatic scaling off and keeps the given font.
        ''' </summary>
        Public Shared Sub DeactivateAutoScaleMode(ByVal vControl As Control, ByVal vFont As Font)
            If TypeOf vControl Is ContainerControl Then
                DirectCast(vControl, ContainerControl).AutoScaleMode = AutoScaleMode.None
            End If
            If vFont IsNot Nothing AndAlso vControl.Font IsNot vFont Then vControl.Font = vFont
        End Sub

#End Region

#Region "Null or empty"

        ''' <summary>
        ''' Nothing, an empty string, or a disposed object.
        ''' </summary>
        Public Shared Function IsNullOrEmpty(ByVal value As Object) As Boolean
            If value Is Nothing Then Return True
            If TypeOf value Is String Then Return DirectCast(value, String).Length = 0
            Return False
        End Function

        Public Shared Function IsNotNullOrEmpty(ByVal value As Object) As Boolean
            Return Not IsNullOrEmpty(value)
        End Function

        Public Shared Function IsNullOrEmptyObject(ByVal value As Object) As Boolean
            Return IsNullOrEmpty(value)
        End Function

        Public Shared Function IsNotNullOrEmptyObject(ByVal value As Object) As Boolean
            Return Not IsNullOrEmpty(value)
        End Function

        ''' <summary>
        ''' Throws ExNullParamException when the value is null or empty.
        ''' </summary>
        Public Shared Sub CheckIfNullOrEmpty(ByVal value As Object)
            If IsNullOrEmpty(value) Then Throw New ExNullParamException(If(value Is Nothing, "value", value.GetType.Name))
        End Sub

        ''' <summary>
        ''' Throws ExNullParamException naming the parameter when the value is null or empty.
        ''' </summary>
        Public Shared Sub CheckIfNullOrEmpty(ByVal value As Object, ByVal vParamName As String)
            If IsNullOrEmpty(value) Then Throw New ExNullParamException(vParamName)
        End Sub

#End Region

#Region "Cursor"

        ''' <summary>
        ''' Shows the given cursor (AppStarting while a window builds, Default afterwards) for the
        ''' program's windows.
        ''' </summary>
        Public Shared Sub SetSystemCursor(ByVal value As Cursor)
            Cursor.Current = value
        End Sub

        ''' <summary>
        ''' The cursor drawn on a bitmap of its size, filled with the given background first.
        ''' </summary>
        Public Shared Function GetImageFromCursor(ByVal vCursor As Cursor, ByVal vBackground As Brush) As Bitmap
            Dim bmp As New Bitmap(vCursor.Size.Width, vCursor.Size.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.FillRectangle(vBackground, 0, 0, bmp.Width, bmp.Height)
                vCursor.Draw(g, New Rectangle(Point.Empty, vCursor.Size))
            End Using
            Return bmp
        End Function

#End Region

#Region "Threads, pixels and time"

        ''' <summary>
        ''' Completely resets an exception a thread caught: a ThreadAbortException (from closing
        ''' the thread) is cancelled, so the thread ends normally.
        ''' </summary>
        Public Shared Sub ResetException(ByVal ex As Exception)
            If TypeOf ex Is Threading.ThreadAbortException Then Threading.Thread.ResetAbort()
        End Sub

        ''' <summary>
        ''' Index of a pixel in an array with one byte per pixel, row by row; with bottomTop the
        ''' rows are counted from the bottom of the bitmap.
        ''' </summary>
        Public Shared Function ConvertPixelFromPointToIndexInByteArray(ByVal bitmapSize As Size, ByVal point As Point, ByVal bottomTop As Boolean) As Integer
            Dim row As Integer = If(bottomTop, bitmapSize.Height - 1 - point.Y, point.Y)
            Return row * bitmapSize.Width + point.X
        End Function

        ''' <summary>
        ''' Elapsed time from startDate to valueDate in short form; the grid spacing (milliseconds)
        ''' decides the smallest unit shown: milliseconds below a second, seconds below a minute,
        ''' else minutes.
        ''' </summary>
        Public Shared Function GetElapsedDateToShortDate(ByVal startDate As Date, ByVal valueDate As Date, ByVal gridDiff As Double) As String
            Dim span As TimeSpan = valueDate - startDate
            Dim sign As String = If(span.Ticks < 0, "-", "")
            span = span.Duration()
            Dim grid As TimeSpan = TimeSpan.FromMilliseconds(Math.Abs(gridDiff))
            Dim text As String
            If grid < TimeSpan.FromSeconds(1) Then
                text = String.Format("{0}:{1:00}.{2:000}", Math.Floor(span.TotalMinutes), span.Seconds, span.Milliseconds)
            ElseIf grid < TimeSpan.FromMinutes(1) Then
                text = String.Format("{0}:{1:00}:{2:00}", Math.Floor(span.TotalHours), span.Minutes, span.Seconds)
            Else
                text = String.Format("{0}:{1:00}", Math.Floor(span.TotalHours), span.Minutes)
            End If
            Return sign & text
        End Function

#End Region

#Region "Enums"

        ''' <summary>
        ''' The value of the member of enumType named name, or -1 when no member has that name.
        ''' </summary>
        Public Shared Function GetEnumFromName(ByVal name As String, ByVal enumType As Type) As Integer
            If name Is Nothing OrElse Not [Enum].IsDefined(enumType, name) Then Return -1
            Return Convert.ToInt32([Enum].Parse(enumType, name))
        End Function

#End Region

#Region "Device values"

        ''' <summary>
        ''' The value a device answer holds at a position: decimal or hexadecimal digits divided by
        ''' vFactor and formatted with vFormat, or the text itself for String coding.
        ''' </summary>
        Public Shared Function DecodeValue(ByVal vAnswer As String, ByVal vPosition As Position, ByVal vCoding As Enums.CODING, ByVal vFactor As Integer, ByVal vFlags As Enums.FLAGs, ByVal vFormat As String) As Object
            Dim text As String = Mid(vAnswer, vPosition.Start, vPosition.Length)
            Select Case vCoding
                Case Enums.CODING.Dec
                    Return Format(Val(text) / vFactor, vFormat)
                Case Enums.CODING.Hex
                    Return Format(Convert.ToInt32(text, 16) / vFactor, vFormat)
                Case Else
                    Return text
            End Select
        End Function

        ''' <summary>
        ''' The text a device command carries for a value: value times vFactor as decimal or
        ''' hexadecimal digits, padded with zeros to vDigits (e.g. 95, 10, Dec, 4 gives "0950").
        ''' </summary>
        Public Shared Function EncodeValue(ByVal value As Object, ByVal vFactor As Integer, ByVal vCoding As Enums.CODING, ByVal vDigits As Integer) As String
            Dim number As Long = CLng(Val(value) * vFactor)
            Select Case vCoding
                Case Enums.CODING.Hex
                    Return Hex(number).PadLeft(vDigits, "0"c)
                Case Else
                    Return number.ToString.PadLeft(vDigits, "0"c)
            End Select
        End Function

#End Region

#Region "Answers"

        ''' <summary>
        ''' True when a read gave an answer: not empty and not the refusal "no".
        ''' </summary>
        Public Shared Function CheckReadAnswer(ByVal vAnswer As String) As Boolean
            Return Not String.IsNullOrEmpty(vAnswer) AndAlso Not vAnswer.ToLower.StartsWith(Enums.RESPONSE.no.ToString)
        End Function

        ''' <summary>
        ''' Result of an exchange: Ok for an answer, Err for an empty or refused one.
        ''' </summary>
        Public Shared Function GetAnswerResult(ByVal vAnswer As String) As Enums.CHECKRESULT
            Return If(CheckReadAnswer(vAnswer), Enums.CHECKRESULT.Ok, Enums.CHECKRESULT.Err)
        End Function

#End Region

        ''' <summary>
        ''' Caption for the program's message boxes: the product name of the running program.
        ''' </summary>
        Public Shared Function GetTitle() As String
            Return Application.ProductName
        End Function

    End Class
End Namespace
