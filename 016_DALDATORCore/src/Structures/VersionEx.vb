' A version number paired with an integer CC, ordered first by Version and then by CC. FromAnswer
' reads a short "major.minor" answer, TryParse reads four- or five-part strings, and Parse turns
' an invalid TryParse result into an exception. IsValid is set only by the constructor, so a
' default instance returned as Nothing marks an invalid result.
Imports System.Diagnostics

Namespace Structures

    <DebuggerDisplay("{ToString}")> _
    Public Structure VersionEx

#Region "Fields"

        Public ReadOnly Version As Version
        Public ReadOnly CC As Int32
        Public ReadOnly IsValid As Boolean

#End Region

#Region "Constructor"

        Public Sub New(version As Version, cc As Int32)

            Me.Version = version
            Me.CC = cc
            Me.IsValid = True

        End Sub

#End Region

#Region "Methods"

        Public Overrides Function ToString() As String
            Return String.Format("{0}.{1}cc", Me.Version, Me.CC)
        End Function

        Public Shared Function FromAnswer(answer As String) As VersionEx
            Dim answerSplitted As String()
            Dim version As String

            Try
                version = "0.0.0.0"

                If String.IsNullOrEmpty(answer) Then
                    GoTo BadAnswer
                End If

                'Check Answer
                answer = answer.Replace(ControlChars.Cr, String.Empty)
                answer = Right(answer, 5)

                answerSplitted = answer.Split(CChar("."))
                If answerSplitted.Length <> 2 Then
                    GoTo BadAnswer
                End If

                For Each item As String In answerSplitted
                    ' NumberStyles.None accepts digits only, so a sign, a space or an empty part
                    ' rejects the answer.
                    If Not Int32.TryParse(item, System.Globalization.NumberStyles.None, Nothing, 0) Then
                        GoTo BadAnswer
                    End If
                Next

                version = String.Format("{0}.{1}.0.0", answerSplitted(0), answerSplitted(1))
BadAnswer:
                Return New VersionEx(New Version(version), 0)

            Finally
                version = Nothing
                answerSplitted = Nothing
            End Try

        End Function

        Public Shared Function TryParse(version As String) As VersionEx
            If String.IsNullOrEmpty(version) Then
                version = "0.0.0.0"
            End If

            Dim temp As String() = version.Split(CChar("."))
            Dim cc As Int32 = 0

            Try
                If temp.Length = 5 Then
                    'CC
                    Dim [cChar] As Char = CChar(Mid(temp(4), 1, 1))
                    If String.IsNullOrEmpty([cChar]) Then
                        GoTo CCDefault
                    End If

                    cc = Val([cChar])

CCDefault:
                    'Regular Version
                    version = Nothing
                    For i As Int32 = 0 To 3
                        ' Rebuilds "a.b.c.d" from the first four parts, with no dot after the
                        ' last.
                        version += temp(i) & IIf(i < 3, ".", "")
                    Next
                ElseIf temp.Length = 4 Then
                    'Beta
                    version = version.ToLower.Replace("beta", Nothing).Replace(" beta", Nothing)
                Else
                    Return Nothing
                End If

                Return New VersionEx(New Version(version), cc)
            Catch ex As FormatException
                Return Nothing
            Finally
                temp = Nothing
            End Try
        End Function

        Public Shared Function Parse(version As String) As VersionEx
            Dim result As VersionEx = TryParse(version)

            If Not result.IsValid Then
                ' Thrown for every input that TryParse rejects.
                Throw New Classes.ExNullParamException("version")
            End If

            Return result
        End Function

#Region "Operators"

        Public Shared Operator >(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            If obj1.Version = obj2.Version Then
                Return (obj1.CC > obj2.CC)
            Else
                Return (obj1.Version > obj2.Version)
            End If
        End Operator

        Public Shared Operator <(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            If obj1.Version = obj2.Version Then
                Return (obj1.CC < obj2.CC)
            Else
                Return (obj1.Version < obj2.Version)
            End If
        End Operator

        ''' <summary>
        ''' True only when both Version and CC are equal.
        ''' </summary>
        Public Shared Operator =(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            If obj1.Version = obj2.Version Then
                Return obj1.CC = obj2.CC
            Else
                Return obj1.Version = obj2.Version
            End If
        End Operator

        Public Shared Operator <>(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            Return Not (obj1 = obj2)
        End Operator

        ''' <summary>
        ''' Combines &gt; and =, so it follows the same Version-then-CC order.
        ''' </summary>
        Public Shared Operator >=(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            If obj1 > obj2 Then
                Return True
            End If

            If obj1 = obj2 Then
                Return True
            End If

            Return False
        End Operator

        Public Shared Operator <=(obj1 As VersionEx, obj2 As VersionEx) As Boolean
            If obj1 < obj2 Then
                Return True
            End If

            If obj1 = obj2 Then
                Return True
            End If

            Return False
        End Operator

#End Region

#End Region

    End Structure

End Namespace
