' Toggle menu item that switches whether the selected channel of the OSI control is shown focused.
' Supported tells whether an OSI control is present, FunctionEnabled needs more than one channel
' and FunctionChecked mirrors SelectedChannelFocused. FunctionMethod flips that flag and redraws.
' Both argument constructors pass Nothing as the second base argument.
Imports DALDATOR.Framework.Core.INTERFACEs.ILanguageProperty
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFocusSelectedChannel
        Inherits ToolMenuItemCarSystemcore

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub


        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer, Nothing)
        End Sub

        Public Sub New(ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(viewer, Nothing)
        End Sub
#End Region

#Region "Properties"
        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Resources.Fucosed_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.F, System.Windows.Forms.Keys)
            End Get
        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Focused"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Core.Enums.Translate.ToolMenuItemCarSystemFocusSelectedChannel
            End Get
        End Property

        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                ' FunctionEnabled, FunctionChecked and FunctionMethod all read OsiControl without
                ' testing it, so they assume this property returned True.
                Return OsiControl IsNot Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Example: with 1 channel, 1 > 1 is False and the item is disabled; with 2 or more
                ' channels it is enabled.
                Return OsiControl.OsiChannels.Count > 1
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return OsiControl.SelectedChannelFocused
            End Get
        End Property
#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()
            ' Reads the current flag and writes its negation, so repeated calls alternate between
            ' focused and not focused. Refresh then makes the control redraw with the new setting.
            OsiControl.SetSelectedChannelFocused(Not OsiControl.SelectedChannelFocused)
            OsiControl.Refresh()
        End Sub
#End Region


    End Class
End Namespace
