' A toolbar button that cancels the asynchronous transfer of the WebClientEx handed to
' SetWebClientEx. Enabled is computed on each read, mostly from whether that client is busy.
' SetState copies it into the base control, and Clicked checks it again before calling
' CancelAsync.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    Public Class ToolWebClientExButtonCancelAsync : Inherits ToolButtonBase : Implements IToolEnabledProperty

#Region " Variables "

        Friend _WebClientEx As WebClientEx

#End Region

#Region " Construction / Destruction "

        Public Sub New()
            MyBase.New(210)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If IsDisposed Then Exit Sub
            Me._WebClientEx = Nothing
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Implements IToolEnabledProperty "

        Public Overloads Sub SetWebClientEx(ByVal value As WebClientEx)
            Me._WebClientEx = value
            SetState()
        End Sub

        Protected Overrides Sub SetState()
            ' Copies this class's computed Enabled into the base control's Enabled so the button
            ' shows the current state.
            MyBase.Enabled = Enabled
        End Sub

        Protected Overrides Sub Clicked(sender As Object, e As EventArgs)
            If Not Enabled OrElse Me._WebClientEx Is Nothing Then Exit Sub
            Me._WebClientEx.CancelAsync()
        End Sub

        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overloads ReadOnly Property Enabled As Boolean Implements IToolEnabledProperty.Enabled
            Get
                ' Returns True, whatever the client, when the current directory ends with
                ' FrameWork\UpdateService; both sides are lowercased, so case is ignored.
                If FileSystem.CurDir.ToLower.EndsWith("FrameWork\UpdateService".ToLower) Then Return True
                If Me._WebClientEx Is Nothing Then Return False
                Return Me._WebClientEx.IsBusy
            End Get
        End Property

#End Region

    End Class

End Namespace
