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
            ' Blue heading entry. It has no click handler, so clicking it does nothing.
            AddMenuItem(New ToolStripMenuItem With {.ForeColor = Drawing.Color.Blue, .Text = "Pyrometer settings"})
            DevicePyrMenuStripItemLoadPyrs = AddMenuItem(New DevicePyrMenuStripItemLoadPyrs(parent))
            DevicePyrMenuStripItemSavePyrs = AddMenuItem(New DevicePyrMenuStripItemSavePyrs(parent))
            ' Multi-pyrometer *.pyrs entries sit above the separator, single *.pyr entries below.
            AddSeparator()
            DevicePyrMenuStripItemLoadPyr = AddMenuItem(New DevicePyrMenuStripItemLoadPyr(parent))
            DevicePyrMenuStripItemSavePyr = AddMenuItem(New DevicePyrMenuStripItemSavePyr(parent))

        End Sub

    End Class

    ''' <summary>
    ''' Base of the pyrometer entries. _task selects which load or save runs and how the caption
    ''' reads.
    ''' </summary>
    <ToolboxItem(False)>
    Public MustInherit Class DevicePyrMenuStripItemCommon
        Inherits DeviceToolStripMenuItem
        Private _task As PyrTask
        Protected _lbl As ToolStripMenuItem
        Public Sub New(parent As Control, task As PyrTask)
            Me.New(parent, task, Nothing)
        End Sub
        Public Sub New(parent As Control, task As PyrTask, lbl As ToolStripMenuItem)
            MyBase.New(parent)
            _task = task
            _lbl = lbl
        End Sub
        Public Overrides Sub UpdatePresentation()
            MyBase.UpdatePresentation()
            ' _lbl is optional. When given, its text follows the presented object.
            If _lbl IsNot Nothing Then _lbl.Text = GetLabelText()
        End Sub

        ''' <summary>
        ''' Falls back to "pyrometer" with no presentation or source. A device gives its header name
        ''' for single tasks and its ToString for pyrs tasks. A sensor gives its own header name, or
        ''' its device's text for pyrs tasks.
        ''' </summary>
        Protected Overridable Function GetLabelText() As String
            Dim r = "pyrometer"
            If Me._presentation Is Nothing Then Return r
            If Me._presentation.PresentedSourceObject Is Nothing Then Return r
            ' Wraps the name in double quotes, e.g. Load "X" settings from *.pyr.
            Dim s = """{0}"""
            If Me._presentation.PresentedSourceObject.IsDevice Then
                Select Case _task
                    Case PyrTask.LoadPyr, PyrTask.SavePyr
                        r = String.Format(s, DirectCast(Me._presentation.PresentedSourceObject.ToDevice, IDaldatorPyrDevice).HeaderName)
                    Case PyrTask.LoadPyrs, PyrTask.SavePyrs
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToDevice.ToString)
                End Select
            ElseIf Me._presentation.PresentedSourceObject.IsSensor Then
                Select Case _task
                    Case PyrTask.LoadPyr, PyrTask.SavePyr
                        r = String.Format(s, DirectCast(Me._presentation.PresentedSourceObject.ToSensor, IDaldatorPyrDevice).HeaderName)
                    Case PyrTask.LoadPyrs, PyrTask.SavePyrs
                        r = String.Format(s, Me._presentation.PresentedSourceObject.ToSensor.Device.ToString)
                End Select
            End If
            Return r
        End Function

        Public Overrides Sub RunFunction()
            ' Starts from the last pyr file used by the presented object.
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
                Select Case _task
                    Case PyrTask.LoadPyrs : Return $"Load {GetLabelText()} settings from *.pyrs"
                    Case PyrTask.LoadPyr : Return $"Load {GetLabelText()} settings from *.pyr"
                    Case PyrTask.SavePyr : Return $"Save {GetLabelText()} settings as *.pyr"
                    Case PyrTask.SavePyrs : Return $"Save {GetLabelText()} settings as *.pyrs"
                    ' Any other task value throws.
                    Case Else : Throw New NotImplementedException
                End Select
            End Get
        End Property
        Public Overrides ReadOnly Property IsEnabled As Boolean
            Get
                If Not MyBase.IsEnabled Then Return False
                ' Devices allow all four tasks, sensors only the single *.pyr ones. Every other
                ' case falls through and returns the default False.
                If Me._presentation.PresentedSourceObject Is Nothing Then Return False
                If Me._presentation.PresentedSourceObject.IsDevice Then Return True
                If Me._presentation.PresentedSourceObject.IsSensor Then
                    Select Case _task
                        Case PyrTask.LoadPyr, PyrTask.SavePyr : Return True
                        Case Else
                    End Select
                End If
            End Get
        End Property
    End Class

End Namespace
