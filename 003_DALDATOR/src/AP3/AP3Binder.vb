' Connects the application's API modules to the RedLab routines. On its first run, the constructor
' attaches shared handlers to events on the Discover, Port, Parameter, Err, Image and File
' modules, and most handlers forward their arguments unchanged to a matching RedLab member. Every
' attached handler is a Sub, so results travel back only through ByRef arguments or through
' event-args objects. Discovery enters through APNDLL_PreDiscover, which narrows the argument set
' and calls AP3DLL_DiscoverAll. The shared flag binitialized is the only state kept, and the
' nested abstract class states what a parameter object must expose.
#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DALDATOR.API.Cfg
Imports DALDATOR.API.Discover
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.EEProm
Imports DALDATOR.API.Err
Imports DALDATOR.API.Image
Imports DALDATOR.API.Image.Image
Imports DALDATOR.API.Parameter
Imports DALDATOR.API.Parameter.Parameter
Imports DALDATOR.API.Port
Imports DALDATOR.API.Port.Port
Imports DALDATOR.API.Life
Imports DALDATOR.API.File
Imports DALDATOR.Api.Algorithm
Imports DALDATOR.Com
Imports DALDATOR.Devices
Imports DALDATOR.Parameters
Imports DALDATOR.AP3.RedLab
#End Region

Namespace AP3

    Public Class AP3Binder
        ''' <summary>
        ''' Shared across all instances, so the handler wiring in the constructor is tied to the
        ''' type rather than to any one AP3Binder; Friend makes it visible across the assembly.
        ''' </summary>
        Friend Shared binitialized As Boolean = False

#Region "dll ap3 import"

#Region "APNDLL_ReadLastErrorMessage"
        ''' <summary>
        ''' Because result is passed ByRef through to RedLab, anything assigned to it there lands in
        ''' the variable of whoever raised the event.
        ''' </summary>
        Shared Sub APNDLL_ReadLastErrorMessage(ByRef result As String, port As String)
            RedLab.AP3DLL_ReadLastErrorMessage(result, port)
        End Sub
#End Region

#Region "APNDLL_ReadAvailablePortCount"
        ''' <summary>
        ''' The count comes back as text in result, not as a return value, and porttype is handed on
        ''' unchanged.
        ''' </summary>
        Shared Sub APNDLL_ReadAvailablePortCount(ByRef result As String, porttype As PORT_TYPE)
            RedLab.APNDLL_ReadAvailablePortCount(result, porttype)
        End Sub

        ''' <summary>
        ''' param_index is declared Long, unlike the Integer indexes of the parameter readers, and
        ''' reaches RedLab unchanged together with porttype.
        ''' </summary>
        Shared Sub APNDLL_ReadAvailablePortByIndex(ByRef result As String, param_index As Long, porttype As PORT_TYPE)
            RedLab.APNDLL_ReadAvailablePortByIndex(result, param_index, porttype)
        End Sub

#End Region

#Region "APNDLL_OpenPort(s)"

        Shared Sub APNDLL_OpenPorts(ByRef result As String,
                                    ByRef foundcnt As Integer,
                                    ByRef openedcnt As Integer,
                                    discport As String,
                                    porttype As PORT_TYPE,
                                    onopenport As OnPortOpenedDelegate)
        End Sub

        Shared Sub APNDLL_ClosePorts(ByRef result As String,
                                    discport As String,
                                    porttype As PORT_TYPE,
                                    onportclosing As OnPortClosingDelegate,
                                    onportclosed As OnPortClosedDelegate,
                                    checkwasopened As Integer)
        End Sub


        ''' <summary>
        ''' Nothing is validated here; port and n go straight to RedLab, and any outcome is reported
        ''' only through result.
        ''' </summary>
        Shared Sub APNDLL_OpenPort(ByRef result As String, port As String, n As Integer)
            RedLab.APNDLL_OpenPort(result, port, n)
        End Sub

        Shared Sub APNDLL_PortOpened(ByRef result As String, port As String)
            Dim opened As Boolean = CBool(RedLab.APNDLL_PortOpened(result, port))
        End Sub

        ''' <summary>
        ''' Both closing callbacks and the checkwasopened flag are handed straight to RedLab; this
        ''' method invokes neither callback itself.
        ''' </summary>
        Shared Sub APNDLL_ClosePort(ByRef result As String, port As String,
                                                            onportclosing As OnPortClosingDelegate,
                                                            onportclosed As OnPortClosedDelegate, checkwasopened As Integer)
            RedLab.APNDLL_ClosePort(result, port, onportclosing, onportclosed, checkwasopened)
        End Sub

#End Region



        ''' <summary>
        ''' Read Param Count
        ''' </summary>
        Shared Sub APNDLL_ReadParamCount(ByRef result As String)
            ' The count arrives as a string in result, so callers that need a number must parse
            ' it.
            RedLab.APNDLL_ReadParamCount(result)

        End Sub
        ''' <summary>
        ''' Read Param Shortname By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamPropertyNameByIndex(ByRef result As String, param_property_index As Integer)
            ' Routes the property-name request to the short-name reader, so both events end in the
            ' same RedLab call and give the same text for a given index.
            APNDLL_ReadParamShortNameByIndex(result, param_property_index)
        End Sub
        ''' <summary>
        ''' Read Param Shortname By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamShortNameByIndex(ByRef result As String, param_property_index As Integer)
            ' The index is passed through unchanged; no range or base is enforced here.
            RedLab.APNDLL_ReadParamShortNameByIndex(result, param_property_index)
        End Sub
        ''' <summary>
        '''  Read Param Fullname By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamFullNameByIndex(ByRef result As String, param_index As Integer)
            RedLab.APNDLL_ReadParamFullNameByIndex(result, param_index)
        End Sub

        ''' <summary>
        ''' Read Param DescriptionByIndex
        ''' </summary>
        Shared Sub APNDLL_ReadParamDescriptionByIndex(ByRef result As String, param_index As Integer)
            RedLab.APNDLL_ReadParamDescriptionByIndex(result, param_index)
        End Sub
        ''' <summary>
        '''   Read Param GroupName By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamGroupNameByIndex(ByRef result As String, param_index As Integer)
            RedLab.APNDLL_ReadParamGroupNameByIndex(result, param_index)
        End Sub

        ''' <summary>
        '''   Read Param Measurable By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamMeasurableByIndex(ByRef result As String, param_index As Integer)
            ' The measurable flag comes back as a string in result, not as a Boolean.
            RedLab.APNDLL_ReadParamMeasurableByIndex(result, param_index)
        End Sub


        ''' <summary>
        '''   Read Param Function By Index
        ''' </summary>
        Shared Sub APNDLL_ReadParamFunctionByIndex(ByRef result As String, param_index As Integer)
            RedLab.APNDLL_ReadParamFunctionByIndex(result, param_index)
        End Sub

        ''' <summary>
        '''   Read Param Mask by PARAM_SHORT_NAME, port, device_address, device_baudrate.
        ''' </summary>
        Shared Sub APNDLL_ReadParamMaskBySettings(ByRef result As String,
                                 parameter_name As String,
                                 val2msk As String,
                                 port As String,
                                 devadr As String,
                                 devbaud As Integer,
                                 senadr As String,
                                 brefreshSensorCount As Integer,
                                 b7BITS As Integer, ponfound As OnDiscoverFoundDelegate)
            ' Unlike APNDLL_ReadParamPropertyBySettings, brefreshSensorCount and b7BITS arrive
            ' here as Integer; they, val2msk and the ponfound callback all reach RedLab unchanged.
            RedLab.APNDLL_ReadParamMaskBySettings(result, parameter_name, val2msk, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound)

        End Sub


        ''' <summary>
        '''   Read Param property by PARAM_SHORT_NAME, port, device_address, device_baudrate.
        '''   Supported properties are: INDEX, SHORTNAME, FULLNAME, DESCRIPTION, UNIT, FACTOR, DIGITS, MINIMUM, MAXIMUM, SIGNED, ACCESSLEVEL, INPUTFORMAT, OUTPUTFORMAT, CYCLIC, MUTABLE, DEFMODE, VISIBLE, ENABLED, GROUPINDEX, GROUPNAME, FUNITINDEX, FUNITNAME, VALUE, DEFVAL, NAME_INDEX_RANGE
        ''' </summary>
        Shared Sub APNDLL_ReadParamPropertyBySettings(ByRef result As String,
                                 param_property As ParameterProperty,
                                 bmaksed As Boolean,
                                 parameter_name As String,
                                 port As String,
                                 devadr As String,
                                 devbaud As Integer,
                                 senadr As String,
                                 brefreshSensorCount As Boolean,
                                 b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate)
            ' All eleven arguments, including the bmaksed flag and the ponfound callback, are
            ' forwarded in the same order, and the chosen property's value comes back as a string
            ' in result.
            RedLab.APNDLL_ReadParamPropertyBySettings(result, param_property, bmaksed, parameter_name, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound)

        End Sub

        ''' <summary>
        '''   Write Param Value by PARAM_SHORT_NAME, port, device_address, device_baudrate.
        ''' </summary>
        Shared Sub APNDLL_WriteParamValBySettings(ByRef result As String,
                                                                     parameter_name As String,
                                                                     newvalue As String,
                                                                     port As String,
                                                                     devadr As String,
                                                                     devbaud As Integer,
                                                                     senadr As String,
                                                                     brefreshSensorCount As Integer,
                                                                     b7BITS As Integer,
                                                                     ponfound As OnDiscoverFoundDelegate,
                                                                     pReloadRequired As Cfg.OnReloadRequiredDelegate, masked As Integer)
            ' Besides the discovery callback, a Cfg.OnReloadRequiredDelegate is forwarded, masked
            ' travels as an Integer flag, and the outcome of the write is reported only through
            ' result.
            RedLab.APNDLL_WriteParamValBySettings(result, parameter_name, newvalue, port, devadr, devbaud, senadr, brefreshSensorCount, b7BITS, ponfound, pReloadRequired, masked)

        End Sub


        ''' <summary>
        '''  Get Image by Settings
        '''                              </summary>
        Public Shared Sub APNDLL_GetImageBySettings(ByRef imagekey As String, ByRef image As Bitmap, port As String, devadr As String, devbaud As Integer, senadr As String, paramname As String, wantedimage As WantedImage)
            ' Both imagekey and image are ByRef, so one call can hand back a key together with the
            ' bitmap for the given device settings, paramname and wantedimage.
            RedLab.APNDLL_GetImageBySettings(imagekey, image, port, devadr, devbaud, senadr, paramname, wantedimage)
        End Sub


        ''' <summary>
        '''  Read List of Parameters that cannot be set in the Configuration
        '''  </summary>
        Shared Sub APNDLL_ReadForbiddenParameters(ByRef li As List(Of String))
            ' The list is passed ByRef, so the callee can either fill the caller's list or assign
            ' a different one.
            RedLab.APNDLL_ReadForbiddenParameters(li)

        End Sub


        ''' <summary>
        ''' The four file-stream handlers pass their args object straight to RedLab; since they
        ''' return nothing, any outcome has to be carried by that object.
        ''' </summary>
        Shared Sub APNDLL_FileStreamLoadBegin(e As FileStreamLoadBeginEventArgs)
            RedLab.APNDLL_FileStreamLoadBegin(e)
        End Sub
        Shared Sub APNDLL_FileStreamLoading(e As FileStreamLoadingEventArgs)
            RedLab.APNDLL_FileStreamLoading(e)
        End Sub
        Shared Sub APNDLL_FileStreamSaveBegin(e As FileStreamSaveBeginEventArgs)
            RedLab.APNDLL_FileStreamSaveBegin(e)
        End Sub
        Shared Sub APNDLL_FileStreamSaving(e As FileStreamSavingEventArgs)
            RedLab.APNDLL_FileStreamSaving(e)

        End Sub

        Shared Sub APNDLL_PreDiscover(ByRef devcnt As Integer,
                                            ByVal devmax As Integer,
                                            ByVal discport As String,
                                            ByVal porttype As DALDATOR.API.Port.Port.PORT_TYPE,
                                            ByVal discAdr As Integer,
                                            ByVal discbaud As Integer,
                                            ByVal brefreshSensorCount As Integer,
                                            ByVal b7Bits As Integer,
                                            ByVal ondiscbegin As DALDATOR.API.Discover.DiscoverModule.OnDiscoverBeginDelegate,
                                            ByVal ondiscprogressed As DALDATOR.API.Discover.DiscoverModule.OnDiscoverProgressedDelegate,
                                            ByVal ondiscfound As DALDATOR.API.Discover.DiscoverModule.OnDiscoverFoundDelegate,
                                            ByVal ondisccompleted As DALDATOR.API.Discover.DiscoverModule.OnDiscoverCompletedDelegate,
                                            ByVal onportopened As OnPortOpenedDelegate,
                                            ByVal onportclosing As OnPortClosingDelegate,
                                            ByVal onportclosed As OnPortClosedDelegate
                                            )
            ' Only devcnt and the found and progressed callbacks are passed on; the port, address,
            ' baud, flag and port-callback arguments are not forwarded, so the scope of the search
            ' is left to RedLab.
            AP3DLL_DiscoverAll(devcnt, ondiscfound, ondiscprogressed)

        End Sub


        ''' <summary>
        ''' Raises a progress event before the found event so the listener can cancel. It returns
        ''' False without calling ondiscfound when the progress handler set CancelDiscover, and
        ''' otherwise reports the device and returns True. With no progress callback the found
        ''' callback always runs; ondiscfound itself must not be Nothing, since it is invoked
        ''' without a check.
        ''' </summary>
        Shared Function AP3DLL_RaiseDiscoverFound(ByVal e As DiscoverFoundEventArgs,
                                ondiscfound As OnDiscoverFoundDelegate,
                                ondiscprogressed As OnDiscoverProgressedDelegate) As Boolean
            If Not ondiscprogressed Is Nothing Then
                Dim evdp As New DiscoverProgressedEventArgs(0, 100, 99) '' we assume we are here in the last percent ... 
                ondiscprogressed(evdp)
                ' The flag is read after the call because the handler cancels by setting
                ' CancelDiscover on the same args object it was given.
                If evdp.CancelDiscover Then Return False
            End If
            ondiscfound(e)
            Return True
        End Function

        Shared Sub AP3DLL_DiscoverAll(ByRef devcnt As Integer, ondiscfound As OnDiscoverFoundDelegate,
                                      ondiscprogressed As OnDiscoverProgressedDelegate)

            ' devcnt is ByRef all the way, so the count set in RedLab flows back through
            ' APNDLL_PreDiscover to the event raiser.
            RedLab.AP3DLL_DiscoverAll(devcnt, ondiscfound, ondiscprogressed)

        End Sub
#End Region

        ''' <summary>
        ''' Attaching the Shared handlers only while binitialized is False keeps a second AP3Binder
        ''' from subscribing them again; without that guard, every construction would add another
        ''' copy and each event would reach RedLab once per instance.
        ''' </summary>
        Public Sub New()
            If Not binitialized Then
                binitialized = CBool(DALDATOR.MySettings.DllAp3Settings.__binder)
                binitialized = True
                ' APNDLL_PreDiscover is attached here instead of AP3DLL_DiscoverAll because the
                ' handler has to accept the event's full port, address and callback argument list.
                AddHandler DALDATOR.API.Discover.DiscoverModule.AP3DLL_Discover, AddressOf APNDLL_PreDiscover
                AddHandler DALDATOR.API.Port.Port.AP3DLL_ClosePort, AddressOf APNDLL_ClosePort
                AddHandler DALDATOR.API.Port.Port.AP3DLL_ClosePorts, AddressOf APNDLL_ClosePorts
                AddHandler DALDATOR.API.Port.Port.AP3DLL_OpenPort, AddressOf APNDLL_OpenPort
                AddHandler DALDATOR.API.Port.Port.AP3DLL_OpenPorts, AddressOf APNDLL_OpenPorts
                AddHandler DALDATOR.API.Port.Port.AP3DLL_PortOpened, AddressOf APNDLL_PortOpened
                AddHandler DALDATOR.API.Port.Port.AP3DLL_ReadAvailablePortCount, AddressOf APNDLL_ReadAvailablePortCount
                AddHandler DALDATOR.API.Port.Port.AP3DLL_ReadAvailablePortByIndex, AddressOf APNDLL_ReadAvailablePortByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamPropertyBySettings, AddressOf APNDLL_ReadParamPropertyBySettings
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_WriteParamValBySettings, AddressOf APNDLL_WriteParamValBySettings
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamCount, AddressOf APNDLL_ReadParamCount
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamPropertyNameByIndex, AddressOf APNDLL_ReadParamPropertyNameByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamShortNameByIndex, AddressOf APNDLL_ReadParamShortNameByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamFullNameByIndex, AddressOf APNDLL_ReadParamFullNameByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamDescriptionByIndex, AddressOf APNDLL_ReadParamDescriptionByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamGroupNameByIndex, AddressOf APNDLL_ReadParamGroupNameByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamFunctionByIndex, AddressOf APNDLL_ReadParamFunctionByIndex
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamMeasurableByIndex, AddressOf APNDLL_ReadParamMeasurableByIndex
                AddHandler DALDATOR.API.Err.Err.AP3DLL_ReadLastErrorMessage, AddressOf APNDLL_ReadLastErrorMessage
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadParamMaskBySettings, AddressOf APNDLL_ReadParamMaskBySettings
                AddHandler DALDATOR.API.Image.Image.AP3DLL_GetImageBySettings, AddressOf APNDLL_GetImageBySettings
                AddHandler DALDATOR.API.Parameter.Parameter.AP3DLL_ReadForbiddenParameters, AddressOf APNDLL_ReadForbiddenParameters
                AddHandler DALDATOR.API.File.File.AP3DLL_FileStreamLoadBegin, AddressOf APNDLL_FileStreamLoadBegin
                AddHandler DALDATOR.API.File.File.AP3DLL_FileStreamLoading, AddressOf APNDLL_FileStreamLoading
                AddHandler DALDATOR.API.File.File.AP3DLL_FileStreamSaveBegin, AddressOf APNDLL_FileStreamSaveBegin
                AddHandler DALDATOR.API.File.File.AP3DLL_FileStreamSaving, AddressOf APNDLL_FileStreamSaving
                ' Logged only on the pass that attaches the handlers.
                DALDATOR.MyLogger.DllApiDebugger.WriteLine("DALDATOR.AP3.DLL binded ...")
            End If
        End Sub


#Region "class definitions"
        ''' <summary>
        ''' Abstract contract for a parameter object: subclasses supply every value, ToString
        ''' together with DebuggerDisplay makes the debugger show the short name, and
        ''' DebuggerNonUserCode lets the debugger step over its members.
        ''' </summary>
        <DebuggerNonUserCode>
        <DebuggerDisplay("{ToString}")>
        MustInherit Class DaldatorCompatibleParameter
            ''' <summary>
            ''' Takes the sensor address and masked flag per call, alongside the senadr and Masked
            ''' properties, and returns Object, so callers must cast to whatever type the requested
            ''' property needs.
            ''' </summary>
            Public MustOverride Function ReadPropertyValue(senadr As String, prop As ParameterProperty, masked As Boolean) As Object

            ''' <summary>
            ''' Friend, so only code inside this assembly can read the address, even through a
            ''' public subclass.
            ''' </summary>
            Friend MustOverride ReadOnly Property senadr As String


            ''' <summary>
            ''' Masked and Value are the only read-write properties; every other property is
            ''' read-only.
            ''' </summary>
            Public MustOverride Property Masked As Boolean
            Public MustOverride ReadOnly Property ShortName As String
            Public MustOverride ReadOnly Property FullName As String
            Public MustOverride ReadOnly Property Description As String
            Public MustOverride ReadOnly Property GroupName As String
            Public MustOverride ReadOnly Property Measurable As Boolean
            ''' <summary>
            ''' Function and ReadOnly are VB keywords, so the brackets are needed to use them as
            ''' property names.
            ''' </summary>
            Public MustOverride ReadOnly Property [Function] As String
            Public MustOverride ReadOnly Property Index As Integer
            Public MustOverride ReadOnly Property Digits As Integer
            Public MustOverride ReadOnly Property Factor As Single
            Public MustOverride ReadOnly Property Signed As Boolean
            Public MustOverride ReadOnly Property Unit As String
            Public MustOverride Property Value As String
            Public MustOverride ReadOnly Property Minimum As String
            Public MustOverride ReadOnly Property Maximum As String
            Public MustOverride ReadOnly Property Visible As Boolean
            Public MustOverride ReadOnly Property Enabled As Boolean
            Public MustOverride ReadOnly Property [ReadOnly] As Boolean
            Public MustOverride ReadOnly Property Supported As Boolean
            Public MustOverride ReadOnly Property Type As Integer

            Public Overrides Function ToString() As String
                ' With a single placeholder the result is just the short name; a Nothing ShortName
                ' formats to an empty string rather than throwing.
                Return String.Format("{0}", Me.ShortName)
            End Function
        End Class


#End Region

    End Class

End Namespace
