' Menu toggle for the counted mode of the X range on an OSI control. It is offered whenever an OSI
' control is present and is checked while that control reports counted mode. Running it flips the
' mode and repaints. The stepped item derives from this class and inherits the offered and enabled
' rules, apart from one exception written into FunctionEnabled.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemRangeXcounted
        Inherits ToolMenuItemCarSystemcore

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal osiControl As IOsiControl)
            MyBase.New(osiControl, Nothing)
        End Sub
        Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(explorer, Nothing)
        End Sub

#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Counted_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Shift Or Keys.C
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Counted"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.RangeXcounted
            End Get
        End Property

        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                Return OsiControl IsNot Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' With no channels there is nothing to range over, so the item is disabled before
                ' any other test runs.
                If OsiControl.OsiChannels.Count = 0 Then Return False
                ' With online data only the stepped subclass stays enabled. This counted item
                ' itself is disabled.
                If OsiControl.OnlineData IsNot Nothing AndAlso Not TypeOf Me Is ToolMenuItemCarSystemRangeXstepped Then Return False
                Select Case OsiControl.OpenMode
                    Case Enums.OsiOpenMode.GroupedOffline, Enums.OsiOpenMode.SingleOffline
                        ' The value read is discarded. The PointCount getter runs only in the two
                        ' offline open modes.
                        Dim dummy = OsiControl.OsiChannel(0).PointCount
                End Select
                ' Loading
                If Viewer IsNot Nothing AndAlso Viewer.IsLoading Then Return False
                ' Reached only with channels present, no online data blocking this item, and no
                ' viewer that is still loading.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return OsiControl.RangeXcounted
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            OsiControl.SetRangeXcounted(Not OsiControl.RangeXcounted)
            ' Refresh follows the mode change so the control redraws with the new X range.
            OsiControl.Refresh()
        End Sub


#End Region

#End Region

    End Class

End Namespace
