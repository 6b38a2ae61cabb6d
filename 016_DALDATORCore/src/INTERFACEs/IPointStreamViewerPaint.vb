' Declares PrePaint and PostPaint, each receiving the control and its PaintEventArgs.
Namespace INTERFACEs
Public Interface IPointStreamViewerPaint

    Sub PrePaint(ByVal sender As IOsiControl, ByVal e As PaintEventArgs)
    Sub PostPaint(ByVal sender As IOsiControl, ByVal e As PaintEventArgs)

End Interface
End Namespace
