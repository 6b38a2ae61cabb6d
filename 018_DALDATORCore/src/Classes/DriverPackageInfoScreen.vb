' Stacks one top-docked DriverInfoScreen for each driver file of a package, with 10-pixel spacers
' between them. When the package holds exactly two drivers, the remaining height is split evenly
' between them on each resize and visibility change.
#Region " Imports "
Imports System.Windows.Forms

Imports DALDATOR.Core.INTERFACEs
#End Region
Namespace Classes
Partial Public Class DriverPackageInfoScreen
    Inherits TInfoScreen

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
#Region " Constructor "
    Public Sub New(ByVal driverPackage As IDriverPackage)
        Me.New()

        ' The files are added last to first, because later top-docked controls sit above earlier
        ' ones; this puts file 0 on top.
        Dim i As Integer
        'reversed order
        For i = driverPackage.DriverFiles.Count - 1 To 0 Step -1
            ' A spacer goes only between screens, never above the first one added.
            If Me.Controls.Count > 0 Then
                '10 Pixel Abstand
                Me.Controls.Add(New PictureBox With {.Dock = DockStyle.Top, .Size = New System.Drawing.Size(0, 10)})
            End If

            Dim x As New DriverInfoScreen(driverPackage.DriverFiles.Item(i))
            x.Dock = DockStyle.Top

            Me.Controls.Add(x)
        Next i

        ' Applies the two-driver sizing once the controls exist.
        Me.OnSizeChanged(System.EventArgs.Empty)
    End Sub
#End Region

    Private Sub DriverPackageInfoScreen_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Me.OnSizeChanged(System.EventArgs.Empty)
    End Sub
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)

        ' Three controls means two driver screens and one spacer. Each screen gets (Height - 20) /
        ' 2, so a height of 220 gives 100 each.
        If Me.Controls.Count = 3 Then
            For Each c As Control In Me.Controls
                If TypeOf c Is DriverInfoScreen Then
                    c.Size = New Drawing.Size(0, (Me.Height - 20) / 2)
                End If
            Next
        End If

    End Sub

End Class
End Namespace
