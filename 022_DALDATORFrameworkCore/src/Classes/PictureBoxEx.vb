' A PictureBox that starts borderless, stretched and double-buffered. It hides an
' InvalidOperationException raised while painting and prints any other paint error to the console,
' and it offers a shared helper that switches a PictureBox between Normal and StretchImage.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Classes
<ToolboxBitmap(GetType(PictureBox))> _
Public Class PictureBoxEx
    Inherits PictureBox

#Region "Constructors"
    Public Sub New()
        Me.BorderStyle = BorderStyle.None
        Me.SizeMode = PictureBoxSizeMode.StretchImage
        Me.DoubleBuffered = True
    End Sub
#End Region

#Region "GDI renderization Window Function and methods"
    ''' <summary>
    ''' Exceptions from the base painting never reach the caller.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            MyBase.OnPaint(e)
        Catch ex As Exception
            If TypeOf ex Is InvalidOperationException Then
                'an error can be raised when using asynchronous mode
            Else
                Console.WriteLine(Name & " <" & ex.ToString & ">")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when it changed SizeMode. The mode becomes Normal when the control is
    ''' exactly the image size, and StretchImage otherwise, including when there is no image; for
    ''' example, a 200x100 box holding a 200x100 image becomes Normal.
    ''' </summary>
    Public Shared Function UpdateSizeMode(vPB As PictureBox) As Boolean
        If vPB Is Nothing Then Return False
        If vPB.Image Is Nothing Then
        ElseIf vPB.Size = vPB.Image.Size Then
            Select Case vPB.SizeMode
                Case PictureBoxSizeMode.Normal
                Case Else
                    vPB.SizeMode = PictureBoxSizeMode.Normal
                    Return True
            End Select
            Return False
        End If

        Select Case vPB.SizeMode
            Case PictureBoxSizeMode.StretchImage
            Case Else
                vPB.SizeMode = PictureBoxSizeMode.StretchImage
                Return True
        End Select

        Return False
    End Function
#End Region

End Class
End Namespace
