Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    ''' <summary>
    ''' Keeps one drawing bitmap and its Graphics and reuses them across calls. They are rebuilt
    ''' only when required.
    ''' </summary>
    Public Class BitmapGraphicEx
        Implements INTERFACEs.IBitmapEx_OldVer

        Sub New()
            Dim vOwner As Windows.Forms.Control = Nothing
            CreateNewInstance(vOwner)
        End Sub

        Sub New(ByRef vOwner As Windows.Forms.Control)
            CreateNewInstance(vOwner)
        End Sub

        Private WithEvents _vOwner As Windows.Forms.Control
        Private _vGraphics As Graphics
        Private _vBitmap As Bitmap
        Private _vSavedSize As Size
        Private _vIsDisposed As Boolean

        Private Sub CreateNewInstance(ByRef vOwner As Windows.Forms.Control)
            _vIsDisposed = False
            _vOwner = vOwner
            _vGraphics = Nothing
        End Sub

        ''' <summary>
        ''' The previous bitmap and Graphics are disposed first. The new bitmap goes back to the
        ''' caller and is also kept here, so DeleteBitmap later disposes the very bitmap the caller
        ''' holds.
        ''' </summary>
        Private Sub CreateMyGraphics(ByRef vBitmap As Bitmap, ByVal vSize As Size)
            DeleteBitmap()
            vBitmap = New Bitmap(vSize.Width, vSize.Height)
            _vBitmap = vBitmap
            _vGraphics = Graphics.FromImage(vBitmap)
            _vSavedSize = vSize
        End Sub

        Public Sub CreateBitmap(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByVal vSize As Size)
            ' Rebuilds when no Graphics exists yet, when the caller passes Nothing, or when the
            ' size changed. A zero or negative width or height never triggers a rebuild on a size change.
            If _vGraphics Is Nothing Then
                CreateMyGraphics(vDestBitmap, vSize)
            ElseIf vDestBitmap Is Nothing Then
                CreateMyGraphics(vDestBitmap, vSize)
            ElseIf vSize.Width > 0 AndAlso vSize.Height > 0 AndAlso vSize <> _vSavedSize Then
                CreateMyGraphics(vDestBitmap, vSize)
            End If
            BitmapEx.Copy(vSourceBitmap, vDestBitmap, vSize, _vGraphics)

        End Sub

        ''' <summary>
        ''' Can be called repeatedly, because both fields are set to Nothing after disposal.
        ''' </summary>
        Public Sub DeleteBitmap()
            If _vBitmap IsNot Nothing Then
                _vBitmap.Dispose()
                _vBitmap = Nothing
            End If
            If _vGraphics IsNot Nothing Then
                _vGraphics.Dispose()
                _vGraphics = Nothing
            End If
        End Sub

        Public ReadOnly Property Owner As Windows.Forms.Control
            Get
                Return _vOwner
            End Get
        End Property

        Public ReadOnly Property Bitmap As Bitmap Implements IBitmapEx_OldVer.Bitmap
            Get
                Return _vBitmap
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Drops the owner and releases the bitmap and Graphics once. Later calls only keep the
            ' flag True.
            If Not _vIsDisposed Then
                If disposing Then
                    _vOwner = Nothing
                    DeleteBitmap()
                End If
            End If
            _vIsDisposed = True
        End Sub

        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IBitmapEx_OldVer.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
