' Base for keyboard tools bound to one form. Construction saves the form's KeyPreview and forces
' it on, so the form receives KeyDown before its focused control does. Every KeyDown is forwarded
' to the subclass's HandleKeyDownEvent, with exceptions routed to Basics.HandleException. Dispose
' puts the saved KeyPreview back and drops the form.
Namespace Classes

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public MustInherit Class ToolKeyboardBase : Implements IDisposable

#Region "Fields"

        Private WithEvents _OwnerForm As System.Windows.Forms.Form
        Private _KeyPreview_Backup As Boolean

#End Region '"Fields"

#Region "Construction and initialization."

        Public Sub New(ByVal vOwnerForm As System.Windows.Forms.Form)

            ' A missing or already disposed form leaves _OwnerForm as Nothing, so no KeyDown is
            ' ever handled, OwnerForm returns Nothing and Dispose has nothing to restore.
            If vOwnerForm Is Nothing OrElse vOwnerForm.IsDisposed Then Exit Sub

            _OwnerForm = vOwnerForm
            ' Saved before KeyPreview is forced on, because Dispose writes this value back to give
            ' the form its own setting again.
            _KeyPreview_Backup = _OwnerForm.KeyPreview

            _OwnerForm.KeyPreview = True

        End Sub

#End Region 'Construction and initialization.

#Region "IDisposable"

        Public ReadOnly Property IsDisposed() As Boolean
            <System.Diagnostics.DebuggerNonUserCode()> Get
                Return _IsDisposed
            End Get
        End Property

        Private _IsDisposed As Boolean

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

            If Not _IsDisposed Then

                If disposing Then

                    ' Dispose other objects here

                    ' Free other state and windows systems resources here 
                    If _OwnerForm IsNot Nothing Then
                        _OwnerForm.KeyPreview = _KeyPreview_Backup
                        ' Setting the WithEvents field to Nothing also unhooks the KeyDown
                        ' handler, so a disposed tool no longer reacts to the form's keys.
                        _OwnerForm = Nothing
                    End If

                End If

            End If

            _IsDisposed = True

        End Sub


        Public Overloads Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)

            GC.SuppressFinalize(Me)

        End Sub

#End Region 'IDisposable

#Region "Subroutines and Classes"

        ''' <summary>
        ''' Exceptions from the subclass are caught here so a failing handler does not propagate out
        ''' of the form's key event.
        ''' </summary>
        Private Sub _OwnerForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _OwnerForm.KeyDown

            Try

                HandleKeyDownEvent(e)

            Catch ex As Exception

                Global.DALDATOR.Framework.Core.Classes.Basics.HandleException(Me, ex)

            End Try

        End Sub

        Public ReadOnly Property OwnerForm() As System.Windows.Forms.Form
            Get
                Return _OwnerForm
            End Get
        End Property

        Protected MustOverride Sub HandleKeyDownEvent(ByVal e As System.Windows.Forms.KeyEventArgs)

#End Region 'Subroutines and Classes

    End Class 'ToolKeyboardBase

End Namespace 'DALDATOR.Framework.Core.Classes
