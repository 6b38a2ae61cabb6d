' Pairs a System.Version with an integer CC and an IsValid flag, and orders instances by version
' first and CC second. FromAnswer reads a two-part number from the end of a text answer. TryParse
' accepts four- or five-part strings, and Parse turns an invalid TryParse result into an
' exception.
Imports DALDATOR.Framework.Core.Classes

Namespace Structures
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure VersionEx

    Public Sub New(ByVal version As Version, ByVal cc As Integer)
        Me.Version = version
        Me.CC = cc
        ' Every constructed instance is valid; only a default instance, which TryParse returns on
        ' failure, has IsValid False.
        IsValid = True
    End Sub

    Public ReadOnly Version As Version
    Public ReadOnly CC As Integer
    Public ReadOnly IsValid As Boolean

    Public Overrides Function ToString() As String
        ' A default instance has no Version and shows as ".0cc".
        Return String.Format("{0}.{1}cc", Version, CC)
    End Function

    Public Shared Function FromAnswer(ByVal answer As String) As VersionEx
        Dim v As String = "0.0.0.0"
        Dim parts As String()
        Try
            If String.IsNullOrEmpty(answer) Then Exit Try
            answer = answer.Replace(ControlChars.Cr, String.Empty)
            ' Only the last five characters are examined. For example, FW 12.34 followed by a
            ' carriage return becomes 12.34 and then version 12.34.0.0.
            answer = Right$(answer, 5)
            parts = answer.Split("."c)
            If Not parts.Length = 2 Then Exit Try
            For Each s As String In parts
                ' NumberStyles.None admits only digits, so signs, spaces or letters in either part
                ' leave the fallback 0.0.0.0.
                If Not Int32.TryParse(s, System.Globalization.NumberStyles.None, Nothing, 0) Then Exit Try
            Next
            v = String.Format("{0}.{1}.0.0", parts(0), parts(1))
        Finally
        End Try
        ' The result is always valid with CC 0, even when the fallback version is used.
        Return New VersionEx(New Version(v), Nothing)
    End Function

    ''' <summary>
    ''' Only four or five dot-separated parts are accepted. With five parts the fifth is dropped
    ''' from the version, and only its first character feeds CC. Non-numeric parts give a default
    ''' instance whose IsValid is False.
    ''' </summary>
    Public Shared Function TryParse(ByVal version As String) As VersionEx
        If String.IsNullOrEmpty(version) Then
            version = "0.0.0.0"
        End If
        Dim parts As String() = version.Split("."c)
        Dim build As Integer = 0
        Try
            If parts.Length = 5 Then
                Dim buildChar As Char = CChar(Mid$(parts(4), 1, 1))
                If Not String.IsNullOrEmpty(buildChar) Then build = Val(buildChar)

                'remove cc
                version = Nothing
                For i As Integer = 0 To 3
                    version += parts(i) + IIf(i < 3, ".", "")
                Next
            ElseIf parts.Length = 4 Then
                ' Four-part input keeps CC 0; the only change made is removing the word beta after
                ' lowercasing.
                version = version.ToLower.Replace("beta", Nothing).Replace(" beta", Nothing)
            Else
                Return Nothing
            End If
            Return New VersionEx(New Version(version), build)
        Catch ex As FormatException
            Return Nothing
        Finally
        End Try
    End Function

    Public Shared Function Parse(ByVal version As String) As VersionEx
        Dim ret = TryParse(version)
        If Not ret.IsValid Then
            Throw New ExNullParamException("version")
        End If
        Return ret
    End Function

    Public Shared Operator >(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        If obj1.Version = obj2.Version Then
            Return obj1.CC > obj2.CC
        Else
            Return obj1.Version > obj2.Version
        End If
    End Operator

    Public Shared Operator <(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        If obj1.Version = obj2.Version Then
            Return obj1.CC < obj2.CC
        Else
            Return obj1.Version < obj2.Version
        End If
    End Operator

    ''' <summary>
    ''' When the versions differ the result is False, so equality needs both the version and CC to
    ''' match.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        If obj1.Version = obj2.Version Then
            Return obj1.CC = obj2.CC
        Else
            Return obj1.Version = obj2.Version
        End If
    End Operator

    Public Shared Operator <>(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        Return Not obj1 = obj2
    End Operator

    ''' <summary>
    ''' This is built from &gt; and =, so CC decides the result only between equal versions.
    ''' </summary>
    Public Shared Operator >=(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        If obj1 > obj2 Then
            Return True
        ElseIf obj1 = obj2 Then
            Return True
        Else
            Return False
        End If
    End Operator

    Public Shared Operator <=(ByVal obj1 As VersionEx, ByVal obj2 As VersionEx) As Boolean
        If obj1 < obj2 Then
            Return True
        ElseIf obj1 = obj2 Then
            Return True
        Else
            Return False
        End If
    End Operator

End Structure
End Namespace
