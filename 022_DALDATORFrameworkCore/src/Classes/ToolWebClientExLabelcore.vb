' Base for toolbar labels that report a WebClientEx transfer. SetWebClientEx stores the client and
' calls SetState, which copies Text into the base label. Text picks, in order: the control's Name
' when there is no client, "-" when idle, Messages.WAIT when TransferRate is -1, and otherwise the
' subclass's UniqueText.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

    Public MustInherit Class ToolWebClientExLabelcore : Inherits ToolLabelBase : Implements INTERFACEs.IToolTextProperty

#Region " Vars "

        Friend _WebClientEx As WebClientEx

#End Region

#Region " Constructor / Destructor "

        Public Sub New()
            MyBase.New(210)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If IsDisposed Then Exit Sub
            Me._WebClientEx = Nothing
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Interface INTERFACEs.IToolTextProperty "

        Public Overloads Sub SetWebClientEx(value As WebClientEx)
            Me._WebClientEx = value
            SetState()
        End Sub

        Protected Overrides Sub SetState()
            Dim newText = Me.Text
            ' The base Text is written only when it differs, which avoids needless updates.
            If MyBase.Text = newText Then
                newText = Nothing
            Else
                MyBase.Text = newText
                newText = Nothing
            End If
        End Sub

        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overloads ReadOnly Property Text As String Implements INTERFACEs.IToolTextProperty.Text
            Get
                If Me._WebClientEx Is Nothing Then Return MyBase.Name
                If Not Me._WebClientEx.IsBusy Then Return "-"
                If Me._WebClientEx.TransferRate = -1 Then Return Messages.WAIT
                Return UniqueText
            End Get
        End Property
        ''' <summary>
        ''' Called only after Text has confirmed that a client is set, busy and has a TransferRate
        ''' other than -1.
        ''' </summary>
        Protected MustOverride ReadOnly Property UniqueText As String

#End Region

    End Class

End Namespace
