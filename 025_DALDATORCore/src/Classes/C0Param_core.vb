' Shared base for params whose UPP data is a C0Upp_core record, stored on a Series600SensorDevice.
' Loading and uploading go through the common upload base, and after a successful upload the
' uploaded n is pushed into the sibling params' records. Values are edited in a combo box, passed
' through unchanged as mask objects and shown as plain strings, with no unit and no measuring.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.LanguageEx
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.MeasureValueConverter
Imports DALDATOR.Core.UPP

Namespace Classes
    ''' <summary>
    ''' Base for the ADC0 channel params ADC0CODE, ADC0EN, ADC0PGA, ADC0REF and AMP_CM. ADC0CODE
    ''' also decides how the raw signal 0 value is read.
    ''' </summary>
    Public MustInherit Class C0Param_core
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice, ByVal upp As UppData)
            MyBase.New(device, upp)
        End Sub
        ''' <summary>
        ''' Adds nothing to loading, so only the upload path keeps the sibling n values in step.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Dim r = MyBase.doUploadParam(e)

            ' After a successful upload, copies this param's n to all five channel params so they
            ' hold the same n. A failed upload copies nothing.
            If r.Result = Enums.PortRequestResult.SUCCESS Then

                ' CType throws InvalidCastException if the device is not a Series600SensorDevice,
                ' so these params only work on that device type.
                With CType(Me.Device, Series600SensorDevice)
                    ' n is read once before the loop of writes, so every sibling gets the same
                    ' value.
                    Dim n = Me.UppData_C0.n
                    .C0Param__ADC0CODE.UppData_C0.n = n
                    .C0Param__ADC0EN.UppData_C0.n = n
                    .C0Param__ADC0PGA.UppData_C0.n = n
                    .C0Param__ADC0REF.UppData_C0.n = n
                    .C0Param__AMP_CM.UppData_C0.n = n
                End With
            End If
            ' The base response is returned unchanged, so the caller never learns whether the n
            ' copy happened.
            Return r
        End Function
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return value
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' CStr turns Nothing into an empty string but throws for values it cannot convert.
            Return CStr(value)
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_ComboBox
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' The cast throws if the UPP data is not a C0Upp_core, so doUploadParam depends on every
        ''' subclass being built with that type.
        ''' </summary>
        Public ReadOnly Property UppData_C0() As UPP.C0Upp_core
            Get
                Return CType(UppData, UPP.C0Upp_core)
            End Get
        End Property
    End Class

End Namespace
