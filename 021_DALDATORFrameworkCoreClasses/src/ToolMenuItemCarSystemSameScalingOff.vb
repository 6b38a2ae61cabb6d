' Menu item that turns off shared scaling, so each channel of the OSI control keeps its own scale.
' It inherits everything from ToolMenuItemCarSystemSameScalingOn, including that item's
' FunctionEnabled rule, and changes only the caption, image, check state and the value
' FunctionMethod writes. Each constructor first runs the base constructor, which applies the On
' item's settings, and then this class's createInstance overwrites them.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemSameScalingOff
        Inherits ToolMenuItemCarSystemSameScalingOn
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
            ' Private methods are not overridable, so the base constructor has already run its own
            ' createInstance. These assignments replace the same-scaling image and text, and the
            ' shortcut is set to Keys.None again.
            Me.Image = My.Resources.Resources.ScaleDiff_16
            Me.Text = "Individual scaling for each channels"
            SetShortCutKeys(System.Windows.Forms.Keys.None)

        End Sub
#End Region

#Region "Delegates"
        ''' <summary>
        ''' On an instance of this class, the On item's handler is also attached to
        ''' _LanguageChanged, and each handler writes Text with its own caption.
        ''' </summary>
        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
            Dim label As String = "Individual scaling for each channels"

            If e.Language IsNot Nothing Then
                label = Me.Language.Get(Enums.Translate.ToolMenuItemCarSystemSameScalingOff, label)
            End If
            Me.Text = label
        End Sub
#End Region

#Region "Shared"

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                ' While enabled, this is the inverse of the On item's check. Example: with 3
                ' channels and shared scaling off, this returns True and On returns False; with 1
                ' channel both are disabled and both return False.
                If Not FunctionEnabled Then Return False
                If OsiControl.SameScalingForAllChannelsEnabled Then Return False
                Return True

            End Get
        End Property

        Public Overrides Sub FunctionMethod()
            OsiControl.SetSameScalingForAllChannelsEnabled(False)
            OsiControl.Refresh()
        End Sub

#End Region
    End Class
End Namespace
