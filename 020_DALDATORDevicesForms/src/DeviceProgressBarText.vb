' Base for progress bars that draw a caption, supplied by the derived ProgressText, centred over
' the bar. At run time each paint message lets the native bar paint first, then calls OnPaint on a
' fresh Graphics so the text lands on top; in design mode or while hidden, messages pass straight
' through.
Imports System.Windows.Forms

Namespace DALDATOR.Devices.Forms
<System.Drawing.ToolboxBitmap(GetType(ProgressBar))> _
Public MustInherit Class DeviceProgressBarText
    Inherits ProgressBar


#Region " Constants / Fields "

    ''' <summary>
    ''' Shared by all instances; centres the caption on both axes of the client rectangle.
    ''' </summary>
    Private Shared centerstringformat As New System.Drawing.StringFormat With {.Alignment = System.Drawing.StringAlignment.Center, _
                                                                               .LineAlignment = System.Drawing.StringAlignment.Center}


#End Region

#Region " Methods "

    Protected MustOverride Function ProgressText() As String
#End Region

#Region " Constructors "

    Protected Sub New()
        MyBase.New()
    End Sub


#End Region

#Region "Overrides"

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If Me.DesignModeEx Then
            MyBase.WndProc(m)
        Else
            If Me.Visible Then
                Select Case m.Msg
                    Case &HF 'WM_PAINT
                        Using g As Drawing.Graphics = Me.CreateGraphics()
                            MyBase.WndProc(m)
                            Me.OnPaint(New PaintEventArgs(g, Me.ClientRectangle))
                        End Using

                    Case Else
                        MyBase.WndProc(m)

                End Select
            Else
                MyBase.WndProc(m)
            End If
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim r As Drawing.Rectangle = Me.ClientRectangle

        Dim f As New System.Drawing.RectangleF(r.Left, r.Top, r.Width, r.Height)

        e.Graphics.DrawString(ProgressText, Font, Drawing.Brushes.Black, f, DeviceProgressBarText.centerstringformat)


        MyBase.OnPaint(e)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Checks the site of each ancestor as well as its own, so a bar nested inside a control being
    ''' designed counts as in design mode; otherwise falls back to the base DesignMode.
    ''' </summary>
    Overridable ReadOnly Property DesignModeEx() As Boolean
        Get
            Dim ucparent As Control = Parent

            While ucparent Is Nothing = False
                If ucparent.Site Is Nothing = False Then
                    If ucparent.Site.DesignMode Then Return True
                End If
                ucparent = ucparent.Parent
            End While

            Return MyBase.DesignMode
        End Get
    End Property
#End Region

End Class
End Namespace
