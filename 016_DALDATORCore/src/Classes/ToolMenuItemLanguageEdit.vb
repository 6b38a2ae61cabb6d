' A blue menu entry that opens a LanguageEditDialog for the attached language manager and the
' optional list of translation names. Its caption is retranslated on the base class's
' _LanguageChanged event. The manager field is declared WithEvents, so SetLanguageManager also
' moves the event hookups to the new manager.
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
    Public Class ToolMenuItemLanguageEdit
        Inherits ToolMenuItemBase
        Implements IToolLanguageManager

        Private WithEvents _LangaugeManager As ILanguageManager
        Private WithEvents _LanguageEdit As LanguageEditDialog
        ''' <summary>
        ''' Stored as an untyped Array but filled only from a String() in the constructor, so the
        ''' cast in Clicked holds.
        ''' </summary>
        Private _translateNameArray As Array

        Public Sub New()
            MyBase.New()
            _LanguageEdit = New LanguageEditDialog()
            MyBase.ForeColor = System.Drawing.Color.Blue
        End Sub

        Public Sub New(ByVal languageManager As ILanguageManager,
                       Optional ByVal translateNameArray() As String = Nothing)
            MyBase.New()
            _LanguageEdit = New LanguageEditDialog()
            Me._translateNameArray = translateNameArray
            Me.SetLanguageManager(languageManager)
            MyBase.ForeColor = System.Drawing.Color.Blue
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Disposes the dialog this item created and drops its references before the base class
            ' disposes.
            If Me._LanguageEdit IsNot Nothing Then Me._LanguageEdit.Dispose()
            Me._LanguageEdit = Nothing
            Me._LangaugeManager = Nothing
            Me._translateNameArray = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Private Sub ToolMenuItemLanguageCheck__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
            Dim text As String = "Edit language"
            If (e.Language IsNot Nothing) Then
                ' The selected language must implement ILanguageGet or this cast throws; the
                ' English text is passed as the second argument of Get.
                text = CType(e.Language, ILanguageGet).Get(DALDATOR.Core.Enums.Translate.EditLanguage, text)
            End If

            MyBase.Text = text
        End Sub

        Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Each click opens a new dialog bound to the current manager and name list, and
            ' disposes it when it closes.
            Using languageEditDialog As New LanguageEditDialog(Me.LanguageManager, CType(Me._translateNameArray, String()))
                languageEditDialog.ShowDialog()
            End Using
        End Sub

        Private Sub _langaugeManager__LanguageAdded(sender As Object, e As LanguageChangedEventArgs) Handles _LangaugeManager._LanguageAdded
        End Sub

        Private Sub _langaugeManager__SelectedLanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles _LangaugeManager._SelectedLanguageChanged
        End Sub

        Protected Overrides Sub SetState()
        End Sub

        Public Sub SetLanguageManager(ByVal value As ILanguageManager) Implements IToolLanguageManager.SetLanguageManager
            ' Only reassigns the field; because it is WithEvents, the handlers move to the new
            ' manager.
            If (Me._LangaugeManager Is value) Then Return
            Me._LangaugeManager = value
        End Sub

        Public ReadOnly Property LanguageManager As ILanguageManager Implements IToolLanguageManager.LanguageManager
            <DebuggerNonUserCode()>
            Get
                Return _LangaugeManager
            End Get
        End Property

        Public Overridable ReadOnly Property NameArray As Array
            Get
                Return Me._translateNameArray
            End Get
        End Property


    End Class
End Namespace
