' A control with two buttons above a panel that hosts the info screen of the current IT object.
' Assigning T moves that object's info screen into the panel and rewires the device manager. That
' device manager's Refreshed and LanguageChanged events then update button visibility and
' captions. Assigning T also rebuilds the find-solution menu item that the right button triggers.
' The left button switches the device manager into driver-installer mode. Errors go to the device
' manager's ShowException when one is reachable, and to a plain message box otherwise.
#Region " Imports "
Imports System.Windows.Forms

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
#End Region '{Import}

Namespace Classes
Partial Class DeviceManagerWindowWithBtns
    Inherits UserControl

    ''' <summary>
    ''' Overridable so subclasses can decide this; here the left button is always visible.
    ''' </summary>
    Public Overridable ReadOnly Property ButtonLeftVisible() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overridable ReadOnly Property ButtonRightVisible() As Boolean
        Get
            ' The right button is visible only when a find-solution item exists, which requires T
            ' to be assigned, and its function is enabled.
            Return Me._menuItem_findSolution Is Nothing = False AndAlso Me._menuItem_findSolution.FunctionEnabled
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Me.Name = TypeName(Me)
        Me._buttonRight.Image = Common.DeviceManager.Images.DeviceManger.Image_search_16
        Me._buttonRight.TextImageRelation = TextImageRelation.ImageBeforeText

        Me._buttonLeft.Image = Common.DeviceManager.Images.DeviceManger.Image_setup_16
        Me._buttonLeft.TextImageRelation = TextImageRelation.ImageBeforeText

        ' At construction T is Nothing, so the right button starts hidden and the captions use
        ' their English defaults.
        Me.setStateButtons()
        Me.setStateLangauge()
    End Sub
#Region " Me "
    Protected Overridable Sub OnButtonLeftClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _buttonLeft.Click
        Try
            Me.T.DeviceManager.innerOpMode__4DeviceManager() = DALDATOR.Core.Enums.DeviceManagerOpMode.drvInstaller

        Catch ex As Exception
            ' Without T there is no device manager to report to, so a plain message box is used.
            If Me.T Is Nothing Then
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Else
                Me.T.DeviceManager.ShowException(ex)
            End If
        End Try
    End Sub
    Protected Overridable Sub OnButtonRightClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _buttonRight.Click
        Try
            ' The button reuses the menu item's click handling: the item's state is forced first,
            ' then PerformClick raises its Click.
            Me._menuItem_findSolution.ForceSetState()

            'fix for safe clic
            Me._menuItem_findSolution.PerformClick()
        Catch ex As Exception
            If Me._menuItem_findSolution.DeviceManager Is Nothing Then
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Else
                Me._menuItem_findSolution.DeviceManager.ShowException(ex)
            End If
        End Try

    End Sub

#End Region '{Me}

    ''' <summary>
    ''' Built for the current T in the T setter, and disposed and replaced whenever T changes.
    ''' </summary>
    Private _menuItem_findSolution As ToolMenuItemDeviceManager__FindSolution

    Private WithEvents _T As IT

    ''' <summary>
    ''' Kept equal to T.DeviceManager by the T setter, so the Refreshed and LanguageChanged handlers
    ''' always follow the current T.
    ''' </summary>
    Private WithEvents _deviceManager As IDeviceManager
    Private Sub _deviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed
        Me.setStateButtons()
    End Sub

    Public Property T() As IT
        Get
            Return Me._T
        End Get
        Set(ByVal value As IT)
            ' Assigning the same instance again does nothing. Otherwise the old info screen is
            ' detached and undocked before the new one is docked to fill the panel.
            If Not Me._T Is value Then
                If Not Me._T Is Nothing AndAlso Not Me._T.InfoScreen Is Nothing Then
                    Me._T.InfoScreen.Parent = Nothing
                    Me._T.InfoScreen.Dock = DockStyle.None
                End If

                Me._T = value

                If value Is Nothing Then
                    Me._deviceManager = Nothing
                Else
                    Me._deviceManager = value.DeviceManager
                End If

                If Not Me._T Is Nothing AndAlso Not Me._T.InfoScreen Is Nothing Then
                    Me._T.InfoScreen.Dock = DockStyle.Fill
                    Me._T.InfoScreen.Parent = Me._panel_window
                End If


                ' The item built around the old T is disposed; a new one is created only when the
                ' new T is not Nothing.
                If Not Me._menuItem_findSolution Is Nothing Then
                    Me._menuItem_findSolution.Dispose()
                    Me._menuItem_findSolution = Nothing
                End If

                If Not Me._T Is Nothing Then
                    Me._menuItem_findSolution = New ToolMenuItemDeviceManager__FindSolution(Me._T)
                End If

                ' Refreshed after the menu item is rebuilt, so visibility and captions reflect the
                ' new T.
                Me.setStateButtons()
                Me.setStateLangauge()
            End If
        End Set
    End Property
#Region " set "
    Protected Overridable Sub setStateButtons()
        ' This can be reached from the Refreshed event on another thread; in that case it calls
        ' itself again on the control's UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New Threading.ThreadStart(AddressOf Me.setStateButtons))
        Else
            Try

                Me._buttonLeft.Visible = Me.ButtonLeftVisible
                Me._buttonRight.Visible = Me.ButtonRightVisible

            Catch ex As Exception
                If Me._T Is Nothing Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                Else
                    Me._T.DeviceManager.ShowException(ex)
                End If
            End Try
        End If
    End Sub

#End Region '{set}
#Region " style "
    Private Sub _buttonRight_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _buttonLeft.Paint, _buttonRight.Paint
        Dim rect As New Rectangle()
        rect.Location = New Point(1, 1)
        ' The border is inset by one pixel and shrunk by three, so it stays inside the button. A
        ' 100x30 button gets a rectangle at (1,1) that is 97x27.
        rect.Width = sender.Width - 3
        rect.Height = sender.Height - 3
        e.Graphics.DrawRectangle(Pens.Gray, rect)
    End Sub
    Private Sub Me_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me._buttonLeft.Dock = DockStyle.Left
        Me._buttonRight.Dock = DockStyle.Right

        Dim space As Integer = 3
        ' The division gives a Double, which is rounded when stored in the Integer. Width 203
        ' gives 100 per button and leaves a 3-pixel gap; width 104 gives 50.5, which rounds to 50.
        ' The height of 0 does not matter, because Left and Right docking stretch the buttons to
        ' full height.
        Dim w As Integer = (Me.Width - space) / 2
        Me._buttonLeft.Size = New Size(w, 0)
        Me._buttonRight.Size = New Size(w, 0)
    End Sub

#End Region '{style}
#Region " language "

    Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
        Me.setStateLangauge()
    End Sub
    ''' <summary>
    ''' Called at construction, on each T change and on LanguageChanged. The English defaults are
    ''' replaced only when a language is available.
    ''' </summary>
    Private Sub setStateLangauge()
        Dim cap_handwavImpl As String = "Driver Installer Wizard"
        Dim cap_troublehoot As String = "Troubleshoot"

        If Not Me._deviceManager Is Nothing AndAlso Not Me._deviceManager.Language Is Nothing Then

            cap_handwavImpl = Me._deviceManager.Language.Get(TranslateDeviceManager.drvInstaller_ToolTipText, cap_handwavImpl)
            cap_troublehoot = Me._deviceManager.Language.Get(TranslateDeviceManager.menu_FindSolution, cap_troublehoot)

        End If

        Me._buttonLeft.Text = cap_handwavImpl
        Me._buttonRight.Text = cap_troublehoot
    End Sub

#End Region '{language}

End Class
End Namespace
