' Declares run control for an updater: frame rate, thread priority, Start and [Stop], bracketed
' because Stop is a keyword.
Imports System.Drawing.Imaging
Imports System.Threading

Namespace INTERFACEs
    Public Interface IBitmapExUpdaterFunction

#Region "Functions"

        Sub SetFPS(ByVal vFPS As Integer)
        Sub SetThreadPriority(ByVal value As ThreadPriority)
        Sub Start()
        Sub [Stop]()

#End Region

    End Interface
End Namespace
