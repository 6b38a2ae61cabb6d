' Declares delegate types with exactly the parameters of the two SetBitmapByteArray overloads in
' IBitmapExFunction, and UpdateBitmap overloads that accept either delegate or none.
Namespace INTERFACEs
    Public Interface IBitmapExUpdaterDelegate

#Region "Delegates and Updater"

        Delegate Sub SetBitmapByteArrayDelegate(ByRef vByteArray As Byte(), ByVal vBottomTop As Boolean)
        Delegate Sub SetBitmapByteArrayRGBDelegate(ByRef vByteArray As Byte(), ByRef vRedArray As Byte(), ByRef vGreenArray As Byte(), ByRef vBlueArray As Byte(), ByVal vBottomTop As Boolean)
        Sub UpdateBitmap()
        Sub UpdateBitmap(ByVal vDelegate As SetBitmapByteArrayDelegate)
        Sub UpdateBitmap(ByVal vDelegate As SetBitmapByteArrayRGBDelegate)

#End Region

    End Interface
End Namespace
