''' <summary>
''' On every paint this refreshes the memory figures from MemoryEx in megabytes and sets up a chart
''' with X from 0 to 3 and Y from 0 up to the busy amount. It then draws three filled zones: busy
''' memory across the whole width, application memory in the 2 to 3 column and temporary data in the
''' 0 to 1 column. Each zone is labelled at its rectangle's corner, and the Y scale is drawn last.
''' </summary>
Public Class DaldatorMemoryControl
    Inherits DaldatorCarSystemControl

    Public Sub New()
    End Sub


    Private Sub DaldatorMemoryControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        MemoryEx.Refresh()

        Dim bytUnit As Enums.ByteUnit = Enums.ByteUnit.MB
        Dim strUnit As String = "MB"
        Dim total As Integer = MemoryEx.mTotal(bytUnit, 2, MidpointRounding.ToEven)
        Dim free As Integer = MemoryEx.mFree(bytUnit, 2, MidpointRounding.ToEven)
        Dim busy As Long = MemoryEx.mBusy(bytUnit, 2, MidpointRounding.ToEven)
        Dim App As Long = MemoryEx.mApplication(bytUnit, 2, MidpointRounding.ToEven)
        Dim Temp As Long = MemoryEx.mTempData(bytUnit, 2, MidpointRounding.ToEven)

        ' X spans 0 to 3, which gives three unit-wide columns; the middle one (1 to 2) shows only
        ' the busy zone.
        Me.SetRangeX(New Structures.RangeF(0, 3))
        ' Because the Y range tops out at busy, the busy zone always reaches the top of the chart.
        Me.SetRangeY(New Structures.RangeF(0, busy))

        Me.SetRangeYunit(strUnit)
        Me.DrawEmpty(Color.White)
        Dim r1 As Rectangle = Me.DrawZone(Me.RangeX, New Structures.RangeF(0, 0 + busy), Brushes.LightBlue)
        Dim r2 As Rectangle = Me.DrawZone(New Structures.RangeF(2, 3), New Structures.RangeF(0, 0 + App), Brushes.Blue)
        Dim r3 As Rectangle = Me.DrawZone(New Structures.RangeF(0, 1), New Structures.RangeF(0, 0 + Temp), Brushes.LightPink)

        ' Each label is drawn at the X, Y corner of the rectangle that DrawZone returned for its
        ' zone.
        e.Graphics.DrawString("Busy", Me.Font, Brushes.Red, r1.X, r1.Y)
        e.Graphics.DrawString("App", Me.Font, Brushes.Red, r2.X, r2.Y)
        e.Graphics.DrawString("Proc", Me.Font, Brushes.Red, r3.X, r3.Y)

        Me.DrawScalingY(Color.Black, Color.Transparent, Nothing, Enums.ScalingTickOption.Both, ContentAlignment.MiddleCenter)
    End Sub
End Class
