' Shows the details of one USB device in a set of labels. Each of eight labels gets a data binder
' built from the same device object by an overridable factory method. The three-argument
' constructor chains to the single-device one, which chains to the parameterless one that builds
' the designer components. Each layer then replaces the titles and visibility set by the one below
' it. A language change raised by the device's manager refreshes the screen and its USB labels. A
' small picture-box subclass draws a vertical separator line in its foreground color.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Extensions


Namespace Classes
    Partial Public Class UsbInfoScreen
        Inherits TInfoScreen


#Region " Dim "

        ''' <summary>
        ''' WithEvents lets the Handles clause below subscribe when this is assigned. It stays
        ''' Nothing when no device is given, so language changes then cause no refresh.
        ''' </summary>
        Private WithEvents _deviceManager As IDeviceManager

#End Region

#Region " Public New "

        ''' <summary>
        ''' An empty or Nothing title hides the matching label. For example, param1_title = "" hides
        ''' param1 and the id label's 270-degree tick. An empty inf2_title likewise hides inf2 and
        ''' inf1's tick.
        ''' </summary>
        Public Sub New(ByVal usb As IUSB, ByVal param1_title As String, ByVal inf1_title As String, ByVal inf2_title As String)
            ' Runs the single-device constructor first. Its defaults ("USB" titles, inf2 and
            ' param1 hidden) are then overwritten here.
            Me.New(usb)
            Me._labelEx_inf1.Title = inf1_title
            If String.IsNullOrEmpty(inf1_title) Then
                Me._labelEx_inf1.Visible = False
            Else
                Me._labelEx_inf1.Visible = True
            End If

            Me._labelEx_inf2.Title = inf2_title
            If String.IsNullOrEmpty(inf2_title) Then
                Me._labelEx_inf2.Visible = False
                Me._labelEx_inf1.Is270DegreeTickVisible = False
            Else
                Me._labelEx_inf2.Visible = True
                Me._labelEx_inf1.Is270DegreeTickVisible = True
            End If

            Me._labelEx_param1.Title = param1_title
            If String.IsNullOrEmpty(param1_title) Then
                Me._labelEx_param1.Visible = False
                Me._labelEx_id.Is270DegreeTickVisible = False
            Else
                Me._labelEx_param1.Visible = True
                Me._labelEx_id.Is270DegreeTickVisible = True
            End If

            Me.Refresh()
        End Sub

        ''' <summary>
        ''' usb may be Nothing. The binders are still created and receive that Nothing.
        ''' </summary>
        Public Sub New(ByVal usb As IUSB)
            Me.New()

            If usb IsNot Nothing Then
                Me._deviceManager = usb.DeviceManager
            End If

            ' The factory methods are overridable and are called during construction. A subclass
            ' override therefore runs before that subclass's own constructor body.
            Me._labelEx_deviceDesc.DataBinder = createDataBinder_DeviceDesc(usb)
            Me._labelEx_hwProvider.DataBinder = createDataBinder_hwProvider(usb)
            Me._labelEx_id.DataBinder = createDataBinder_id(usb)
            Me._labelEx_inf1.DataBinder = createDataBinder_inf1(usb)
            Me._labelEx_inf2.DataBinder = createDataBinder_inf2(usb)
            Me._labelEx_param1.DataBinder = createDataBinder_param1(usb)
            Me._labelEX_hardware.DataBinder = createDataBinder_HARDWARE(usb)
            Me._labelEx_driver.DataBinder = createDataBinder_DRIVER(usb)

            ' Sets the defaults: inf1 is shown, while inf2 and param1 are hidden along with the
            ' ticks tied to them.
            Me._labelEx_inf1.Title = "USB"
            Me._labelEx_inf1.TitleRequiredSpaceCount = 10
            Me._labelEx_inf1.Visible = True

            Me._labelEx_inf2.Title = "USB"
            Me._labelEx_inf2.TitleRequiredSpaceCount = 10
            Me._labelEx_inf2.Visible = False
            Me._labelEx_inf1.Is270DegreeTickVisible = False

            Me._labelEx_param1.Visible = False
            Me._labelEx_id.Is270DegreeTickVisible = False

            Me.Refresh()
        End Sub

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            ' The separators take the line color of the device description label so both drawings
            ' match.
            Me._pb_space_drv.Color = Me._labelEx_deviceDesc._pen_lines.Color
            Me._pb_space_hw.Color = Me._labelEx_deviceDesc._pen_lines.Color

        End Sub

#End Region

#Region " _deviceManager.language.changed "

        Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
            Me.Refresh()
        End Sub

#End Region


        ''' <summary>
        ''' After the base refresh, walks only the direct child controls. A UsbLabel nested inside
        ''' another container is not refreshed here.
        ''' </summary>
        Public Overrides Sub Refresh()

            MyBase.Refresh()

            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is UsbLabel Then
                    DirectCast(ctrl, UsbLabel).Refresh()
                End If
            Next

        End Sub

        Protected Overridable Function createDataBinder_HARDWARE(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_HARDWARE(usb)
        End Function

        Protected Overridable Function createDataBinder_DRIVER(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_DRIVER(usb)
        End Function

        Protected Overridable Function createDataBinder_DeviceDesc(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_DeviceDesc(usb)
        End Function
        Protected Overridable Function createDataBinder_hwProvider(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_hwProvider(usb)
        End Function
        Protected Overridable Function createDataBinder_id(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_id(usb)
        End Function
        Protected Overridable Function createDataBinder_param1(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_param1(usb)
        End Function
        Protected Overridable Function createDataBinder_inf1(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_inf1(usb)
        End Function
        Protected Overridable Function createDataBinder_inf2(ByVal usb As IUSB) As UsbLabelDataBinder
            Return New UsbLabelDataBinder_inf2(usb)
        End Function

    End Class

    ''' <summary>
    ''' Picture box used as a thin separator. Its line color comes from the Color property.
    ''' </summary>
    Public Class usbInfoScreenSeperator
        Inherits System.Windows.Forms.PictureBox

#Region " Dim "

        Private _pen As Pen

#End Region

#Region " constructor "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

        Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(pe)
            ' The pen is created on the first paint from Color at that moment. Setting Color after
            ' that does not change the drawn line.
            If _pen Is Nothing Then
                ObjectEx.Dispose(_pen)
                _pen = New Pen(Me.Color)
            End If
            ' Draws from (0,0) to (0,Height), a vertical line along the left edge.
            pe.Graphics.DrawLine(_pen, 0, 0, 0, Me.Height)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            ObjectEx.Dispose(_pen)
            _pen = Nothing
        End Sub

        ''' <summary>
        ''' Color is only another name for ForeColor.
        ''' </summary>
        Public Property Color() As System.Drawing.Color
            Get
                Return Me.ForeColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                Me.ForeColor = value
            End Set
        End Property

    End Class


End Namespace
