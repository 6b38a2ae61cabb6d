' Menu item that turns on shared scaling for all channels of the OSI control;
' ToolMenuItemCarSystemSameScalingOff derives from it and replaces its appearance and action. Each
' constructor calls the base first, then createInstance sets the image, the English caption and an
' empty shortcut. The _LanguageChanged handler replaces the caption with the translated text.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemSameScalingOn
        Inherits ToolMenuItemCarSystemRangeXcounted
#Region "Constructor"
        ''' <summary>
        ''' Create instance of this object
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            createInstance()
        End Sub

        Public Sub New(ByVal osiControl As IOsiControl)
            MyBase.New(osiControl)
            createInstance()
        End Sub

        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer)
            createInstance()
        End Sub
#End Region

#Region "Private Method"
        ''' <summary>
        ''' Create instance for all constructors
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
        Private Sub createInstance()
            ' Runs only after the base constructor has finished, so these values replace whatever
            ' the base set.
            Me.Image = My.Resources.Resources.ScaleSame_16
            Me.Text = "Same scaling for all channels"
            SetShortCutKeys(System.Windows.Forms.Keys.None)

        End Sub
#End Region

#Region "Delegates"
        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
            Dim label As String = "Same scaling for all channels"

            If e.Language IsNot Nothing Then
                label = Me.Language.Get(Enums.Translate.ToolMenuItemCarSystemSameScalingOn, label)
            End If
            Me.Text = label
        End Sub
#End Region

#Region "Shared"
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Tests CarSystem itself rather than OsiControl, so a car system that is not an
                ' IOsiControl simply disables the item. Example: 2 channels give True and 1
                ' channel gives False.
                If TypeOf CarSystem Is IOsiControl Then
                    Return CType(CarSystem, IOsiControl).OsiChannels.Count > 1
                End If
                Return False
            End Get

        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                If Not FunctionEnabled Then Return False
                ' Only reached when FunctionEnabled is True, so a check mark can appear only with
                ' at least two channels.
                Return OsiControl.SameScalingForAllChannelsEnabled

            End Get
        End Property

        Public Overrides Sub FunctionMethod()
            ' Always writes True rather than toggling; switching back is left to the Off item,
            ' which writes False.
            OsiControl.SetSameScalingForAllChannelsEnabled(True)
            OsiControl.Refresh()
        End Sub

#End Region
    End Class
End Namespace
