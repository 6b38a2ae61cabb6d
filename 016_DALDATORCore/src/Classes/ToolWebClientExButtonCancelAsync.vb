' A toolbar button that cancels the asynchronous operation of an attached WebClientEx.
' SetWebClientEx attaches the client and refreshes the state, and the button is enabled while that
' client is busy.
Imports System.ComponentModel

Namespace Classes

    Public Class ToolWebClientExButtonCancelAsync
        Inherits ToolButtonBase
        Implements DALDATOR.Core.INTERFACEs.IToolEnabledProperty

#Region "Fields"

        Friend _WebClientEx As WebClientEx

#End Region

#Region "Constructor"

        Public Sub New()
            MyBase.New(210)
        End Sub

#End Region

#Region "Methods"

        Protected Overrides Sub Dispose(disposing As Boolean)
            If Me.IsDisposed Then
                Exit Sub
            End If

            Me._WebClientEx = Nothing
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Refreshes at once so the button's enabled state matches the new client without waiting
        ''' for the next state update.
        ''' </summary>
        Public Sub SetWebClientEx(value As WebClientEx)
            Me._WebClientEx = value
            Me.SetState()
        End Sub

        Protected Overrides Sub SetState()
            ' Copies the computed Enabled, which shadows the base property, into the control's own
            ' Enabled.
            MyBase.Enabled = Me.Enabled
        End Sub

#Region "Events"

        Protected Overrides Sub Clicked(
            ByVal sender As System.Object,
            ByVal e As System.EventArgs
                             )

            If Not Enabled OrElse Me._WebClientEx Is Nothing Then
                Exit Sub
            End If

            ' The completion event still follows a cancel, and DownloadFileSucceed is then set to
            ' False.
            Call Me._WebClientEx.CancelAsync()

        End Sub

#End Region

#Region "Tools"

        <Browsable(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        ReadOnly Property Enabled As Boolean Implements INTERFACEs.IToolEnabledProperty.Enabled
            Get
                ' When the current directory ends with "FrameWork\UpdateService", compared
                ' case-insensitively, the button reports enabled even without a client; Clicked
                ' still does nothing in that case.
                If Microsoft.VisualBasic.CurDir.ToLower.EndsWith("FrameWork\UpdateService".ToLower) Then
                    Return True
                End If

                If Me._WebClientEx Is Nothing Then
                    Return False
                End If

                Return Me._WebClientEx.IsBusy
            End Get
        End Property

#End Region

#End Region

    End Class

End Namespace
