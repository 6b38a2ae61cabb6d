' Toggle menu item for marking points in the OSI control, built on
' ToolMenuItemCarSystemRangeXcounted. It is enabled when an OSI control with at least one channel
' is attached and shows PointMarked as its check state. When run, it flips PointMarked and redraws
' the control. The shortcut is Ctrl+M.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemMarkPoints
        Inherits ToolMenuItemCarSystemRangeXcounted
#Region "Constructor"
        ''' <summary>
        ''' Necessary for Designer useability (don`t delete)
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
        Public Sub New()

            MyBase.New()
        End Sub
        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer)
        End Sub
        Public Sub New(ByVal viewer As IPointStreamViewerOffline)

            MyBase.New(viewer)
        End Sub
#End Region

#Region "Properties"
        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Resources.markPoint16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.M, System.Windows.Forms.Keys)
            End Get
        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Mark points"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Core.Enums.Translate.ToolMenuItemCarSystemMarkPoints
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Returns False when no OSI control is attached, so the channel count is never
                ' read through Nothing. With 0 channels the item is also disabled; with 1 or more
                ' it is enabled.
                If OsiControl Is Nothing Then Return False
                Return OsiControl.OsiChannelCount > 0
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                ' Unlike FunctionEnabled, this reads OsiControl without a null check, so it
                ' expects a control to be attached.
                Return OsiControl.PointMarked
            End Get
        End Property

#End Region
#Region "Methods"
        Public Overrides Sub FunctionMethod()
            ' Writes the inverse of the current value back, so each call toggles: False becomes
            ' True and the next call returns it to False. Refresh then redraws the control.
            OsiControl.PointMarked = Not OsiControl.PointMarked
            OsiControl.Refresh()
        End Sub

#End Region
#Region "Delegates"

#End Region

    End Class
End Namespace
