' Abstract base for one device parameter: it holds the value and its metadata, reads and writes
' the device through the subclass methods doLoadParam and doUploadParam, measures readings, and
' lazily builds a Windows Forms editor control called the mask. Assigning ParamValue runs
' UploadParam, and the new value is stored only when the response is SUCCESS. Most settable
' properties go through SetNewParamSetting, so ParamSettingChanged fires only on a real change.
' Each load and upload raises both an instance event and a Friend Shared Ex event that reports
' every Param instance. While a Device is attached, Sensornumber is read from and written to that
' device.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Partial Public MustInherit Class Param
    Implements IPARAM

    ''' <summary>
    ''' Set in the constructor to a FAILED response that carries the default NotSupportedException
    ''' message, so subclasses can return it from doLoadParam or doUploadParam.
    ''' </summary>
    Protected Const_PortResponse_notSupported As PortResponse
    ''' <summary>
    ''' Never assigned in this class, so it keeps the default RangeF value; the base ParamRangeF
    ''' returns it.
    ''' </summary>
    Protected Const_EmptyRange As RangeF

#Region "Param  DALDATOR.Score.Classes.Param"
#Region "<ToString()>  override Function"
    ''' <summary>
    ''' Returns ParamText
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        ' Builds "#sensor: text, mode Value=valueunit, Range=min..max". For example, Sensornumber
        ' 2, ParamText "Gain", writable, unit "dB", and GetValueDisplayText giving "5", "0" and
        ' "10" yields "#2: Gain, ReadWrite Value=5dB, Range=0..10".
        Dim value As String = ParamText

        Dim valueUnit As String = Nothing

        Dim Range As String = Nothing
        Dim sensorPrefix As String = String.Format("#{0}: ", Sensornumber)

        ' A null or empty text is shown as a placeholder, so the output never begins with a bare
        ' prefix.
        If String.IsNullOrEmpty(value) Then value = "<EmptyParamText>"

        ' Not supported takes precedence over LoadRequired. In both of those cases no value or
        ' range is read, so the subclass display methods are not called.
        If Not ParamSupported Then
            valueUnit = " <NotSupported>"
        Else
            If LoadRequired Then
                valueUnit = " <LoadRequired>"
            Else
                If ParamValueIsReadOnly Then
                    valueUnit = String.Format(", ReadOnly Value={0}{1}", ParamValueToDisplayText, ParamUnit)
                Else
                    valueUnit = String.Format(", ReadWrite Value={0}{1}", ParamValueToDisplayText, ParamUnit)
                End If

                ' A range of 0..0 counts as having no range, and the Range part is left out.
                If ParamRangeF = New RangeF(0, 0) Then
                    Range = ""
                Else
                    Range = String.Format(", Range={0}..{1}", GetValueDisplayText(ParamRangeF.Min), GetValueDisplayText(ParamRangeF.Max))
                End If
            End If
        End If

        Return String.Format("{0}{1}{2}{3}", sensorPrefix, value, valueUnit, Range)

    End Function
#End Region

#Region "CreateParamMask()"


    ''' <summary>
    ''' Controls must be created on the thread that owns the form, so the call is sent there with
    ''' Invoke. Invoke waits for completion, so the ParamMask getter sees the result. A failure is
    ''' logged and swallowed, which leaves _paramMask as Nothing, so the next ParamMask read tries
    ''' again.
    ''' </summary>
    Private Sub ctrParamMask()
        If InvokableForm IsNot Nothing AndAlso InvokableForm.InvokeRequired Then
            InvokableForm.Invoke(New System.Threading.ThreadStart(AddressOf ctrParamMask))
        Else
            Try
                ParamMask = CreateParamMask()
            Catch ex As Exception
                SdkLogger.LogError(ex)
            End Try
        End If
    End Sub


#End Region

#Region "#Dispose()"
    ''' <summary>
    ''' Set by Dispose(Boolean) after its first run; later calls then skip the cleanup.
    ''' </summary>
    Private _isDisposed As Boolean

    Public ReadOnly Property IsDisposed As Boolean Implements IPARAM.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property

    ''' <summary>
    ''' Disposes the mask only if it was created and is not already disposed. Measurement and Device
    ''' are cleared through their setters, so ParamSettingChanged fires for each one, and clearing
    ''' Device removes the Handles subscriptions on _device.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                If _paramMask IsNot Nothing AndAlso Not _paramMask.IsDisposed Then _paramMask.Dispose()
                Measurement = Nothing
                Device = Nothing
            End If
            ' Note that this is not thread safe.
        End If
        _isDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IPARAM.Dispose
        ' Call the protected method. Do not use the GC is calling us 
        ' because managed objects may already have been reclaimed.
        Dispose(True)
        ' Take this condition out of the finalization queue.
        ' You do not want the garbage collector (GC) to call your 
        ' class Finalize method if your caller has already called
        ' Dispose().  
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Param Setting"

#Region "Methods"

    ''' <summary>
    ''' Central change detector. Object.Equals compares boxed values by value, so assigning 5 over 5
    ''' returns False and the caller raises no event. When a property is passed ByRef, VB writes the
    ''' result back through that property's setter after the call.
    ''' </summary>
    Protected Function SetNewParamSetting(ByRef curValue As Object, newValue As Object) As Boolean
        If Object.Equals(curValue, newValue) Then Return False
        curValue = newValue

        Return True
    End Function

    ''' <summary>
    ''' Shared by every property setter below, so ParamSettingChanged is raised only after the
    ''' backing value has changed.
    ''' </summary>
    Protected Sub RaisParamSettingChanged(e As ParamSettingChangedEventArgs)
        RaiseEvent ParamSettingChanged(Me, e)
    End Sub
#End Region

#Region "Implemets of IPARAM.ParamSettingChanged"
    ''' <summary><see cref="IPARAM.ParamSettingChangedEventHandler">IPARAM.ParamSettingChangedEventHandler</see></summary>
    Public Event ParamSettingChanged As IPARAM.ParamSettingChangedEventHandler Implements IPARAM.ParamSettingChanged
#End Region

#End Region

#Region "Param ValueSetting: Paramvalue"
#Region "Methods for Paramvalue Setting"
    ''' <summary>
    ''' These helpers are declared as functions returning Object so they can stand where an
    ''' expression is expected, but each one always throws and never returns.
    ''' </summary>
    Protected Function ThrowNotSupportedException(Optional message As String = Nothing) As Object
        If String.IsNullOrEmpty(message) Then
            Throw New NotSupportedException()
        Else
            Throw New NotSupportedException(message)
        End If
    End Function
    ''' <summary>
    ''' The exception names "Param.Value" as the faulty argument and puts the given name into the
    ''' message.
    ''' </summary>
    Protected Function ThrowArgumentException_paramValue(argumentName As String) As Object
        Throw New ArgumentException(argumentName + " cannot be parsed from <Param.Value>", "Param.Value")
    End Function
    Protected Function ThrowArgumentException(argumentName As String) As Object
        Dim ex As New ArgumentException
        Throw New ArgumentException(ex.Message, argumentName)
    End Function
    ''' <summary>
    ''' Throws a plain Exception whose message starts with the given text; the ParamValue setter
    ''' passes ParamText here.
    ''' </summary>
    Protected Function ThrowParamReadOnlyException(argumentName As String) As Object
        Throw New Exception(String.Format("{0} Param is defined as ReadOnly Param.", argumentName))
    End Function

    Protected Function ThrowParamLoadRequiredException() As Object
        Throw New ParamLoadRequiredException
    End Function


    ''' <summary>
    ''' A guard for subclasses: it throws ParamLoadRequiredException while LoadRequired is True and
    ''' does nothing otherwise.
    ''' </summary>
    Protected Sub CheckParamLoadRequiredException()
        If LoadRequired Then ThrowParamLoadRequiredException()
    End Sub
#End Region
#End Region

#Region "Param Measure"
    ''' <summary>
    ''' Overridable entry point; the base version hands the call straight to MeasureMethod.
    ''' </summary>
    Public Overridable Sub Measure(e As DALDATOR.Core.EventArgs.ParamMeasureEventArgs) Implements IPARAM.Measure
        MeasureMethod(e)
    End Sub

    ''' <summary>
    ''' Measures the sensor at most once every ms milliseconds; in between, the last value is given.
    ''' </summary>
    Public Sub MeasureEach(e As ParamMeasureEventArgs, ms As Integer) Implements IPARAM.MeasureEach
        ' Both arrays are indexed by sensor number and grown with ReDim Preserve until that index
        ' exists. For example, the first call with sensor 3 creates arrays of length 4. A new Date
        ' slot holds Date.MinValue, so the first call for any sensor always measures.
        If timeoutArray Is Nothing OrElse timeoutArray.Length <= e.Sensornumber Then
            ReDim Preserve timeoutArray(e.Sensornumber) : ReDim Preserve oldMeasuredValueArray(e.Sensornumber)
        End If
        ' Cache hit: no LoadParam runs, so no ParamLoaded event fires. The answer is rebuilt as
        ' the cached Single in text form with SUCCESS. With ms = 500, calls within 500 ms after a
        ' measurement finishes get this path.
        If Now < timeoutArray(e.Sensornumber) Then
            e.PortResponse = New PortResponse(CStr(oldMeasuredValueArray(e.Sensornumber)), PortRequestResult.SUCCESS)
            e.MeasuredValue = oldMeasuredValueArray(e.Sensornumber)
            Return
        End If
        MeasureMethod(e)
        ' The deadline is set after the measurement ends, so the interval counts from its finish.
        ' A failed measurement's fallback value is cached the same way.
        timeoutArray(e.Sensornumber) = Now.AddMilliseconds(ms)
        oldMeasuredValueArray(e.Sensornumber) = e.MeasuredValue
    End Sub


    ''' <summary>
    ''' Do not override this method, implement its logic in the 
    ''' <see cref="Measure__Answer2MeasuredValue_OnSuccess">Measure__Answer2MeasuredValue_OnSuccess(e)</see>
    ''' method
    ''' </summary>
    ''' <param name="e">DALDATOR.Core.EventArgs.ParamMeasureEventArgs</param>
    Protected Sub MeasureMethod(e As DALDATOR.Core.EventArgs.ParamMeasureEventArgs)
        ' Goes through the Sensornumber setter first. With a Device attached, this sets
        ' Device.Sensornumber so that LoadParam addresses the requested sensor, and a negative
        ' number throws before anything is loaded.
        Sensornumber = e.Sensornumber

        'Step 1 Get Answer
        e.PortResponse = LoadParam()
        ' A result that is neither FAILED nor SUCCESS leaves the measured value at this 0.
        e.MeasuredValue = 0F

        If e.PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.FAILED Then
            e.MeasuredValue = Measure__Answer2MeasuredValue_OnFailed(e)
        ElseIf e.PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.SUCCESS Then
            'Step 2 transform Answer2MeasuredValue
            e.MeasuredValue = Measure__Answer2MeasuredValue_OnSuccess(e)
        End If
    End Sub

    ''' <summary>
    ''' If TryParse cannot read the answer it yields 0, and 0 is returned. Parsing uses the current
    ''' culture, so "12.5" gives 12.5 only where "." is the decimal separator.
    ''' </summary>
    Protected Overridable Function Measure__Answer2MeasuredValue_OnSuccess(e As ParamMeasureEventArgs) As Single
        'Typeconversion of answer string (e.PortResponse.answer) to e.paramvalue (measured Value)
        Single.TryParse(e.PortResponse.Answer, e.MeasuredValue)
        Return e.MeasuredValue
    End Function
    ''' <summary>
    ''' Fixed fallback reading for a FAILED load; subclasses can override it.
    ''' </summary>
    Protected Overridable Function Measure__Answer2MeasuredValue_OnFailed(e As ParamMeasureEventArgs) As Single
        Return 9000.0F
    End Function

#End Region

#Region "Param Mask"
    ''' <summary>
    ''' Creates defined Paramask for this Param
    ''' </summary>
    ''' <returns>Control</returns>
    Protected Overridable Function CreateParamMask() As Control
        ' Default to creating a simple label mask unless overriden
        Return CreateParamMask_Label()
    End Function

#End Region

#Region "Helper"
    ''' <summary>
    ''' Ready-made mask builders for CreateParamMask overrides. Each one wraps an editor control
    ''' bound to this Param in a DaldatorParamMaskContainer.
    ''' </summary>
    Protected Function CreateParamMask_ComboBox() As Control
        Return New DaldatorParamMaskContainer(New DaldatorParamMaskComboBox(Me))
    End Function
    Protected Function CreateParamMask_Label() As Control
        Return New DaldatorParamMaskContainer(New DaldatorParamMaskLabel(Me))
    End Function
    ''' <summary>
    ''' For a button mask, the container's text label is left-aligned and its range label is hidden.
    ''' </summary>
    Protected Function CreateParamMask_Button(ByVal text As String, ByVal textAlign_button As ContentAlignment) As Control
        Dim maskButton As New DaldatorParamMaskButton(Me)
        maskButton.Text = text
        maskButton.TextAlign = textAlign_button

        Dim returnControl As Control = New DaldatorParamMaskContainer(maskButton)
        CType(returnControl, DaldatorParamMaskContainer).Label_paramText.TextAlign = ContentAlignment.MiddleLeft
        CType(returnControl, DaldatorParamMaskContainer).Label_paramRange.Visible = False
        Return returnControl
    End Function
    ''' <summary>
    ''' digits is passed to the editor, and bShowRangeLabel sets whether the container's range label
    ''' is visible.
    ''' </summary>
    Protected Function CreateParamMask_InputTextBoxRange(ByVal digits As Integer, ByVal bShowRangeLabel As Boolean) As Control
        Dim returnControl As Control = New DaldatorParamMaskContainer(New DaldatorParamMaskInputTextBoxRange(Me, digits))
        CType(returnControl, DaldatorParamMaskContainer).Label_paramRange.Visible = bShowRangeLabel
        Return returnControl
    End Function
    Protected Function CreateParamMask_InputTextBoxValue(ByVal digits As Integer, ByVal bShowRangeLabel As Boolean) As Control
        Dim returnControl As Control = New DaldatorParamMaskContainer(New DaldatorParamMaskInputTextBoxValue(Me, digits))
        CType(returnControl, DaldatorParamMaskContainer).Label_paramRange.Visible = bShowRangeLabel
        Return returnControl
    End Function
    Protected Function CreateParamMask_TextBox(ByVal bShowRangeLabel As Boolean) As Control
        Dim returnControl As Control = New DaldatorParamMaskContainer(New DaldatorParamMaskTextBox(Me))
        CType(returnControl, DaldatorParamMaskContainer).Label_paramRange.Visible = bShowRangeLabel
        Return returnControl
    End Function
#End Region

#End Region

#Region "Param abstract MustImplement"



    ''' <summary>
    ''' The subclass's device I/O. LoadParam and UploadParam wrap these calls and raise the load and
    ''' upload events around them.
    ''' </summary>
    Protected MustOverride Function doLoadParam(e As ParamLoadData) As PortResponse
    Public MustOverride Function doUploadParam(e As ParamUploadData) As PortResponse

    ''' <summary>
    ''' Device is set through its property, which hooks the WithEvents handlers on _device. From
    ''' then on Sensornumber reads from that device.
    ''' </summary>
    Public Sub New(device As IDevice)
        Me.Device = device
        Const_PortResponse_notSupported = New PortResponse(New NotSupportedException().Message, PortRequestResult.FAILED)
    End Sub

    ''' <summary>
    ''' These capability flags control the ParamValue setter checks and the ToString output.
    ''' </summary>
    Public MustOverride ReadOnly Property ParamSupported As Boolean Implements IPARAM.ParamSupported
    Public MustOverride ReadOnly Property ParamValueIsReadOnly As Boolean Implements IPARAM.ParamValueIsReadOnly
    Public MustOverride ReadOnly Property ParamValueIsMeasurable As Boolean Implements IPARAM.ParamValueIsMeasurable
    Public MustOverride ReadOnly Property ParamUnit As String Implements IPARAM.ParamUnit
    Protected MustOverride Function GetValueDisplayText(value As Object) As String Implements IPARAM.GetValueDisplayText
    Protected MustOverride Function GetValueMaskObject(value As Object) As Object

    ''' <summary>
    ''' The base version reports the unassigned Const_EmptyRange, so ToString shows no range unless
    ''' a subclass overrides this.
    ''' </summary>
    Public Overridable ReadOnly Property ParamRangeF As RangeF Implements IPARAM.ParamRangeF
        Get
            Return Const_EmptyRange
        End Get
    End Property
    Public Overridable ReadOnly Property ParamMaskEnabled As Boolean Implements IPARAM.ParamMaskEnabled
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Param Value Property    "

    ''' <summary>
    ''' Per-sensor deadline and cached reading, used only by MeasureEach.
    ''' </summary>
    Dim timeoutArray As Date(), oldMeasuredValueArray As Single()
    ''' <summary>
    ''' Friend, so code in the assembly can set it without an event; paramValue_loaded is the path
    ''' that raises events.
    ''' </summary>
    Friend _paramValue As Object
    Public Overridable Property ParamValue As Object Implements IPARAM.ParamValue
        Get
            Return _paramValue
        End Get
        Set(value As Object)
            ' An unchanged value skips the upload. Instead, ParamUploaded and ParamUploadedEx are
            ' raised with a made-up "OK" SUCCESS response so that other views of the same
            ' parameter refresh. ParamSettingChanged is not raised in that case.
            Dim bParamValueChanged As Boolean = Not Object.Equals(ParamValue, value)

            If bParamValueChanged Then

                ' These checks throw before any device call, so a read-only or unsupported Param
                ' never reaches doUploadParam through this setter.
                If Not ParamSupported Then
                    ThrowNotSupportedException()

                ElseIf ParamValueIsReadOnly Then
                    ThrowParamReadOnlyException(ParamText)

                End If

                ' UploadParam raises the upload events whatever the result. The value is stored
                ' only on SUCCESS, and a result that is neither SUCCESS nor FAILED leaves the
                ' value unchanged without an error.
                Dim resp As PortResponse = UploadParam(value)
                If resp.Result = PortRequestResult.SUCCESS Then
                    'hat alles geklappt: paramvalue neu setzen:
                    If SetNewParamSetting(_paramValue, value) Then
                        RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Value))
                    End If
                ElseIf resp.Result = PortRequestResult.FAILED Then
                    ' A FAILED response becomes an Exception whose message is the device answer,
                    ' or a generic text when the answer is empty.
                    If String.IsNullOrEmpty(resp.Answer) Then
                        Throw New Exception(String.Format("FAILED. Reasone is Unknown."))
                    Else
                        Throw New Exception(String.Format("{0}", resp.Answer))
                    End If
                End If

            Else
                'fire ParamUploaded event for multi instance update.
                Dim pResp As New DALDATOR.Core.Structures.PortResponse("OK", DALDATOR.Core.Enums.PortRequestResult.SUCCESS)
                Dim pe As New DALDATOR.Core.EventArgs.ParamLoadEventArgs(Me, pResp)
                RaiseEvent ParamUploaded(Me, pe)
                RaiseEvent ParamUploadedEx(Me, pe)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Stores a value read from the device without uploading it, and raises ParamSettingChanged
    ''' with Value only when the value actually changed.
    ''' </summary>
    Protected Friend Overridable WriteOnly Property paramValue_loaded As Object
        Set(value As Object)
            If SetNewParamSetting(_paramValue, value) Then
                RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Value))
            End If
        End Set
    End Property
    Public ReadOnly Property ParamValueIsNull As Boolean
        Get
            Return ParamValue Is Nothing
        End Get
    End Property
    Public ReadOnly Property ParamValueIsNotNull As Boolean Implements IPARAM.ParamValueIsNotNull
        Get
            Return ParamValue IsNot Nothing
        End Get
    End Property

    Dim _sensorNumber As Integer
    ''' <summary>
    ''' With a Device attached, the number lives on the device; otherwise it lives in _sensorNumber.
    ''' Both setter branches reject negative numbers with an ArgumentException.
    ''' </summary>
    Public Property Sensornumber As Integer Implements IPARAM.Sensornumber
        Get
            If Device IsNot Nothing Then
                Return Device.Sensornumber
            Else
                Return _sensorNumber
            End If

        End Get
        Set(value As Integer)
            If Device IsNot Nothing Then
                If value < 0 Then ThrowArgumentException_paramValue("Sensornumber")
                Dim parent = Device
                ' Passing parent.Sensornumber ByRef copies it in, and VB writes the result back
                ' through Device.Sensornumber after the call.
                If SetNewParamSetting(parent.Sensornumber, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Sensornumber))
            Else
                If value < 0 Then ThrowArgumentException_paramValue("Sensornumber")
                If SetNewParamSetting(_sensorNumber, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Sensornumber))
            End If
        End Set
    End Property

    Dim _selectedSensornumber As Integer
    ''' <summary>
    ''' Kept separately from Sensornumber; the setter does no range check.
    ''' </summary>
    Public Property SelectedSensornumber As Integer Implements IPARAM.SelectedSensornumber
        Get
            Return _selectedSensornumber
        End Get
        Set(value As Integer)
            If SetNewParamSetting(_selectedSensornumber, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.SelectedSensornumber))
        End Set
    End Property
#End Region

#Region "Param other Properties"

#Region "Param Mask Property"
    Dim _paramMask As Control
    ''' <summary>
    ''' Created on first read; the setter raises ParamSettingChanged with Mask only when it receives
    ''' a different control.
    ''' </summary>
    Public Property ParamMask As Control Implements IPARAM.ParamMask
        Get
            If _paramMask Is Nothing Then ctrParamMask()
            Return _paramMask
        End Get
        Set(value As Control)
            If SetNewParamSetting(_paramMask, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Mask))
        End Set
    End Property


    ''' <summary>
    ''' When this is Nothing, ctrParamMask creates the mask on the calling thread.
    ''' </summary>
    Protected ReadOnly Property InvokableForm As Form Implements IPARAM.InvokableForm
        Get
            Return FormEx.InvokableForm
        End Get
    End Property
#End Region

#Region "Param Measurement Property"
    Dim _measurement As DALDATOR.Core.INTERFACEs.IPointStreamMeasurement

    ''' <summary>
    ''' Dispose clears this through the setter, so listeners see it change to Nothing.
    ''' </summary>
    Public Property Measurement As IPointStreamMeasurement Implements IPARAM.Measurement
        Get
            Return _measurement
        End Get
        Set(value As IPointStreamMeasurement)
            If SetNewParamSetting(_measurement, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Measurement))
        End Set
    End Property
#End Region

#Region "Param Image Property"
    Dim _paramImage As Bitmap

    ''' <summary>
    ''' Like the other simple properties, the setter compares the new value with Object.Equals and
    ''' raises ParamSettingChanged with Image only on a change.
    ''' </summary>
    Public Overridable Property ParamImage As System.Drawing.Bitmap Implements IPARAM.ParamImage
        Get
            Return _paramImage
        End Get
        Set(value As System.Drawing.Bitmap)
            If SetNewParamSetting(_paramImage, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Image))
        End Set
    End Property
#End Region
#End Region

#Region "Param Events"
    ''' <summary>Raised after Param is loaded from the DALDATOR Device (automatically, or by calling LoadParam)</summary>
    Public Event ParamLoaded As IPARAM.ParamLoadedEventHandler Implements IPARAM.ParamLoaded

    ''' <summary>Raised after Param is uploaded to the DALDATOR Device by setting the ParamValue Property if the Param <hr/> 
    ''' - IS <b>not readonly</b><hr/>
    ''' - does have a non-empty value</summary>
    Public Event ParamUploaded As IPARAM.ParamUploadedEventHandler Implements IPARAM.ParamUploaded

    ''' <summary>Raised if a refresh of the Param Mask is required.
    ''' This includes the following possible changes
    ''' - Paramvalue Changed
    ''' - Paramrange Changed
    ''' - ParamSupported Changed
    ''' - Paramreadonly Changed
    ''' </summary>
    Public Event ParamMaskRefreshRequired As IPARAM.ParamMaskRefreshRequiredEventHandler Implements IPARAM.ParamMaskRefreshRequired

#Region "Param ExEvents"

    ' Some extra events added for custom integration, please don't remove
    Friend Shared Event ParamLoadedEx(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    ''' <summary>
    ''' These events are Shared, so one subscriber hears them from every Param instance. They are
    ''' raised right after the matching instance events.
    ''' </summary>
    Friend Shared Event ParamUploadedEx(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Friend Shared Event ParamMaskRefreshRequiredEx(ByVal sender As Object, ByVal e As EventArgs.ParamEventArgs)

#End Region

#Region "Metods RaisParamLoaded, RaisParamUploaded, RaisMaskSetSateRequired"
    ''' <summary>
    ''' All load reports pass through here, so instance and shared subscribers receive the same
    ''' event args object.
    ''' </summary>
    Protected Sub OnParamLoaded(ByVal e As ParamLoadEventArgs)
        RaiseEvent ParamLoaded(Me, e)

        ' Fire extra events, please don't remove this functionality
        RaiseEvent ParamLoadedEx(Me, e)
    End Sub

    Protected Sub OnParamUploaded(ByVal e As ParamLoadEventArgs)
        RaiseEvent ParamUploaded(Me, e)

        ' Fire extra events, please don't remove this functionality
        RaiseEvent ParamUploadedEx(Me, e)
    End Sub

    ''' <summary>
    ''' Lets code in the assembly report a load that happened outside LoadParam.
    ''' </summary>
    Protected Friend Sub RaisParamLoaded(resp As PortResponse)
        OnParamLoaded(New ParamLoadEventArgs(Me, resp))
    End Sub

    Protected Friend Sub RaisParamUploaded(resp As PortResponse)
        OnParamUploaded(New ParamLoadEventArgs(Me, resp))
    End Sub

    ''' <summary>
    ''' Raises the instance event and the shared event, each with its own ParamEventArgs object.
    ''' </summary>
    Public Sub RaisMaskSetSateRequired()
        RaiseEvent ParamMaskRefreshRequired(Me, New EventArgs.ParamEventArgs(Me))

        ' Fire extra event, please don't remove this functionality
        RaiseEvent ParamMaskRefreshRequiredEx(Me, New EventArgs.ParamEventArgs(Me))
    End Sub
#End Region

#Region "Event Handlers Device"

    ''' <summary>
    ''' These handlers are tied to _device through Handles, so they follow whichever device is
    ''' currently assigned. The base versions are empty.
    ''' </summary>
    Protected Overridable Sub OnDeviceParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles _device.ParamLoaded
        ' Do nothing by default. Meant to be overriden
        Return
    End Sub

    Protected Overridable Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles _device.ParamUploaded
        ' Do nothing by default. Meant to be overriden
        Return
    End Sub

    Protected Overridable Sub OnDeviceParamSettingChanged(ByVal sender As Object, ByVal e As ParamSettingChangedEventArgs) Handles _device.ParamSettingChanged
        ' Do nothing by default. Meant to be overriden
        Return
    End Sub

    Protected Overridable Sub OnDeviceParamMaskRefreshRequired(ByVal sender As Object, ByVal e As EventArgs.ParamEventArgs) Handles _device.ParamMaskRefreshRequired
        ' Do nothing by default. Meant to be overriden
        Return
    End Sub

#End Region
#End Region

#Region "Methods LoadParam, UploadParam"
    ''' <summary>
    ''' Builds the context through the overridable CreateParamLoadData and marks the parameter as
    ''' not loaded on any non-SUCCESS result. ParamLoaded is raised for both outcomes before the
    ''' response is returned.
    ''' </summary>
    Public Overridable Function LoadParam() As PortResponse Implements IPARAM.LoadParam
        Dim Ctx As ParamLoadData = CreateParamLoadData()
        Dim vPortResult As PortResponse = doLoadParam(Ctx)
        If Not vPortResult.Result = PortRequestResult.SUCCESS Then


            Ctx.SetParamNotLoaded()
        End If

        OnParamLoaded(New ParamLoadEventArgs(Me, vPortResult))
        Return vPortResult
    End Function

    ''' <summary>
    ''' Does not check ParamSupported or ParamValueIsReadOnly; only the ParamValue setter does that
    ''' before calling here.
    ''' </summary>
    Public Overridable Function UploadParam(ByVal value As Object) As PortResponse Implements IPARAM.UploadParam
        Dim Ctx As ParamUploadData = CreateParamUploadData(value)
        Dim vPortResult As PortResponse = doUploadParam(Ctx)
        OnParamUploaded(New ParamLoadEventArgs(Me, vPortResult))
        Return vPortResult
    End Function

    ''' <summary>
    ''' Overridable so subclasses can supply their own context types to doLoadParam and
    ''' doUploadParam.
    ''' </summary>
    Protected Overridable Function CreateParamLoadData() As ParamLoadData
        Return New ParamLoadData(Me)
    End Function
    Protected Overridable Function CreateParamUploadData(ByVal value As Object) As ParamLoadData
        Return New ParamUploadData(Me, value)
    End Function

#End Region

#Region "LoadRequired Property:Load required by Param Mask"
    Dim _loadRequired As Boolean
    ''' <summary>
    ''' On a change, ClearParamValueOnLoadRequired runs with the new flag before ParamSettingChanged
    ''' is raised, so listeners already see any cleared value.
    ''' </summary>
    Public Overridable Property LoadRequired As Boolean Implements IPARAM.LoadRequired
        Get
            Return _loadRequired
        End Get
        Set(value As Boolean)
            If SetNewParamSetting(_loadRequired, value) Then
                ClearParamValueOnLoadRequired(LoadRequired)
                RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.LoadRequiredChanged))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base version does nothing; overrides can drop the stale value when a reload is required.
    ''' </summary>
    Protected Overridable Sub ClearParamValueOnLoadRequired(ByVal bLoadRequired As Boolean)
        If bLoadRequired Then
            ' Default to do nothing unless overriden. 
        End If
    End Sub

#End Region

#Region "Param Value Property Convert"
    ''' <summary>
    ''' Reads map ParamValue through GetValueMaskObject, but writes go straight to ParamValue
    ''' without a reverse mapping, so they run the full upload path.
    ''' </summary>
    Public Property ParamValueToObject As Object
        Get
            Return GetValueMaskObject(ParamValue)
        End Get
        Set(value As Object)
            ParamValue = value
        End Set
    End Property

    Public ReadOnly Property ParamValueToDisplayText As String Implements IPARAM.ParamValueToDisplayText
        Get
            Return GetValueDisplayText(ParamValue)
        End Get
    End Property

#Region "Param Value considered Types"
    ''' <summary>
    ''' These type tests check the mapped mask object, not the raw ParamValue.
    ''' </summary>
    Public ReadOnly Property ParamValueIsString As Boolean
        Get
            Return TypeOf ParamValueToObject Is String
        End Get
    End Property

    Public Property ParamValueToString As String
        Get
            ' The Object result is converted to the property's type implicitly. The typed getters
            ' below do the same, and a value that cannot be converted throws InvalidCastException.
            Return ParamValueToObject
        End Get
        Set(value As String)
            ParamValueToObject = value
        End Set
    End Property

    Public ReadOnly Property ParamValueIsVersion As Boolean Implements IPARAM.ParamValueIsVersion
        Get
            Return TypeOf ParamValueToObject Is [Version]
        End Get
    End Property

    Public Property ParamValueToVersion As [Version]
        Get
            ' DirectCast gives Nothing for Nothing and throws if the object is not a Version.
            Return DirectCast(ParamValueToObject, [Version])
        End Get
        Set(value As [Version])
            ParamValueToObject = value
        End Set
    End Property

    Public ReadOnly Property ParamValueIsInteger As Boolean
        Get
            Return TypeOf ParamValueToObject Is Integer
        End Get
    End Property

    Public Property ParamValueToInteger As Integer
        Get
            ' For example, a mask object of "12" is returned as 12, and Nothing is returned as 0.
            Return ParamValueToObject
        End Get
        Set(value As Integer)
            ParamValueToObject = value
        End Set
    End Property

    Public ReadOnly Property ParamValueIsSingle As Boolean
        Get
            Return TypeOf ParamValueToObject Is Single
        End Get
    End Property

    Public Property ParamValueToSingle As Single
        Get
            Return ParamValueToObject
        End Get
        Set(value As Single)
            ParamValueToObject = value
        End Set
    End Property

    Public Overridable ReadOnly Property ParamValueIsRangeF As Boolean
        Get
            Return TypeOf ParamValueToObject Is RangeF
        End Get
    End Property

    Public Overridable Property ParamValueToRangeF As RangeF Implements IPARAM.ParamValueToRangeF
        Get
            Return ParamValueToObject
        End Get
        Set(value As RangeF)
            ParamValueToObject = value
        End Set
    End Property

    Public ReadOnly Property ParamValueIsStringArray As Boolean Implements IPARAM.ParamValueIsStringArray
        Get
            ' Any IEnumerable(Of String) passes this test; the ParamValueToStringArray getter
            ' still converts to String().
            Return TypeOf ParamValueToObject Is IEnumerable(Of String)
        End Get
    End Property

    Public Property ParamValueToStringArray As String() Implements IPARAM.ParamValueToStringArray
        Get
            Return ParamValueToObject
        End Get
        Set(value As String())
            ParamValueToObject = value
        End Set
    End Property
#End Region

#End Region

#Region "Param other Properties"

#Region "Param Text Property"
    ''' <summary>Holds the Text of this Param</summary>
    Dim _paramText As String
    ''' <summary>
    ''' Also used by ToString and in the message of the read-only exception.
    ''' </summary>
    Public Overridable Property ParamText As String Implements IPARAM.ParamText
        Get
            Return _paramText
        End Get
        Set(value As String)
            If SetNewParamSetting(_paramText, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Text))
        End Set
    End Property
#End Region

#Region "Param Name Property"
    ''' <summary>Name of this Param</summary>
    ''' <remarks>optional</remarks>
    Dim _name As String
    Public Property ParamName As String
        Get
            Return _name
        End Get
        Set(value As String)
            If SetNewParamSetting(_name, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Name))
        End Set
    End Property
#End Region

#Region "Param Device Property"
    ''' <summary>Reference to Device</summary>
    Dim WithEvents _device As IDevice
    ''' <summary>
    ''' Assigning a new device moves the Handles subscriptions from the old _device to the new one.
    ''' </summary>
    Public Property Device As IDevice Implements IPARAM.Device
        Get
            Return _device
        End Get
        Set(value As IDevice)
            If SetNewParamSetting(_device, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Device))
        End Set
    End Property
#End Region

#Region "Param Tag Property"
    ''' <summary>Tag for own use</summary>
    Dim _tag As Object
    ''' <summary>
    ''' Tag, Node, ParamProtected, ToolTipText and DigitalDisplay each report a change with their
    ''' own ParamSettingName value.
    ''' </summary>
    Public Property Tag As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            If SetNewParamSetting(_tag, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Tag))
        End Set
    End Property
#End Region

#Region "Param Node Property"
    ''' <summary>to hold a TreeNode or other GUI elements</summary>
    Dim _node As Object
    Public Property Node As Object Implements IPARAM.Node
        Get
            Return _node
        End Get
        Set(value As Object)
            If SetNewParamSetting(_node, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Node))
        End Set
    End Property
#End Region

#Region "Param Protected Property"
    ''' <summary>Denotes a Param is protected</summary>
    ''' <remarks>optional</remarks>
    Dim _paramProtected As Boolean
    Public Property ParamProtected As Boolean
        Get
            Return _paramProtected
        End Get
        Set(value As Boolean)
            If SetNewParamSetting(_paramProtected, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.Protected))
        End Set
    End Property
#End Region

#Region "Param ToolTipText Property"
    ''' <summary>gets/sets a ToolTipText for this Param, e.g. a few Text describing this Param more in detail</summary>
    Dim _toolTipText As String
    Public Overridable Property ToolTipText As String Implements IPARAM.ToolTipText
        Get
            Return _toolTipText
        End Get
        Set(value As String)
            If SetNewParamSetting(_toolTipText, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.ToolTipText))
        End Set
    End Property
#End Region

#Region "Param DigitalDisplay Property"
    Dim _digitalDisplay As IDigitalDisplay

    Public Property DigitalDisplay As IDigitalDisplay
        Get
            Return _digitalDisplay
        End Get
        Set(value As IDigitalDisplay)
            If SetNewParamSetting(_digitalDisplay, value) Then RaisParamSettingChanged(New ParamSettingChangedEventArgs(Me, ParamSettingName.DigitalDisplay))
        End Set
    End Property
#End Region

#End Region

End Class


End Namespace
