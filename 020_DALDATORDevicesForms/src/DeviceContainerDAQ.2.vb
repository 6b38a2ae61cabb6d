' A device container that shows one child per selected parameter and refreshes their values
' whenever its device or device collection raises DoEventsRaised. Children are added, updated or
' disposed in response to SelectParametersNumber events from the presentation. The container and
' every control nested inside it accept drops of ParameterData, either one item or an array, which
' select parameters on the source object. The handlers are re-wired each time a control is added,
' and removed when a control is removed or disposed.
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms
<Diagnostics.DebuggerDisplay("{ToString}"), ToolboxItem(False), ToolboxBitmap(GetType(Windows.Forms.Panel))> _
Public Class DeviceContainerDAQ
    Inherits DeviceContainerHost

#Region " new "
    Public Sub New()
        Me.New(Nothing)
    End Sub
    Public Sub New(ByVal py As Py)
        Me.New(py, New Forms.DeviceParameterLabel)
    End Sub
    Public Sub New(ByVal elementtemplate As Interfaces.IDevicePresentationTool)
        Me.New(Nothing, elementtemplate)
    End Sub
    Public Sub New(ByVal py As Py, ByVal elementtemplate As Interfaces.IDevicePresentationTool)
        MyBase.New(py, elementtemplate)
    End Sub

    ''' <summary>
    ''' constructor code logic
    ''' </summary>
    Protected Overrides Sub ctr()
        MyBase.ctr()
        If DeviceParameterElementTemplate Is Nothing Then
            DeviceParameterElementTemplate = New DeviceParameterDisplay
        End If
    End Sub

    ''' <summary>
    ''' While deselection runs, the children are disposed. While selection runs, children are added
    ''' only once progress reaches its maximum; for example, 3 of 10 returns early and 10 of 10 adds
    ''' them. In every other case the children are added at once.
    ''' </summary>
    Protected Overrides Sub _presentation_SourceObjectRaisingEvent_handler(ByVal e As RaiseEventArgs)
        MyBase._presentation_SourceObjectRaisingEvent_handler(e)
        With e
            Select Case .EventName
                Case APN.Enums.EventName.SelectParametersNumber
                    If Presentation.DeselectParametersRunning Then
                        DisposeChildren()
                    ElseIf Presentation.SelectParametersRunning Then
                        Dim fch As SelectedParameterNumberChangedEventArgs = DirectCast(.e, SelectedParameterNumberChangedEventArgs)
                        If fch.SelectParametersRunning AndAlso fch.SelectParametersProgress.ProgressValue <> fch.SelectParametersProgress.ProgressMaximum Then Exit Sub
                        AddChildren()
                    Else
                        AddChildren()
                    End If
            End Select
        End With
    End Sub

#End Region

#Region " Settings "
    ''' <summary>
    ''' In both dock modes the existing children are updated rather than re-added. Grid mode uses
    ''' the base add. Any other mode does nothing.
    ''' </summary>
    Protected Overrides Sub AddChildren()
        Select Case InsertControlMode
            Case Forms.Settings.DeviceContainerHostInsertControlMode.DockVertical, Forms.Settings.DeviceContainerHostInsertControlMode.DockHorizontal
                MyBase.UpdateChildren()
            Case Forms.Settings.DeviceContainerHostInsertControlMode.Grid
                MyBase.AddChildren()
        End Select
    End Sub
    ''' <summary>
    ''' These fields are declared WithEvents so that DoEventsRaised from the presented device or
    ''' device collection triggers DAQ. Assigning a field detaches the handler from the object it
    ''' held before.
    ''' </summary>
    Friend WithEvents __dev As Device
    Friend WithEvents __devs As DeviceCollection
    Public Overrides Property PresentedObject() As Object
        Get
            Return MyBase.PresentedObject
        End Get
        Set(ByVal value As Object)
            ' The event sources are rebound only after the base has stored the new object and a
            ' presentation exists.
            MyBase.PresentedObject = value
            If Presentation Is Nothing Then Return
            __dev = Presentation.PresentedDevice
            __devs = Presentation.PresentedDeviceCollection
        End Set
    End Property

    Private Sub __dev__devs_DoEventsRaised(ByVal sender As Object, ByVal e As SourceObjectEventArgs) Handles __dev.DoEventsRaised, __devs.DoEventsRaised
        DAQ()
    End Sub

    ''' <summary>
    ''' Reads fresh values for each parameter sub-presentation. The loop stops early while discovery
    ''' is pending or a file is loading. The whole method returns if the presentation is missing or
    ''' disposed, or if any parameter lacks a source object, settings or header.
    ''' </summary>
    Friend Sub DAQ()
        If Not CanPresentParameters Then Exit Sub
        Dim sourcePy As Py = Nothing, p As ParameterData = Nothing, m As Settings.DeviceParameterSettings = Nothing
        For Each paramPresentation As DeviceParameterPresentation In Presentations
            If Me.Presentation Is Nothing Then Exit Sub
            If Me.Presentation.IsDisposed Then Exit Sub
            If Me.Presentation.DiscoverPending Then Exit For
            If Me.Presentation.LoadFromFileRunning Then Exit For
            sourcePy = paramPresentation.PresentedSourceObject
            If sourcePy Is Nothing Then Exit Sub
            If paramPresentation Is Nothing Then Exit Sub
            If paramPresentation.ToolSettings Is Nothing Then Exit Sub
            m = paramPresentation.ToolSettings.To.ToDeviceParameterSettings
            If m Is Nothing Then Exit Sub
            If paramPresentation.PresentedParameterHeader Is Nothing Then Exit Sub
            p = paramPresentation.PresentedParameterHeader.ToParameterData
            ' Parameters whose settings have DAQ set are skipped. The others are read by short
            ' name, using the Masked flag.
            If m.DAQ Then Continue For
            sourcePy.ReadParameterProperty(DirectCast(p, ParameterHeader).ShortName, paramPresentation.PresentedParameterProperty, m.Masked)
        Next
    End Sub

    ''' <summary>
    ''' Gestiona las pulsaciones con el boton del mouse al soltarlo sobre lo-que-sea :
    ''' ParameterData Drop
    ''' ParameterDataArray Drop
    ''' </summary> 
    Private Sub DeviceContainerDAQ_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles MyBase.DragEnter
        ' Accepts only a single ParameterData or an array of them, and only as a copy. Anything
        ' else shows the no-drop effect.
        If e.Data.GetDataPresent(GetType(ParameterData)) _
        OrElse e.Data.GetDataPresent(GetType(ParameterData())) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub DeviceContainerDAQ_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles MyBase.DragDrop
        If e.Data.GetDataPresent(GetType(ParameterData)) Then
            ' A parameter that already has a selection number is ignored. Otherwise it is numbered
            ' after the parameters already selected on its source object; for example, with 2
            ' selected it gets 3. An array is passed to the presentation helper instead.
            Dim ph As ParameterHeader = DirectCast(e.Data.GetData(GetType(ParameterData)), ParameterHeader)
            If ph IsNot Nothing Then
                If ph.SelectedNumber <> 0 Then Exit Sub
                ph.SelectedNumber = CType(DirectCast(ph, SourceObjectEventArgs).SourceObject.SelectedParameters, List(Of ParameterHeader)).Count + 1
            End If
        ElseIf e.Data.GetDataPresent(GetType(ParameterData())) Then
            Dim phs() As ParameterData = DirectCast(e.Data.GetData(GetType(ParameterData())), ParameterData())
            Presentation.Helper_SelectParameters(phs)
        End If
    End Sub

    Private Sub DeviceContainerDAQ_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
    Handles MyBase.ControlAdded
        ' Walks this container's whole control tree, not only the control just added, so controls
        ' nested at any depth get drop support.
        ActivateChildsDragDrop(Controls)
    End Sub
    Friend Sub ActivateChildsDragDrop(ByVal collec As Control.ControlCollection)
        For Each c As Control In collec
            c.AllowDrop = True
            AddHandlers(c)
            ActivateChildsDragDrop(c.Controls)
        Next
    End Sub

    Private Sub DeviceContainerDAQ_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
    Handles MyBase.ControlRemoved
        RemoveHandlers(e.Control)
    End Sub

    Private Sub DeviceParameterDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandlers(DirectCast(sender, Control))
    End Sub

    ''' <summary>
    ''' Removing the handlers first stops a control that is wired again on each ControlAdded from
    ''' receiving events more than once. RemoveHandler on a delegate that is not attached does
    ''' nothing.
    ''' </summary>
    Friend Sub AddHandlers(ByVal c As Control)
        RemoveHandlers(c)
        AddHandler c.DragEnter, AddressOf DeviceContainerDAQ_DragEnter
        AddHandler c.DragDrop, AddressOf DeviceContainerDAQ_DragDrop
        AddHandler c.ControlAdded, AddressOf DeviceContainerDAQ_ControlAdded
        AddHandler c.Disposed, AddressOf DeviceParameterDisplay_Disposed
    End Sub
    Friend Sub RemoveHandlers(ByVal c As Control)
        RemoveHandler c.DragEnter, AddressOf DeviceContainerDAQ_DragEnter
        RemoveHandler c.DragDrop, AddressOf DeviceContainerDAQ_DragDrop
        RemoveHandler c.ControlAdded, AddressOf DeviceContainerDAQ_ControlAdded
        RemoveHandler c.Disposed, AddressOf DeviceParameterDisplay_Disposed
    End Sub
#End Region

#Region " Presentation "
    ''' <summary>
    ''' Used by DAQ. These are the DeviceParameterPresentation sub-presentations that the
    ''' presentation helper finds for this container.
    ''' </summary>
    Public Overridable ReadOnly Property Presentations() As DeviceParameterPresentation()
        Get
            Return Presentation.Helper_GetSubPresentations(Of DeviceParameterPresentation)(Me)
        End Get
    End Property
    Public Overrides ReadOnly Property CanPresentParameters() As Boolean
        Get
            If Presentation Is Nothing Then Return False
            If Presentation.PresentedObject Is Nothing Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Prefers the device collection's selected parameters over those of the single source object.
    ''' Returns an empty array when neither exists.
    ''' </summary>
    Public Overrides ReadOnly Property PresentedParameters() As ParameterHeader()
        Get
            If Presentation.PresentedDeviceCollection IsNot Nothing Then
                Return CType(Presentation.PresentedDeviceCollection.SelectedParameters, List(Of ParameterHeader)).ToArray
            ElseIf Presentation.PresentedSourceObject IsNot Nothing Then
                Return CType(Presentation.PresentedSourceObject.SelectedParameters, List(Of ParameterHeader)).ToArray
            Else
                Return New ParameterHeader() {}
            End If
        End Get
    End Property
#End Region

End Class
End Namespace
