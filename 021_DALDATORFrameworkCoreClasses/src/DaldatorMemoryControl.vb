' Draws a bar chart of memory use each time the control repaints. It refreshes the MemoryEx
' readings first and scales the Y axis to the busy amount. It then fills three labelled zones
' across a three-unit X axis and draws the Y scale last.
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.Classes.Memory
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

Namespace DALDATOR.Framework.Core.Classes
Public Class DaldatorMemoryControl
    Inherits DaldatorCarSystemControl

    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Runs on every Paint. MemoryEx.Refresh comes first so that every value read below comes from
    ''' the same refreshed state.
    ''' </summary>
    Private Sub DaldatorMemoryControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        MemoryEx.Refresh()

        Dim Unit As ByteUnit = ByteUnit.Second
        Dim iUnit As String

        iUnit = "MB"

        Dim iTotal As Integer = MemoryEx.mTotal(Unit, 2, MidpointRounding.ToEven)
        Dim iFree As Integer = MemoryEx.mFree(Unit, 2, MidpointRounding.ToEven)
        Dim iBusy As Long = MemoryEx.mBusy(Unit, 2, MidpointRounding.ToEven)
        Dim Applications As Long = MemoryEx.mApplication(Unit, 2, MidpointRounding.ToEven)
        Dim TempData As Long = MemoryEx.mTempData(Unit, 2, MidpointRounding.ToEven)

        ' X spans 0 to 3 so the zones can share it as columns: busy fills the whole width, temp
        ' data the first unit and applications the last unit.
        SetRangeX(New RangeF(0, 3))
        ' Y tops out at the busy value, so the busy zone reaches the top and the other two show as
        ' a share of it; with busy 4000 and applications 1000, the App bar is a quarter of the
        ' height.
        SetRangeY(New RangeF(0, iBusy))
        SetRangeYunit(iUnit)
        DrawEmpty(Color.White)

        ' bis auf den freien gesamt speicher
        Dim rZoneBusy As Rectangle = DrawZone(RangeX, New RangeF(0, iBusy), Brushes.LightBlue)
        Dim rZoneApp As Rectangle = DrawZone(New RangeF(2, 3), New RangeF(0, 0 + Applications), Brushes.Blue)
        Dim rZoneTmpDat As Rectangle = DrawZone(New RangeF(0, 1), New RangeF(0, 0 + TempData), Brushes.LightPink)

        ' Each label is placed at the origin of the rectangle its zone returned.
        g.DrawString("Busy", Me.Font, Brushes.Red, rZoneBusy.X, rZoneBusy.Y)
        g.DrawString("App", Me.Font, Brushes.Red, rZoneApp.X, rZoneApp.Y)
        g.DrawString("Proc", Me.Font, Brushes.Red, rZoneTmpDat.X, rZoneTmpDat.Y)

        ' The scale is drawn after the zones so it sits on top of them.
        DrawScalingY(Color.Black, Color.Transparent, Nothing, ScalingTickOption.Full, ContentAlignment.MiddleCenter)

    End Sub

End Class
End Namespace
