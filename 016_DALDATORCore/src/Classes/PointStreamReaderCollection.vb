' Holds point-stream readers, picks one for a file name by matching its extension, and raises an
' event whenever a reader is added or inserted. Add and Insert reject Nothing, so the lookup can
' read each reader's extension safely. Disposing the collection disposes each reader that
' implements IDisposable.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    Public Class PointStreamReaderCollection
        Inherits List(Of INTERFACEs.IPointStreamReader)
        Implements INTERFACEs.IDisposableEx

#Region " IDisposableEx "
        Private _IsDisposed As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            Get
                Return Me._IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Cleanup runs once. Disposed readers are set to Nothing in place, so the list keeps its
        ''' count afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._IsDisposed Then
                If disposing Then
                    For i As Integer = 0 To Me.Count - 1
                        If TypeOf Me.Item(i) Is IDisposable Then
                            DirectCast(Me.Item(i), IDisposable).Dispose()
                            Me.Item(i) = Nothing
                        End If
                    Next
                End If
            End If

            Me._IsDisposed = True
        End Sub

        Public Sub Dispose() Implements Core.INTERFACEs.IDisposableEx.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


        Public Shadows Event _ReaderAdded(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Shadows Sub Add(ByVal reader As INTERFACEs.IPointStreamReader)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.Add(reader)
            ' The event carries no reader, so handlers must inspect the list themselves.
            RaiseEvent _ReaderAdded(Me, System.EventArgs.Empty)
        End Sub
        Public Shadows Sub Insert(ByVal index As Integer, ByVal reader As INTERFACEs.IPointStreamReader)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.Insert(index, reader)
            RaiseEvent _ReaderAdded(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Puts the given reader in place of the first element whose runtime type has the same full
        ''' name, then disposes the replaced one. If no type matches, nothing is added.
        ''' </summary>
        Private Sub tryReplaceObsoleteReader(ByVal reader As INTERFACEs.IPointStreamReader)
            For i As Integer = 0 To Me.Count - 1
                Dim rx = Me.Item(i)

                If rx.GetType.FullName = reader.GetType.FullName Then
                    Me.Item(i) = reader

                    If TypeOf rx Is IDisposable Then
                        DirectCast(rx, IDisposable).Dispose()
                    End If
                    rx = Nothing

                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns the first reader whose extension ends the file name, compared
        ''' case-insensitively. For example, "Scan.PTS" matches a reader with ".pts". Readers with
        ''' no extension are skipped, and Nothing means no match.
        ''' </summary>
        Default Public ReadOnly Property Reader(ByVal fullFilename As String) As INTERFACEs.IPointStreamReader
            Get
                If String.IsNullOrEmpty(fullFilename) Then
                    Throw New ExNullParamException("fullFilename")
                End If

                For Each rx As INTERFACEs.IPointStreamReader In Me
                    If String.IsNullOrEmpty(rx.FileExtention) Then Continue For

                    If fullFilename.ToLower.EndsWith(rx.FileExtention.ToLower) Then
                        Return rx
                    End If
                Next
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
