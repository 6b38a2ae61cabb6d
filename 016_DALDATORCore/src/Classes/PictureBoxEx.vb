' Provides a PictureBox that starts borderless, stretched and double-buffered. It keeps painting
' errors from escaping OnPaint. It also offers a shared helper that picks Normal or StretchImage
' from the control and image sizes.
Namespace Classes
<System.Drawing.ToolboxBitmap(GetType(PictureBox))> Public Class PictureBoxEx

    Inherits PictureBox

    Public Sub New()
        MyBase.New()

        Me.BorderStyle = Windows.Forms.BorderStyle.None
        Me.SizeMode = PictureBoxSizeMode.StretchImage

        ' Double buffering draws each frame off-screen first, which cuts flicker when a stretched
        ' image is repainted.
        Me.DoubleBuffered = True
    End Sub

#Region " Paint "
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            MyBase.OnPaint(e)
        Catch Ex As Exception
            ' An InvalidOperationException from base painting is dropped silently. Any other
            ' exception is written to the console with the control name, so no paint exception
            ' leaves this method.
            Select Case True
                Case TypeOf Ex Is InvalidOperationException

                Case Else
                    Console.WriteLine(Me.Name & " <" & Ex.ToString & ">")

            End Select
        End Try

    End Sub
#End Region ' Paint

#Region " SizeMode "

    ''' <summary>
    ''' Changes SizeMode of PictureBox only if necessary
    ''' </summary>
    Public Shared Function UpdateSizeMode(ByVal vPB As Windows.Forms.PictureBox) As Boolean
        If vPB Is Nothing Then Return False

        Do
            If vPB.Image Is Nothing Then Exit Do

            ' Normal is used only on an exact size match, e.g. a 100x50 control with a 100x50
            ' image. A 200x100 control, or a missing image, falls through to StretchImage. The
            ' result is True only when the mode actually changed.
            If vPB.Size = vPB.Image.Size Then
                If vPB.SizeMode <> PictureBoxSizeMode.Normal Then
                    vPB.SizeMode = PictureBoxSizeMode.Normal
                    Return True
                End If

                Return False
            End If

            Exit Do
        Loop

        If vPB.SizeMode <> PictureBoxSizeMode.StretchImage Then
            vPB.SizeMode = PictureBoxSizeMode.StretchImage
            Return True
        End If

        Return False

    End Function

#End Region ' SizeMode


End Class
End Namespace
