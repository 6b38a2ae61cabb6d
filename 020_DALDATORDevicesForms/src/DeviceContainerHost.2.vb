' Hosts one child control per parameter header of the presented object, either docked straight
' into this panel (stacked from the top, or from the right) or placed cell by cell in a nested
' TableLayoutPanelEx grid whose occupancy is tracked in _matrix. Events from the
' DevicePresentation drive the layout: source object events and tool setting changes call
' AddChildren, UpdateChildren, RemoveChildren or DisposeChildren, each of which first moves itself
' onto the UI thread. The shared flag __keeplive decides whether removed children are only
' detached, staying in __childs so AddChildren can reuse them, or disposed outright. The
' constructor must create the presentation before ctr runs, and ctr must create the grid panel
' before RemoveChildren touches it.
Imports System.Threading
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Framework
Imports System.Collections.Generic
Imports DALDATOR.Framework.Classes
Imports DALDATOR.Framework.Extensions
Imports DALDATOR.Devices

Namespace DALDATOR.Devices.Forms
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
  <[ToolboxItem](False)> <[ToolboxBitmap](GetType(Panel))> _
  Partial Public MustInherit Class DeviceContainerHost
    Inherits Panel
    Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of DALDATOR.Devices.Forms.Settings.DeviceParameterContainerSettings)
#Region "IDevicePresentationTool"
    ''' <summary>
    ''' Returns the host itself; a deriving class can hand back a different control to stand for the
    ''' tool.
    ''' </summary>
    Protected Overridable ReadOnly Property [ToControl]() As Control
      Get
        Return Me
      End Get
    End Property

    ''' <summary>
    ''' The reported flag is whatever the presentation's Item returns for the control's own
    ''' DesignMode, so a missing presentation cannot be read here.
    ''' </summary>
    Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
      Get
        Return Presentation.Item(MyBase.DesignMode)
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return String.Format("{0}", DirectCast(Name, Object))
    End Function
#Region "Enhanced IDeviceToolSettings"
    ''' <summary>
    ''' Returns the typed Settings, so it is Nothing whenever Settings is.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings Implements Interfaces.IDevicePresentationTool.DiscoverSettings
      Get
        Return Settings
      End Get
    End Property

    ''' <summary>
    ''' The getter yields Nothing when there is no presentation or its ToolSettings are not
    ''' DeviceParameterContainerSettings. InsertControlMode and CreateDeviceParameterElement read
    ''' Settings without a check, so they need real container settings.
    ''' </summary>
    Public Overridable Property Settings() As DeviceParameterContainerSettings Implements IDevicePresentationToolSettings(Of DALDATOR.Devices.Forms.Settings.DeviceParameterContainerSettings).Settings
      Get

        If Presentation Is Nothing Then Return Nothing
        If Not TypeOf Presentation.ToolSettings Is DeviceParameterContainerSettings Then Return Nothing

        Return DirectCast(Presentation.ToolSettings, DeviceParameterContainerSettings)
      End Get
      Set(ByVal value As DeviceParameterContainerSettings)
        ' Assigning the same reference, or assigning with no presentation, raises nothing.
        If Presentation Is Nothing OrElse Presentation.ToolSettings Is value Then Exit Property
        Presentation.ToolSettings = value
        RaisePresentationSettingsChanged()
      End Set
    End Property

#End Region


    ''' <summary>
    ''' _presentation is bound with Handles clauses, so replacing it moves every handler in this
    ''' class to the new instance. A non-Nothing value is marked as a container tool and raises its
    ''' own change; the host's PresentationChanged fires even when the value is Nothing.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
      Get
        Return _presentation
      End Get
      Set(ByVal value As DevicePresentation)
        If _presentation Is value Then Exit Property
        _presentation = value

        If Not _presentation Is Nothing Then
          Presentation.IsContainerTool = True
          Presentation.RaisePresentationChanged()
        End If
        RaisePresentationChanged()
      End Set
    End Property

    ''' <summary>
    ''' Delegates fully to the presentation; without one the getter returns Nothing and the setter
    ''' does nothing.
    ''' </summary>
    Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
      Get
        If Not Presentation Is Nothing Then Return Presentation.PresentedObject

        Return Nothing
      End Get
      Set(ByVal value As Object)
        If Presentation Is Nothing OrElse Presentation.PresentedObject Is value Then Exit Property
        Presentation.PresentedObject = value
        RaisePresentedObjectChanged()
      End Set
    End Property

    ''' <summary>
    ''' Shadows the base Visible only to satisfy the interface, and hides it from the designer and
    ''' from serialization.
    ''' </summary>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible() As Boolean Implements Interfaces.IDevicePresentationTool.Visible
      Get
        Return MyBase.Visible
      End Get
      Set(ByVal value As Boolean)
        MyBase.Visible = value
      End Set
    End Property

    ''' <summary>
    ''' Re-raises the presentation's event with the host as sender so listeners see the tool, not
    ''' the presentation.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
      RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Interfaces.IDevicePresentationTool, ByVal e As RaiseEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Public Overridable Sub RaisePresentationChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentationChanged
      RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged(ByVal sender As Interfaces.IDevicePresentationTool, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationChanged

    Public Overridable Sub RaisePresentedObjectChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentedObjectChanged
      RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(ByVal sender As Interfaces.IDevicePresentationTool, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

    Public Event PresentationSettingChanged(ByVal sender As Interfaces.IDevicePresentationTool, ByVal e As DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged
    ''' <summary>
    ''' ToolSettingChanged is handled a second time by _presentation_ToolSettingChanged_2, so both
    ''' handlers run on each change.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
      RaisePresentationSettingChanged(e)
    End Sub

    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.RaisePresentationSettingChanged
      RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingsChanged(ByVal sender As Interfaces.IDevicePresentationTool, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

    Public Overridable Sub RaisePresentationSettingsChanged() Implements IDevicePresentationTool.RaisePresentationSettingsChanged
      RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
#End Region
#Region "ctr . dispose"
    ''' <summary>
    ''' The parameterless, single-argument constructors all chain into the two-argument one; the
    ''' DirectCast of Nothing picks the right overload.
    ''' </summary>
    Public Sub New()
      Me.new(DirectCast(Nothing, Py), DirectCast(Nothing, Interfaces.IDevicePresentationTool))
    End Sub
    Public Sub New(ByVal py As Py)
      Me.new(py, DirectCast(Nothing, Interfaces.IDevicePresentationTool))
    End Sub
    Public Sub New(ByVal elementtemplate As Interfaces.IDevicePresentationTool)
      Me.new(DirectCast(Nothing, Py), elementtemplate)
    End Sub
    Public Sub New(ByVal py As Py, ByVal elementtemplate As Interfaces.IDevicePresentationTool)
      ' CreatePresentation is overridable and runs here, inside the base constructor, before a
      ' deriving class's field initializers and constructor body. It has to come before ctr, which
      ' writes Presentation.IsContainerTool.
      Presentation = CreatePresentation(py)
      DeviceParameterElementTemplate = elementtemplate

      ctr()
    End Sub
    Protected Overridable Function CreatePresentation(ByVal py As Py) As DevicePresentation
      ' A fresh DeviceParameterContainerSettings is supplied, so Settings is non-Nothing by
      ' default.
      Return New DevicePresentation(Me, py, New Settings.DeviceParameterContainerSettings)
    End Function
    Protected Overridable Sub ctr()
      ' Must run first: RemoveChildren below reads TableLayoutPanel1.Controls.
      ctr_insert()

      BackColor = Color.LightGray
      AutoScroll = True
      DoubleBuffered = True

      RemoveChildren()

      Presentation.IsContainerTool = True
    End Sub

    ''' <summary>
    ''' The base call disposes children still attached to the host. The grid panel is then disposed
    ''' even when it was detached, and so are the elements kept in __childs, which may have been
    ''' detached too.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)
      If disposing Then
        dispose_grid()
        dispose_live()
      End If
    End Sub
#End Region
#Region "devices insert"
    ''' <summary>
    ''' True means removal only detaches children, leaving them in __childs for reuse;
    ''' DisposeChildren turns it off for one pass.
    ''' </summary>
    Private __keeplive As Boolean = True
    Public Overridable Property InsertControlMode() As Settings.DeviceContainerHostInsertControlMode
      Get
        ' Stored in the settings rather than in a field, so it follows a replacement of Settings.
        Return Settings.InsertControlMode
      End Get
      Set(ByVal value As Settings.DeviceContainerHostInsertControlMode)
        Settings.InsertControlMode = value
      End Set
    End Property

    ''' <summary>
    ''' VB treats the sizes as upper bounds, so this first array has one spare slot per dimension;
    ''' all loops only visit indices 0 to count-1.
    ''' </summary>
    Private _matrix(_matriy_row, _matriy_column) As Control
    ''' <summary>
    ''' Equal counts are a no-op. Otherwise the children are removed, the matrix is resized exactly
    ''' (2 rows, 3 columns gives indices 0..1 by 0..2, 6 cells) and the children are inserted again.
    ''' </summary>
    Public Overridable Sub InsertControlModeMatrixRowColumnCount(ByVal row_count As UInteger, ByVal clm_count As UInteger)
      If _matriy_row = row_count AndAlso _matriy_column = clm_count Then Exit Sub

      RemoveChildren()

      _matriy_row = row_count
      _matriy_column = clm_count
      ReDim _matrix(row_count - 1, clm_count - 1)

      AddChildren()
    End Sub

    Friend Sub ctr_insert()
      TableLayoutPanel1 = New TableLayoutPanelEx
    End Sub
    Friend Sub dispose_grid()
      ' Drops the cell references, disposes the grid panel together with whatever it still
      ' contains, then forgets both references.
      If Not _matrix Is Nothing Then ClearMatrix()
      If Not TableLayoutPanel1 Is Nothing Then TableLayoutPanel1.Dispose()

      _matrix = Nothing
      TableLayoutPanel1 = Nothing
    End Sub

    Public Overridable Sub DisposeChildren()
      ' Control work must run on the UI thread, so a call from another thread re-enters through
      ' Invoke and returns.
      If InvokeRequired Then
        Invoke(New ThreadStart(AddressOf DisposeChildren))
        Exit Sub
      End If

      ' The previous value is saved and restored rather than set back to True, so a call made
      ' while it is already False leaves it False.
      Dim live As Boolean = __keeplive
      __keeplive = False
      RemoveChildren()
      __keeplive = live
    End Sub

    ''' <summary>
    ''' Takes away the first child per call and recurses while the count keeps shrinking. Disposing
    ''' a WinForms control also detaches it, so both branches shrink the collection; recursion depth
    ''' equals the number of children.
    ''' </summary>
    Friend Sub RemoveChildren(ByVal collec As Control.ControlCollection)
      If collec.Count = 0 Then Exit Sub

      Dim c As Integer = collec.Count
      If __keeplive Then
        collec.RemoveAt(0)
      Else
        __childs.Remove(collec.Item(0))
        collec.Item(0).Dispose()
      End If

      If collec.Count <> c Then
        RemoveChildren(collec)
      End If
    End Sub
    Protected Overridable Sub RemoveChildren()
      If InvokeRequired Then
        Invoke(New ThreadStart(AddressOf RemoveChildren))
        Exit Sub
      End If

      ' The grid panel and the menu stay in the host's own collection; every other child of the
      ' host is removed here, and the grid's contents are removed below.
      If Me.Controls.Count > 0 Then
        ' Walks backwards so removing an item never shifts the indices still to visit.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
          Dim ch As Control = Me.Controls.Item(i)
          If ch Is TableLayoutPanel1 OrElse ch Is _menu Then Continue For
          If __keeplive Then
            Me.Controls.Remove(ch)
          Else
            __childs.Remove(ch)
            ch.Dispose()
          End If
        Next
      End If

      ' The grid is reset only when it holds children: contents removed, cells cleared, rows,
      ' columns and styles emptied, and the panel detached so ShowTableLayoutPanel attaches it
      ' again later.
      If TableLayoutPanel1.Controls.Count > 0 Then
        HideTableLayoutPanel()
        RemoveChildren(TableLayoutPanel1.Controls)
        ClearMatrix()
        TableLayoutPanel1.RowCount = 0
        TableLayoutPanel1.RowStyles.Clear()
        TableLayoutPanel1.ColumnCount = 0
        TableLayoutPanel1.ColumnStyles.Clear()
        TableLayoutPanel1.Parent = Nothing
      End If
    End Sub

    Friend Sub ClearMatrix()
      ' Clears cell references only; the controls themselves are left alone.
      For x As Integer = 1 To _matriy_row
        For y As Integer = 1 To _matriy_column
          _matrix(x - 1, y - 1) = Nothing
        Next
      Next
    End Sub

    ''' <summary>
    ''' Detaches c from the collection for the current mode without disposing it.
    ''' </summary>
    Friend Sub RemoveOldElement(ByVal c As Control)
      Select Case InsertControlMode
        Case DeviceContainerHostInsertControlMode.DockVertical, DeviceContainerHostInsertControlMode.DockHorizontal
          Controls.Remove(c)

        Case DeviceContainerHostInsertControlMode.Grid
          TableLayoutPanel1.Controls.Remove(c)

      End Select
    End Sub

    ''' <summary>
    ''' Places c according to the mode, records it in __childs and gives it a name derived from its
    ''' position.
    ''' </summary>
    Protected Overridable Sub InsertNewElement(ByVal c As Control)
      Dim index As Integer = 0

      Select Case InsertControlMode
        Case DeviceContainerHostInsertControlMode.DockVertical, DeviceContainerHostInsertControlMode.DockHorizontal
          Select Case InsertControlMode
            Case DeviceContainerHostInsertControlMode.DockHorizontal
              c.Dock = DockStyle.Right
            Case DeviceContainerHostInsertControlMode.DockVertical
              c.Dock = DockStyle.Top
          End Select

          Controls.Add(c)
          ' Moving the newest child to z-order index 0 makes WinForms dock it last, so vertical
          ' items appear top to bottom in insertion order and horizontal items right to left.
          Controls.SetChildIndex(c, 0)
          ' Count includes the grid panel or menu if they are attached, and only serves to number
          ' the name.
          index = Controls.Count - 1

        Case DeviceContainerHostInsertControlMode.Grid
          Dim cell As Control
          ' Scans column by column, rows inside each column, and takes the first empty cell: with
          ' 2 rows and 2 columns the order is (0,0), (1,0), (0,1), (1,1).
          For y As Integer = 1 To _matriy_column
            For x As Integer = 1 To _matriy_row
              cell = _matrix(x - 1, y - 1)
              If cell Is Nothing Then
                _matrix(x - 1, y - 1) = c

                ' Mod binds tighter than +, so with 2 rows and 5 parameters this is 2 Mod 5 + 1 =
                ' 3 and the new column gets Width / 3 percent.
                Dim row_count As Integer = _matriy_row Mod _add_childern_count + 1
                Dim div_rest As Integer = _matriy_row Mod _add_childern_count

                ' A column style is added only when the scan reaches a new column, and a row style
                ' only when the row count grows, so styles stay in step with the counts reset by
                ' RemoveChildren.
                If TableLayoutPanel1.ColumnCount <> y Then
                  TableLayoutPanel1.ColumnCount = y
                  TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, TableLayoutPanel1.Width / row_count))
                End If

                If TableLayoutPanel1.RowCount < x Then
                  TableLayoutPanel1.RowCount = x
                  TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, TableLayoutPanel1.Height / 2.0))
                End If

                c.Dock = DockStyle.Fill

                TableLayoutPanel1.Controls.Add(c, y - 1, x - 1)

                index = TableLayoutPanel1.Controls.IndexOf(c)

                GoTo C_INSERTED_IN_GRID
              End If
            Next
          Next

      End Select
' If every cell is already taken, the scan ends without adding c, and it is still tracked and
' named with index 0.
C_INSERTED_IN_GRID:

      If Not __childs.Contains(c) Then __childs.Add(c)
      ' Replaces any name the caller set: host "Host1", type DeviceParameterLabel, index 2 gives
      ' "Host1__DeviceParameterLabel03"; Tag mirrors the name.
      c.Name = String.Format(String.Format("{0}__{1}{2}", Name, c.GetType.Name, (index + 1).ToString("00")))
      c.Font = c.Font
      c.Tag = c.Name
    End Sub

    ''' <summary>
    ''' Acts only in Grid mode and only when the panel is detached, so repeated calls attach it
    ''' once.
    ''' </summary>
    Friend Sub ShowTableLayoutPanel()
      Select Case InsertControlMode
        Case DeviceContainerHostInsertControlMode.Grid
          If Not TableLayoutPanel1.Parent Is Nothing Then Exit Sub
          TableLayoutPanel1.Dock = DockStyle.Fill
          TableLayoutPanel1.Parent = Me
          TableLayoutPanel1.Visible = True
      End Select
    End Sub
    Friend Sub HideTableLayoutPanel()
      Select Case InsertControlMode
        Case DeviceContainerHostInsertControlMode.Grid
          TableLayoutPanel1.Parent = Nothing
      End Select
    End Sub

    ''' <summary>
    ''' Double-buffered, user-painted grid that redraws fully on resize.
    ''' </summary>
    Public Class TableLayoutPanelEx
      Inherits TableLayoutPanel
      Public Sub New()
        DoubleBuffered = True
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ResizeRedraw = True
      End Sub

    End Class
#End Region
#Region "live"
    ''' <summary>
    ''' Every inserted element goes in here, so detached elements can still be found and disposed.
    ''' </summary>
    Friend __childs As New List(Of Control) 'for remove children
    Friend Sub dispose_live()
      ' After disposal the list is set to Nothing, so a second call returns at once.
      If __childs Is Nothing Then Exit Sub
      Dim c As Control
      For Each c In __childs
        c.Dispose()
      Next
      __childs = Nothing
    End Sub
#End Region
#Region "Presentation Handles"
    Private Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
      ' Re-enters on the UI thread, passing e as the single argument.
      If InvokeRequired Then
        Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), New Object() {e})
      Else

        Select Case e.EventName
          ' Clearing parameters, DisposeCompleted, ReadEnd and CleanSessionTemporary all dispose
          ' the children instead of detaching them.
          Case Enums.EventName.ClearParameters
            DisposeChildren()
          Case Enums.EventName.FileSaveBegin
            Dim cc As FileSaveBeginEventArgs = DirectCast(e.e, FileSaveBeginEventArgs)
            ' Kept for the FileStreamSave event that follows, which decides from it whether to
            ' dispose the children.
            _filesavereason = cc.Reason
          Case Enums.EventName.FileStreamSave
            ' Only children that are presentation tools receive the stream; in dock mode the grid
            ' panel and menu are skipped by the type test.
            For Each c As Control In ControlsEx
              If TypeOf c Is IDevicePresentationTool Then
                DirectCast(c, IDevicePresentationTool).Presentation.SaveBeginToStream(e.e)
              End If
            Next
            If _filesavereason = FileSaveReason.Class Then
              DisposeChildren()
            End If
          Case Enums.EventName.PresentedObjectChanged
            ' A cleared object detaches the children; a new one rebuilds them through AddChildren.
            If PresentedObject Is Nothing Then
              RemoveChildren()
            Else
              AddChildren()
            End If
          Case Enums.EventName.DisposeCompleted
            DisposeChildren()
          Case Enums.EventName.ReadEnd, Enums.EventName.CleanSessionTemporary
            DisposeChildren()
          ' These events are accepted with no host action; they still reach the hook below.
          Case Enums.EventName.DirectoryNotFound, Enums.EventName.DisposingItems, Enums.EventName.FileNotFound, Enums.EventName.FileReading, Enums.EventName.ReadItemEnd, Enums.EventName.ReadItemStart, Enums.EventName.ReadStart, Enums.EventName.ReadWriteError, Enums.EventName.SaveItemStart, Enums.EventName.ViewEnd, Enums.EventName.ViewErrorInitial, Enums.EventName.ViewLoad, Enums.EventName.ViewStart, Enums.EventName.ViewWaitForThread
          Case Else
            Dim ee As Enums.EventName = e.EventName

        End Select

        ' The hook runs after the built-in handling for every event, on the UI thread.
        _presentation_SourceObjectRaisingEvent_handler(e)

      End If

    End Sub
    ''' <summary>
    ''' Empty on purpose so deriving classes can react to presentation events without replacing the
    ''' dispatcher.
    ''' </summary>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent_handler(ByVal e As RaiseEventArgs)
    End Sub

    Private Sub _presentation_ToolSettingChanged_2(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
      ' Only a change of show option or insert mode forces a rebuild. The old children are
      ' disposed first, so UpdateChildren creates fresh ones of the new kind and layout.
      Select Case e.SettingName
        Case SettingName.ParamContainerShowOption, SettingName.InsertControlMode
          DisposeChildren()
          UpdateChildren()
      End Select
    End Sub
#End Region

    ''' <summary>
    ''' Returns the collection that holds the parameter elements for the current mode; any other
    ''' mode throws.
    ''' </summary>
    Public Overridable ReadOnly Property ControlsEx() As Control.ControlCollection
      Get
        Select Case InsertControlMode
          Case DeviceContainerHostInsertControlMode.DockVertical, DeviceContainerHostInsertControlMode.DockHorizontal
            Return Controls
          Case DeviceContainerHostInsertControlMode.Grid
            Return TableLayoutPanel1.Controls
          Case Else
            Throw New NotImplementedException
        End Select
      End Get
    End Property

    Protected Overridable Sub UpdateChildren()
      ' Exits unless CanPresentParameters is True and PresentedParameters is set.
      If Not CanPresentParameters Then Exit Sub
      If PresentedParameters Is Nothing Then Exit Sub

      Dim c As Control
      Dim ctrs As Integer

      'remove old children
      Do
        c = FindPahdByControls(PresentedParameters)
        If c Is Nothing Then Exit Do

        RemoveOldElement(c)
      Loop

      _add_childern_count = PresentedParameters.Length
      ctrs = 0
      ' Reuses a child already showing the header and refreshes it; otherwise a new element is
      ' created and inserted, so children follow the header order.
      For Each pahd As ParameterHeader In PresentedParameters
        c = FindControlByPahd(pahd)

        If c Is Nothing Then
          c = CreateDeviceParameterElement(pahd)
          c.Name = String.Format("{0}_{1}", c.GetType.Name, pahd.ShortName)
          c.Tag = c.Name
          InsertNewElement(c)
        Else
          c.Refresh()
        End If
        c.Visible = True
        ctrs += 1
      Next

      ShowTableLayoutPanel()
      If Not _menu Is Nothing Then _menu.BringToFront()
    End Sub

    Protected Overridable Sub AddChildren()
      ' A full rebuild: every child is first detached or disposed according to __keeplive.
      RemoveChildren()
      If Not CanPresentParameters Then Exit Sub
      If PresentedParameters Is Nothing Then Exit Sub


      _add_childern_count = PresentedParameters.Length
      Dim c As Control
      For Each pahd As ParameterHeader In PresentedParameters
        ' While children are only detached, an element already made for the same header is taken
        ' back from __childs instead of being created again.
        If __keeplive Then
          c = FindControlByPahd(pahd, __childs)
        Else
          c = Nothing
        End If
        If c Is Nothing Then
          c = CreateDeviceParameterElement(pahd)
        End If
        c.Name = String.Format("{0}", c.GetType.Name)
        c.Tag = c.Name

        InsertNewElement(c)
      Next

      ShowTableLayoutPanel()
      If Not _menu Is Nothing Then _menu.BringToFront()
    End Sub


    ''' <summary>
    ''' Searches only the children attached in the current mode.
    ''' </summary>
    Protected Overridable Function FindControlByPahd(ByVal pahd As ParameterHeader) As Control
      For Each c As Control In ControlsEx
        If FindControlByPahd(c, pahd) = True Then Return c
      Next
      Return Nothing
    End Function

    Protected Overridable Function FindControlByPahd(ByVal pahd As ParameterHeader, ByVal childs As List(Of Control)) As Control
      For Each c As Control In childs
        If FindControlByPahd(c, pahd) = True Then Return c
      Next
      Return Nothing
    End Function
    ''' <summary>
    ''' Matches by reference: the child must be a presentation tool whose
    ''' DeviceParameterPresentation holds this exact header object.
    ''' </summary>
    Protected Overridable Function FindControlByPahd(ByVal c As Control, ByVal pahd As ParameterHeader) As Boolean
      If TypeOf c Is IDevicePresentationTool AndAlso
         TypeOf DirectCast(c, IDevicePresentationTool).Presentation Is DeviceParameterPresentation AndAlso
         DirectCast(DirectCast(c, IDevicePresentationTool).Presentation, DeviceParameterPresentation).PresentedParameterHeader Is pahd Then Return True
      Return False
    End Function

    Protected Overridable Function FindPahdByControl(ByVal c As Control, ByVal parameters() As ParameterHeader) As Boolean
      For Each pahd As ParameterHeader In parameters
        If FindControlByPahd(c, pahd) = True Then Return True
      Next
      Return False
    End Function
    ''' <summary>
    ''' Returns the first child matching none of the headers, ignoring any MenuStrip, or Nothing
    ''' when all match.
    ''' </summary>
    Protected Overridable Function FindPahdByControls(ByVal parameters() As ParameterHeader) As Control
      For Each ctr As Control In ControlsEx
        If FindPahdByControl(ctr, parameters) = False AndAlso Not TypeOf ctr Is MenuStrip Then Return ctr
      Next
      Return Nothing
    End Function

    Protected Overridable Function CreateDeviceParameterElement(ByVal pahd As ParameterHeader) As Control
      Dim c As Control = Nothing
      Try
        ' The element type comes from Settings.ShowOption; Template without a template falls back
        ' to a label.
        Select Case Settings.ShowOption

          Case DeviceParameterContainerToolShowOption.ComboBox
            c = New DeviceParameterComboBox(pahd)
          Case DeviceParameterContainerToolShowOption.ComboBoxV2
            c = New DeviceParameterComboBoxV2(pahd)
          Case DeviceParameterContainerToolShowOption.NumericUpDown
            c = New DeviceParameterNumericUpDown(pahd)
          Case DeviceParameterContainerToolShowOption.Label
            c = New DeviceParameterLabel(pahd)
          Case DeviceParameterContainerToolShowOption.TextBox
            c = New DeviceParameterTextBox(pahd)
          Case DeviceParameterContainerToolShowOption.Display
            c = New DeviceParameterDisplay(pahd)
          Case DeviceParameterContainerToolShowOption.DisplaysWithThresholds
            c = New DeviceParameterDisplayWithThresholds(pahd)
          Case DeviceParameterContainerToolShowOption.Template
            If DeviceParameterElementTemplate Is Nothing Then
              c = New DeviceParameterLabel(pahd)
            Else
              ' Only the template's runtime type is used; that type needs a public constructor
              ' taking a ParameterHeader.
              c = Activator.CreateInstance(DeviceParameterElementTemplate.GetType, New Object() {pahd})
            End If
          Case Else
            Throw New NotImplementedException
        End Select
      Finally
        ' In Finally, so the template's BorderStyle is also applied when creation fails; a Nothing
        ' c fails the type test and is skipped.
        If TypeOf c Is UserControl AndAlso TypeOf DeviceParameterElementTemplate Is UserControl Then
          DirectCast(c, UserControl).BorderStyle = DirectCast(DeviceParameterElementTemplate, UserControl).BorderStyle
        End If
      End Try

      Return c
    End Function
    ''' <summary>
    ''' The template serves only as a type to instantiate and as a BorderStyle source; it is never
    ''' added to the host.
    ''' </summary>
    Public Overridable Property DeviceParameterElementTemplate() As IDevicePresentationTool Implements IDevicePresentationToolSettings(Of DeviceParameterContainerSettings).DeviceParameterElementTemplate
      Get
        Return _DeviceParameterElementtemplate
      End Get
      Set(ByVal value As IDevicePresentationTool)
        _DeviceParameterElementtemplate = value
      End Set
    End Property : Dim _DeviceParameterElementtemplate As Interfaces.IDevicePresentationTool


  End Class
End Namespace
