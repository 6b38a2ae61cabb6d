' Declares two paint hooks, PrePaint and PostPaint, each receiving the calling IOsiControl and the
' WinForms PaintEventArgs.
Namespace INTERFACEs

    Public Interface IPointStreamViewerPaint

        Sub PrePaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As Windows.Forms.PaintEventArgs)
        Sub PostPaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As Windows.Forms.PaintEventArgs)

    End Interface

End Namespace
