' Hosts parameter display controls for a presented device or device collection. Dropped
' ParameterData selects parameters, and a recursive walk gives every nested child the same drag
' handlers; the walk re-runs whenever a control is added anywhere in the tree. When the presented
' device or collection raises DoEventsRaised, DAQ reads each sub-presentation's parameter property
' from its source object. Selected-parameter-number events rebuild the children, or dispose them
' while deselection runs.
Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(False)> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Panel))> _
Public Class DeviceContainerDAQ : Inherits DeviceContainerHost
#Region "DragDrop"
    ''' <summary>
    ''' Copy is offered for a single ParameterData or an array of them; any other payload gets None.
    ''' </summary>
    Private Sub DeviceContainerDAQ_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(GetType(ParameterData)) OrElse e.Data.GetDataPresent(GetType(ParameterData())) Then
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub
    Private Sub DeviceContainerDAQ_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(GetType(ParameterData)) Then
            ' A single item with SelectedNumber 0 is appended after the current selection, so with
            ' 3 selected parameters it gets 4; an item that already has a number is left as is.
            Dim pd As ParameterHeader = CType(e.Data.GetData(GetType(ParameterData)), ParameterHeader)
            If pd IsNot Nothing AndAlso pd.SelectedNumber = 0 Then pd.SelectedNumber = pd.SourceObject.SelectedParameters.Count + 1
        ElseIf e.Data.GetDataPresent(GetType(ParameterData())) Then
            Dim pdasrray() As ParameterData = CType(e.Data.GetData(GetType(ParameterData())), ParameterData())
            Presentation.Helper_SelectParameters(pdasrray)
        End If
    End Sub
    Private Sub DeviceContainerDAQ_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' The walk always starts at this container's own Controls, even when the event came from a
        ' nested child, so the whole tree is hooked again.
        ActivateChildsDragDrop(Controls)
    End Sub
    Friend Sub ActivateChildsDragDrop(ByVal collec As System.Windows.Forms.Control.ControlCollection)
        For Each c As Control In collec
            c.AllowDrop = True
            AddHandlers(c)
            ActivateChildsDragDrop(c.Controls)
        Next

    End Sub
    Private Sub DeviceContainerDAQ_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        ' Only the removed control itself is unhooked here; a hooked control is also unhooked when
        ' it is disposed.
        RemoveHandlers(e.Control)
    End Sub
    Private Sub DeviceParameterDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandlers(sender)
    End Sub
    Friend Sub AddHandlers(ByVal c As Control)
        ' Removing first stops repeated walks from stacking duplicate handlers on the same
        ' control.
        RemoveHandlers(c)

        AddHandler c.DragEnter, AddressOf DeviceContainerDAQ_DragEnter
        AddHandler c.DragDrop, AddressOf DeviceContainerDAQ_DragDrop
        AddHandler c.ControlAdded, AddressOf DeviceContainerDAQ_ControlAdded
        AddHandler c.Disposed, AddressOf DeviceParameterDisplay_Disposed

    End Sub
    Friend Sub RemoveHandlers(ByVal c As System.Windows.Forms.Control)

        RemoveHandler c.DragEnter, AddressOf DeviceContainerDAQ_DragEnter
        RemoveHandler c.DragDrop, AddressOf DeviceContainerDAQ_DragDrop
        RemoveHandler c.ControlAdded, AddressOf DeviceContainerDAQ_ControlAdded
        RemoveHandler c.Disposed, AddressOf DeviceParameterDisplay_Disposed

    End Sub
#End Region

    ''' <summary>
    ''' WithEvents fields let DoEventsRaised from the presented device or collection trigger DAQ;
    ''' the PresentedObject setter points them at new instances.
    ''' </summary>
    Friend WithEvents __dev As Device
    Friend WithEvents __devs As DeviceCollection
    Public Overrides Property PresentedObject() As Object
        Get
            Return MyBase.PresentedObject
        End Get
        Set(ByVal value As Object)
            ' The base setter runs first, so Presentation already reflects the new object;
            ' reassigning a WithEvents field detaches its handlers from the old instance.
            MyBase.PresentedObject = value
            If Presentation IsNot Nothing Then
                __dev = Presentation.PresentedDevice
                __devs = Presentation.PresentedDeviceCollection
            End If
        End Set
    End Property

    Private Sub __dev__devs_DoEventsRaised(ByVal sender As Object, ByVal e As SourceObjectEventArgs) Handles __dev.DoEventsRaised, __devs.DoEventsRaised
        DAQ()
    End Sub

    Protected Overrides Sub AddChildren()

        ' Dock modes refresh through UpdateChildren and Grid rebuilds through AddChildren;
        ' AtActiveControl equals DockVertical, so every named mode is handled.
        Select Case InsertControlMode

            Case DALDATOR.Devices.Forms.Settings.DeviceContainerHostInsertControlMode.DockVertical, DALDATOR.Devices.Forms.Settings.DeviceContainerHostInsertControlMode.DockHorizontal
                MyBase.UpdateChildren()

            Case DALDATOR.Devices.Forms.Settings.DeviceContainerHostInsertControlMode.Grid
                MyBase.AddChildren()

        End Select

    End Sub

    ''' <summary>
    ''' Reads each sub-presentation's parameter property from its source object unless that
    ''' parameter's settings have DAQ set, and passes the Masked setting along. The first
    ''' presentation with a missing source object, settings or header, or a presentation that is
    ''' disposed, discovering or loading, ends the whole pass instead of skipping one item.
    ''' </summary>
    Friend Sub DAQ()

        If CanPresentParameters Then
            Dim psrcobj As DALDATOR.Devices.Py = Nothing
            Dim ppar As ParameterData = Nothing
            Dim psettd As Settings.DeviceParameterSettings = Nothing

            For Each ppt As DeviceParameterPresentation In Presentations
                If Presentation Is Nothing OrElse Presentation.IsDisposed OrElse Presentation.DiscoverPending OrElse Presentation.LoadFromFileRunning Then Exit For
                psrcobj = ppt.PresentedSourceObject
                If psrcobj Is Nothing OrElse ppt Is Nothing OrElse ppt.ToolSettings Is Nothing Then Exit For
                psettd = ppt.ToolSettings.To().ToDeviceParameterSettings
                If psettd Is Nothing OrElse ppt.PresentedParameterHeader Is Nothing Then Exit For
                ppar = ppt.PresentedParameterHeader.ToParameterData
                If Not psettd.DAQ Then psrcobj.ReadParameterProperty(ppar.ShortName, ppt.PresentedParameterProperty, psettd.Masked)
            Next

        End If

    End Sub

#Region "Constructors"
    Public Sub New()
        ' The parameterless and py-only constructors fall back to a DeviceParameterLabel template.
        Me.New(CType(Nothing, Py))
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

    Protected Overrides Sub ctr()
        MyBase.ctr()
        ' A template that is still Nothing after base setup is replaced by a
        ' DeviceParameterDisplay.
        If DeviceParameterElementTemplate Is Nothing Then DeviceParameterElementTemplate = New DeviceParameterDisplay
    End Sub
#End Region

    Protected Overrides Sub _presentation_SourceObjectRaisingEvent_handler(ByVal e As RaiseEventArgs)
        MyBase._presentation_SourceObjectRaisingEvent_handler(e)
        ' On SelectedParameterNumberChanged, deselection disposes the children. During a selection
        ' batch the rebuild waits until progress reaches its maximum: with a maximum of 5, the
        ' events at 1 to 4 are skipped and only 5 rebuilds. Other events need no work here.
        Select Case e.EventName
            Case Enums.EventName.SelectedParameterNumberChanged
                If Presentation.DeselectParametersRunning Then
                    DisposeChildren()
                    Exit Sub
                ElseIf Presentation.SelectParametersRunning Then
                    With CType(e.e, SelectedParameterNumberChangedEventArgs).SourceObject
                        If .SelectParametersRunning AndAlso _
                           .SelectParametersProgress.ProgressValue <> _
                           .SelectParametersProgress.ProgressMaximum _
                        Then Exit Sub
                    End With
                End If
                AddChildren()
            Case Else
                'ignore 
        End Select
    End Sub

    Public ReadOnly Overridable Property Presentations() As DeviceParameterPresentation()
        Get
            ' Built anew on every read from the presentation's sub-presentations of this
            ' container.
            Return Presentation.Helper_GetSubPresentations(Of DeviceParameterPresentation)(Me)
        End Get
    End Property

    Public Overrides ReadOnly Property CanPresentParameters() As Boolean
        Get
            ' True only when both the presentation and its presented object exist.
            If Presentation Is Nothing Then
                Return False
            ElseIf Presentation.PresentedObject Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property PresentedParameters() As ParameterHeader()
        Get
            ' The selection of a presented collection wins over that of a single source object;
            ' with neither, an empty array is returned.
            If Presentation.PresentedDeviceCollection IsNot Nothing Then
                Return Presentation.PresentedDeviceCollection.SelectedParameters.ToArray
            ElseIf Presentation.PresentedSourceObject IsNot Nothing Then
                Return Presentation.PresentedSourceObject.SelectedParameters.ToArray
            Else
                Return New ParameterHeader() {}
            End If
        End Get
    End Property

End Class
End Namespace
