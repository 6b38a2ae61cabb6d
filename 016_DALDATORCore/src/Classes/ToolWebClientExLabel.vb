' An abstract status label that shows one piece of an attached WebClientEx's download state. The
' base Text property handles the cases with no client, an idle client and a client still waiting
' for its first rate. Only otherwise does it ask a subclass's UniqueText for the bytes received,
' URL, transfer rate or estimated time left. SetWebClientEx attaches the client and refreshes, and
' the URL label also keeps its tooltip on the full address while busy.
Imports System.ComponentModel

Namespace Classes

    Public MustInherit Class ToolWebClientExLabelcore
        Inherits ToolLabelBase
        Implements DALDATOR.Core.INTERFACEs.IToolTextProperty

#Region "Variables"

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

        Public Sub SetWebClientEx(value As WebClientEx)
            Me._WebClientEx = value
            Me.SetState()
        End Sub

        Protected Overrides Sub SetState()
            ' Me.Text resolves to the read-only Text declared below, which shadows the control's
            ' text. MyBase.Text is what is displayed, and it is written only when the value
            ' changed.
            Dim Text As String = Me.Text

            If MyBase.Text = Text Then
                GoTo ValueTheSame
            Else
                MyBase.Text = Text
            End If
ValueTheSame:
        End Sub

#Region "Text"

        <Browsable(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        ReadOnly Property Text As String Implements INTERFACEs.IToolTextProperty.Text
            Get
                ' Without a client the label shows its own control name.
                If Me._WebClientEx Is Nothing Then
                    Return MyBase.Name
                End If

                If Not Me._WebClientEx.IsBusy Then
                    Return "-"
                End If

                ' A rate of -1 means timing has not produced a value yet.
                If Me._WebClientEx.TransferRate = -1 Then
                    Return Helper.Messages.WAIT
                End If

                ' Reached only with a client that is busy, so subclasses can use _WebClientEx
                ' without a null check.
                Return Me.UniqueText
            End Get
        End Property

        Protected MustOverride ReadOnly Property UniqueText As String

#End Region

#End Region

    End Class

    Public Class ToolWebClientExLabelBytesReceived
        Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return Me._WebClientEx.BytesReceivedText
            End Get
        End Property

    End Class

    Public Class ToolWebClientExLabelURL
        Inherits ToolWebClientExLabelcore


        Protected Overrides ReadOnly Property UniqueText As String
            Get
                ' For the label the URI is shortened by GetFilenameShortCut with a limit of 50;
                ' the full address goes into the tooltip.
                Return GetFilenameShortCut(_WebClientEx.Uri.ToString, 50)
            End Get
        End Property

        ''' <summary>
        ''' The tooltip holds the full URI while a download is busy and is cleared otherwise.
        ''' SetToolTipText runs only when the value differs from the current tooltip.
        ''' </summary>
        Protected Overrides Sub SetState()
            MyBase.SetState()

            Dim ToolTipText As String = Nothing

            If Me._WebClientEx Is Nothing Then
                ToolTipText = Nothing
                GoTo DownloadNotInserted
            End If

            If Not Me._WebClientEx.IsBusy Then
                ToolTipText = Nothing
                GoTo DownloadNotInserted
            End If

            ToolTipText = Me._WebClientEx.Uri.ToString

DownloadNotInserted:
            If ToolTipText = Me.ToolTipText Then
                GoTo ValueAlreadySet
            End If

            SetToolTipText(ToolTipText)
ValueAlreadySet:

        End Sub

    End Class

    Public Class ToolWebClientExLabelTransferRate
        Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return Me._WebClientEx.TransferRateText
            End Get
        End Property

    End Class

    Public Class ToolWebClientExLabelEstimatedTimeLeft
        Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return Me._WebClientEx.EstimatedTimeLeftText
            End Get
        End Property

    End Class

End Namespace
