Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace Classes
#If False Then ' IMPACPORTClass is built from 016_DALDATORCore/src/Classes/IMPACPORTClass.vb
    <TypeConverter(GetType(ExpandableObjectConverter)), _
    DebuggerDisplay("{ToString}")> _
    Friend Class IMPACPORTClass
    End Class
#End If
#If False Then ' IMPACPORTCollectionClass is built from 016_DALDATORCore/src/Classes/IMPACPORTCollectionClass.vb
    <TypeConverter(GetType(ExpandableObjectConverter)), _
    DebuggerDisplay("{ToString}")> _
    Friend Class IMPACPORTCollectionClass

    End Class
#End If


#If False Then ' DALDATORProtocolCollectionClass is built from 016_DALDATORCore/src/Classes/DALDATORProtocolCollectionClass.vb
    <TypeConverter(GetType(ExpandableObjectConverter)), _
    DebuggerDisplay("{ToString}")> _
    Friend Class DALDATORProtocolCollectionClass

    End Class
#End If

#If False Then ' TextBoxDec is built from 016_DALDATORCore/src/Classes/TextBoxDec.vb
    <TypeConverter(GetType(ExpandableObjectConverter)), _
   DebuggerDisplay("{ToString}")> _
    Friend Class TextBoxDec
    End Class
#End If

    ''' <summary>
    ''' Selects all text on focus, and again on the first mouse click after entering, so that click
    ''' does not collapse the selection to a caret.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter)), _
    DebuggerDisplay("{ToString}"), _
   ToolboxBitmap(GetType(TextBox))> _
    <DebuggerDisplay("{ToString}")> _
    Public Class TextBoxMark
        Inherits TextBox

        ''' <summary>
        ''' _TextBoxEnter is set on Enter and cleared by the first MouseDown. _Focused stops Enter
        ''' and GotFocus from being handled again while focus stays.
        ''' </summary>
        Friend _TextBoxEnter As Boolean
        Friend _Focused As Boolean


        Public Overrides Function ToString() As String
            Return Me.Name
        End Function


        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            ' The base OnEnter is skipped while _Focused, so Enter handlers are not raised twice.
            If _Focused Then Exit Sub
            MyBase.OnEnter(e)
            _TextBoxEnter = True
        End Sub
        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            If _Focused Then Exit Sub
            _Focused = True
            MyBase.OnGotFocus(e)
            Me.SelectAll()
        End Sub
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' The base runs first and the click places the caret, then MarkText replaces it with a
            ' full selection. This happens only for the first click after entering.
            MyBase.OnMouseDown(e)
            If _TextBoxEnter Then
                MarkText()
                _TextBoxEnter = False
            End If
        End Sub
        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            Try
                ' While the entering click is still pending, the base handling is skipped. The
                ' Finally still resets both flags once the control really has no focus.
                If _TextBoxEnter Then Exit Sub
                MyBase.OnLostFocus(e)
                Me.DeselectAll()
                _Focused = False
            Finally
                tryResetVars("OnLostFocus")
            End Try
        End Sub
        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
            Try
                MyBase.OnLeave(e)
                _Focused = False
                _TextBoxEnter = False
            Finally
                tryResetVars("OnLeave")
            End Try
        End Sub

        ''' <summary>
        ''' Resets both flags only when the control no longer has focus. eventName is not read.
        ''' </summary>
        Private Sub tryResetVars(ByVal eventName As String)
            If Me.Focused Then Exit Sub

            _Focused = False
            _TextBoxEnter = False
        End Sub

        Public Sub MarkText()
            ' HideSelection goes back to True afterwards, so the selection is hidden again once
            ' the box loses focus.
            Me.HideSelection = False
            SelectAll()
            Me.HideSelection = True
        End Sub
    End Class

    ''' <summary>
    ''' Classe que armazena 3 objetos cada coleção..
    ''' <history >
    '''  15/06/2009 Criado
    ''' </history>
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' Collection3Obj is built from 016_DALDATORCore/src/Classes/Collection3Obj.vb
    Public Class Collection3Obj
        Implements IDisposable
        ''' <summary>
        ''' Public fields hold plain references. Clear and Dispose drop them without disposing the
        ''' held objects.
        ''' </summary>
        Public Object1 As Object
        Public Object2 As Object
        Public Object3 As Object

        Public Sub New(ByVal vObject1 As Object, ByVal vObject2 As Object, ByVal vObject3 As Object)
            Object1 = vObject1
            Object2 = vObject2
            Object3 = vObject3
        End Sub

        Public Sub Clear()
            Object1 = Nothing
            Object2 = Nothing
            Object3 = Nothing
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
#End If
    ''' <summary>
    ''' Classe que armazena 2 objetos cada coleção..
    ''' <history >
    '''  15/06/2009 Criado
    ''' </history>
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' Collection2Obj is built from 016_DALDATORCore/src/Classes/Collection2Obj.vb
    Public Class Collection2Obj
        Implements IDisposable
        ''' <summary>
        ''' Public fields hold plain references. Clear and Dispose drop them without disposing the
        ''' held objects.
        ''' </summary>
        Public Object1 As Object
        Public Object2 As Object

        Public Sub New(ByVal vObject1 As Object, ByVal vObject2 As Object)
            Object1 = vObject1
            Object2 = vObject2
        End Sub

        Public Sub Clear()
            Object1 = Nothing
            Object2 = Nothing

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
#End If


End Namespace
