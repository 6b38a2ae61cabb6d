Namespace INTERFACEs

    ''' <summary>
    ''' Thread that refreshes a BitmapEx at a set frame rate.
    ''' </summary>
    Public Interface IBitmapExUpdater
        Inherits IBitmapExUpdaterProperty, IBitmapExUpdaterFunction, IBitmapExUpdaterDelegate, IDisposableEx
    End Interface

End Namespace
