' Puts a form into key-preview mode for the lifetime of one object and passes the form's KeyDown
' events to a derived class through HandleKeyDownEvent. The constructor saves the form's
' KeyPreview value and forces it on. Dispose writes the saved value back and drops the form
' reference, which also detaches the WithEvents handler. Exceptions from the derived handler go to
' Basics.HandleException so they do not escape the form's event.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Diagnostics.DebuggerDisplayAttribute
Imports System.ComponentModel.TypeConverterAttribute
Imports System.ComponentModel.ExpandableObjectConverter
Imports System.ComponentModel.Component
Imports DALDATOR.Core.INTERFACEs
#If netFramework < 4 Then
Imports DALDATOR.Core.ExtensionsFW3
#End If
Namespace Classes
<TypeConverter(GetType(ExpandableObjectConverter))> <DebuggerDisplay("{ToString}")> _
Public MustInherit Class ToolKeyboardBase
    Implements IDisposable

    ''' <summary>
    ''' WithEvents attaches the KeyDown handler below as soon as a form is assigned, and detaches it
    ''' again when the field is set to Nothing.
    ''' </summary>
    Private WithEvents _OwnerForm As Form
    Private _KeyPreview_Backup As Boolean
    Private _IsDisposed As Boolean

    Protected MustOverride Sub HandleKeyDownEvent(ByVal e As KeyEventArgs)

    Public Sub New(ByVal vOwnerForm As Form)
        ' A missing or disposed form leaves _OwnerForm as Nothing, so no key events arrive and
        ' Dispose has nothing to restore.
        If (vOwnerForm Is Nothing OrElse vOwnerForm.IsDisposed) Then Exit Sub

        _OwnerForm = vOwnerForm
        _KeyPreview_Backup = _OwnerForm.KeyPreview
        _OwnerForm.KeyPreview = True
    End Sub

#Region "IDisposable"
    <DebuggerNonUserCode()> _
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return _IsDisposed
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If (Not _IsDisposed) Then
            If (disposing) Then

                If _OwnerForm IsNot Nothing Then
                    _OwnerForm.KeyPreview = _KeyPreview_Backup
                    _OwnerForm = Nothing
                End If

            End If
        End If
        ' Set even when disposing is False, so any later call skips the restore block.
        _IsDisposed = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Entwurfsmuster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in der Dispose-Methode (Überladen 1) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region ' IDisposable

    Private Sub _OwnerForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _OwnerForm.KeyDown
        Try
            HandleKeyDownEvent(e)
        Catch ex As Exception
            Basics.HandleException(Me, ex)
        End Try
    End Sub

#Region "Properties"
    <DebuggerNonUserCode()> _
    Public ReadOnly Property OwnerForm() As Form
        Get
            Return _OwnerForm
        End Get
    End Property
#End Region ' Properties
End Class
End Namespace
