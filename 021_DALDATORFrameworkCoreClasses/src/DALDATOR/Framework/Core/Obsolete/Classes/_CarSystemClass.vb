Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Framework.Core.Obsolete.Classes

    ''' <summary>
    ''' Draws into an off-screen bitmap sized from ClipRectangle, which the image control then
    ''' paints. Replaced bitmaps and graphics are queued and disposed later instead of at once.
    ''' </summary>
    Public Class _CarSystemClass
        Inherits CarSystemClass

#Region "FIELDS"

        ''' <summary>
        ''' Cet objet est memorisé car, lorsqu'il est créé par la
        ''' CarSystemImageControl, celle-ci a besoin de connaitre le bitmap
        ''' de façon à pouvoir le dessiner. Et, elle ne garde pas trace des
        ''' graphics créés par appel à CarSystem.GetDrawingGraphics ....
        ''' Donc, c'est ici qu'elle trouvera le bitmap (en bricolant un peu)
        ''' </summary>
        Friend _BitmapToDraw As Bitmap
        ''' <summary>
        ''' Pour conserver la réference au graphics de l'objet
        ''' </summary>
        Private _gBitmap As Graphics
        ''' <summary>
        ''' Ces objets doivent etre détruits. Ils sont en
        ''' attente dans cette collection
        ''' </summary>
        Private ReadOnly _BitmapsToDelete As List(Of Bitmap) = New List(Of Bitmap)
        ''' <summary>
        ''' Ces graphics doivent etre détruits.
        ''' </summary>
        Private ReadOnly _GraphicsToDelete As List(Of Graphics) = New List(Of Graphics)
#End Region

#Region "CONSTRUCTOR"

#End Region

#Region "PROPERTIES"
        ''' <summary>
        ''' Ici aussi, on a besoin de penser aussi bitmap car, on a beosin,
        ''' dans la CarSystemImageControl d'avoir le bitmap à afficher.
        ''' Comme on fabrique le bitmap dès que le ClipRectangle est défini,
        ''' on peut aussi définir le bitmap
        ''' </summary>
        Public Overrides Sub SetClipRectangle(value As Rectangle)
            ' The base must store the new rectangle first, because CreateInnerGraphics reads
            ' ClipRectangle.
            MyBase.SetClipRectangle(value)

            'Create the graphics objects, if Necessary -----------------
            CreateInnerGraphics()                           'CLass local

        End Sub

        ''' <summary>
        ''' Si il s'agit d'un objet externe, memorise cet objet et 
        ''' crée le bitmapToDraw (ou d'autres choses trucMuchs) ....
        ''' </summary>
        ''' <param name="g"></param>
        Public Overrides Sub SetGraphics(g As Graphics)
            MyBase.SetGraphics(g)
            ' Passing Nothing is what disposes the queued old bitmaps and graphics.
            If g Is Nothing Then
                ReleaseOldGraphics()
            End If
        End Sub
        ''' <summary>
        ''' This is the current graphics object, usefull in CarSystemImagecontrol
        ''' to paint the image
        ''' </summary>
        ''' <returns></returns>
        Public Overrides ReadOnly Property g As Graphics
            Get
                ' This can still return Nothing when the clip rectangle has no width or height.
                If _gBitmap Is Nothing Then
                    CreateInnerGraphics()
                End If
                Return _gBitmap
            End Get
        End Property
#End Region

#Region "METHODS"
        Public Overrides Sub Dispose()
            If Not IsDisposed Then
                ' The current bitmap is released before the queue is emptied, and both happen
                ' before the base dispose.
                ReleaseCurGraphics()
                ReleaseOldGraphics()

                MyBase.Dispose()

            End If
        End Sub

        ''' <summary>
        ''' But Create a local BITMAP and tell the system that this Bitmap must
        ''' be disposed when drawing is finished.
        ''' </summary>
        ''' <returns></returns>
        Protected Overridable Function CreateInnerGraphics() As System.Drawing.Graphics
            Dim r = ClipRectangle
            ' The bitmap is one pixel larger each way than the clip rectangle, so a 100x50 clip
            ' gives a 101x51 bitmap.
            Dim s = New Size(1, 1)

            'The Graphics-Object may be reused if it is valid
            'Otherwise, any invalid graphics object should be disposed
            'If clipRectangle isn't null, a new object must be created
            If _BitmapToDraw IsNot Nothing AndAlso
               Not _BitmapToDraw.PixelFormat = System.Drawing.Imaging.PixelFormat.DontCare AndAlso
               _BitmapToDraw.Size = r.Size + s AndAlso _gBitmap IsNot Nothing Then
                'the bitmap is valid - not null, not emty, container not empty, ...
                Return _gBitmap

            Else
                'The bitmap mut be created, nefore that, the old one is put into
                'the garbage.
                If BitmapEx.IsNotEmptyOrNull(_BitmapToDraw) Then _BitmapsToDelete.Add(_BitmapToDraw)
                ' Replaced objects are not disposed here. They wait in the queues until
                ' SetGraphics(Nothing) or Dispose.
                If Not GraphicsEx.IsNullOrEmpty(_gBitmap) Then _GraphicsToDelete.Add(_gBitmap)

                ' An empty clip rectangle leaves no bitmap and no graphics, so callers of g must
                ' check for Nothing.
                If r.Width < 1 OrElse r.Height < 1 Then
                    _BitmapToDraw = Nothing
                    _gBitmap = Nothing

                Else
                    BitmapEx.Create(_BitmapToDraw, r.Size + s, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    _gBitmap = Graphics.FromImage(_BitmapToDraw)
                    'Fill the bitmap with the background color
                    _gBitmap.Clear(ClipBackColor)

                    'DEBUG
                    Using p As Pen = New Pen(Color.Red)
                        _gBitmap.DrawRectangle(p, CarSysBounds)
                    End Using

                End If

                Return _gBitmap

            End If
        End Function

        Private Sub ReleaseCurGraphics()
            If _gBitmap IsNot Nothing Then _gBitmap.Dispose()
            _gBitmap = Nothing
            BitmapEx.Delete(_BitmapToDraw)
        End Sub

        Private Sub ReleaseOldGraphics()
            For Each bm As Bitmap In _BitmapsToDelete
                ' Objects that are queued but still current are skipped, so the bitmap in use is
                ' not disposed.
                If bm IsNot Nothing AndAlso bm IsNot _BitmapToDraw Then
                    bm.Dispose()
                End If
            Next
            _BitmapsToDelete.Clear()

            For Each g As Graphics In _GraphicsToDelete
                ' The same rule applies here: the live graphics object is never disposed from the
                ' queue.
                If g IsNot Nothing AndAlso g IsNot _gBitmap Then
                    g.Dispose()
                End If
            Next
            _GraphicsToDelete.Clear()

        End Sub


#End Region

#Region "HELPERS"

#End Region

#Region "HANDLES"

#End Region

    End Class

End Namespace
