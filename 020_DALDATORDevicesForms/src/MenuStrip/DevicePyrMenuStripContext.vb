Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.MenuStrip
    <ToolboxItem(False)>
    Public Class DevicePyrListMenuStripContext
        Inherits DeviceContextMenuStrip

        Public ReadOnly DevicePyrMenuStripItemLoadPyr As DevicePyrMenuStripItemLoadPyr
        Public ReadOnly DevicePyrMenuStripItemSavePyr As DevicePyrMenuStripItemSavePyr
        Public ReadOnly DevicePyrMenuStripItemLoadPyrs As DevicePyrMenuStripItemLoadPyrs
        Public ReadOnly DevicePyrMenuStripItemSavePyrs As DevicePyrMenuStripItemSavePyrs

        Public Sub New(parent As Control)
            ' The heading is a plain menu item, and its return value isn't kept.
            AddMenuItem(New ToolStripMenuItem With {.ForeColor = Drawing.Color.Blue, .Text = "Pyrometer settings"})
            DevicePyrMenuStripItemLoadPyrs = AddMenuItem(New DevicePyrMenuStripItemLoadPyrs(parent))
            DevicePyrMenuStripItemSavePyrs = AddMenuItem(New DevicePyrMenuStripItemSavePyrs(parent))
            AddSeparator()
            DevicePyrMenuStripItemLoadPyr = AddMenuItem(New DevicePyrMenuStripItemLoadPyr(parent))
            DevicePyrMenuStripItemSavePyr = AddMenuItem(New DevicePyrMenuStripItemSavePyr(parent))

        End Sub

    End Class

    <ToolboxItem(False)>
    Public MustInherit Class DevicePyrMenuStripItemCommon
        Inherits DeviceToolStripMenuItem
        ''' <summary>
        ''' Fixed at construction; every branch below switches on it.
        ''' </summary>
        Private _task As Py.PyrTask
        ''' <summary>
        ''' Optional item whose text is replaced by GetLabelText on every UpdatePresentation;
        ''' Nothing skips that step.
        ''' </summary>
        Protected _lbl As ToolStripMenuItem
        Public Sub New(parent As Control, task As Py.PyrTask)
            Me.New(parent, task, Nothing)
        End Sub
        Public Sub New(parent As Control, task As Py.PyrTask, lbl As ToolStripMenuItem)
            MyBase.New(parent)
            _task = task
            _lbl = lbl
        End Sub
        Public Overrides Sub UpdatePresentation()
            MyBase.UpdatePresentation()
            If _lbl IsNot Nothing Then _lbl.Text = GetLabelText()
        End Sub

        ''' <summary>
        ''' Falls back to "pyrometer" when there is no presentation or no source object. For a
        ''' device, the single-pyrometer tasks quote its HeaderName and the *.pyrs tasks quote the
        ''' device's ToString. For a sensor, the same split uses the sensor's HeaderName or its
        ''' owning device's ToString. A sensor with HeaderName P1 under LoadPyr gives P1 in double
        ''' quotes.
        ''' </summary>
        Protected Overridable Function GetLabelText() As String
            Dim r = "pyrometer"
            If Me._presentation Is Nothing Then Return r
            If Me._presentation.PresentedSourceObject Is Nothing Then Return r
            ' Format pattern that wraps the chosen name in double quotes.
            Dim s = """{0}"""
            If Me._presentation.PresentedSourceObject.IsDevice Then
                Select Case _task
                    Case Py.PyrTask.LoadPyr, Py.PyrTask.SavePyr
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToDevice.HeaderName)
                    Case Py.PyrTask.LoadPyrs, Py.PyrTask.SavePyrs
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToDevice.ToString)
                End Select
            ElseIf Me._presentation.PresentedSourceObject.IsSensor Then
                Select Case _task
                    Case Py.PyrTask.LoadPyr, Py.PyrTask.SavePyr
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToSensor.HeaderName)
                    Case Py.PyrTask.LoadPyrs, Py.PyrTask.SavePyrs
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToSensor.Device.ToString)
                End Select
            End If
            Return r
        End Function

        Public Overrides Sub RunFunction()
            ' Hands the task to the source object with its last used pyrometer file, two True
            ' flags and Nothing as the final argument.
            Me._presentation.PresentedSourceObject.RunPyrTask(_task,
                                                             Me._presentation.PresentedSourceObject.LastUsedPyrFile,
                                                             True, True, Nothing)
        End Sub
        Public Overrides ReadOnly Property IsChecked As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property MyText As String
            Get
                ' The task sets the words around the label: LoadPyr with label "P1" reads Load
                ' "P1" settings from *.pyr, and any other task value throws.
                Select Case _task
                    Case Py.PyrTask.LoadPyrs : Return $"Load {GetLabelText()} settings from *.pyrs"
                    Case Py.PyrTask.LoadPyr : Return $"Load {GetLabelText()} settings from *.pyr"
                    Case Py.PyrTask.SavePyr : Return $"Save {GetLabelText()} settings as *.pyr"
                    Case Py.PyrTask.SavePyrs : Return $"Save {GetLabelText()} settings as *.pyrs"
                    Case Else : Throw New NotImplementedException
                End Select
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            Get
                If Not MyBase.IsEnabled Then Return False
                ' Without a source object nothing can be loaded or saved. A device enables all
                ' four tasks, while a sensor enables only LoadPyr and SavePyr. A sensor with a
                ' *.pyrs task, or an object that is neither a device nor a sensor, falls out of
                ' the property and gets the Boolean default False.
                If Me._presentation.PresentedSourceObject Is Nothing Then Return False
                If Me._presentation.PresentedSourceObject.IsDevice Then Return True
                If Me._presentation.PresentedSourceObject.IsSensor Then
                    Select Case _task
                        Case Py.PyrTask.LoadPyr, Py.PyrTask.SavePyr : Return True
                        Case Else
                    End Select
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The four entries of the pyrometer menu.
    ''' </summary>
    <ToolboxItem(False)>
    Public Class DevicePyrMenuStripItemLoadPyr : Inherits DevicePyrMenuStripItemCommon
        Public Sub New(parent As Control)
            MyBase.New(parent, Py.PyrTask.LoadPyr)
        End Sub
    End Class
    <ToolboxItem(False)>
    Public Class DevicePyrMenuStripItemSavePyr : Inherits DevicePyrMenuStripItemCommon
        Public Sub New(parent As Control)
            MyBase.New(parent, Py.PyrTask.SavePyr)
        End Sub
    End Class
    <ToolboxItem(False)>
    Public Class DevicePyrMenuStripItemLoadPyrs : Inherits DevicePyrMenuStripItemCommon
        Public Sub New(parent As Control)
            MyBase.New(parent, Py.PyrTask.LoadPyrs)
        End Sub
    End Class
    <ToolboxItem(False)>
    Public Class DevicePyrMenuStripItemSavePyrs : Inherits DevicePyrMenuStripItemCommon
        Public Sub New(parent As Control)
            MyBase.New(parent, Py.PyrTask.SavePyrs)
        End Sub
    End Class

End Namespace
