' Shared constants for the API: bit flags that pick parameter properties, data type codes, default
' port and device settings, discovery selector values, serial timing values and status marker
' strings. Every member is a compile-time constant, so callers read these values and none of them
' can be changed at run time.
Namespace API.Cons
    Public Module Cons

        Public Const bExcel As Boolean = True

#Region "PARAM_PROPERTY_ consts used for ParamList (all Protocols)"
        ''' <summary>
        ''' Each PARAM_PROPERTY_ value is a distinct power of two, so several can be combined with
        ''' Or into one mask and tested with And; for example NAM Or VAL gives 6, and 6 And VAL is
        ''' nonzero.
        ''' </summary>
        Public Const PARAM_PROPERTY_MSK As Integer = 1
        Public Const PARAM_PROPERTY_NAM As Integer = 2
        Public Const PARAM_PROPERTY_VAL As Integer = 4
        Public Const PARAM_PROPERTY_MIN As Integer = 8
        Public Const PARAM_PROPERTY_MAX As Integer = 16
        Public Const PARAM_PROPERTY_UNI As Integer = 32
        Public Const PARAM_PROPERTY_TYP As Integer = 64
        Public Const PARAM_PROPERTY_FAC As Integer = 128

        Public Const PARAM_PROPERTY_DIG As Integer = 256
        Public Const PARAM_PROPERTY_SIG As Integer = 512
        Public Const PARAM_PROPERTY_MAS As Integer = 1024

        Public Const PARAM_PROPERTY_SUP As Integer = 2048
        Public Const PARAM_PROPERTY_VIS As Integer = 4096
        Public Const PARAM_PROPERTY_ENA As Integer = 8192
        Public Const PARAM_PROPERTY_RDO As Integer = 16384

        ''since 1.1.0, dont mix this prop with others, handled separately in Paramlist()
        Public Const PARAM_PROPERTY_FNM As Integer = 32768

        Public Const PARAM_PROPERTY_DES As Integer = 65536

        ''' <summary>
        ''' REQ is 2^17, the eighteenth flag counting up from MSK = 1. The next flag added would be
        ''' 262144.
        ''' </summary>
        Public Const PARAM_PROPERTY_REQ As Integer = 131072

        ''must be increased by 1 with each appended element
        Public Const PARAM_PROPERTY_COUNT As Integer = 18
#End Region

#Region "Methods for Options Syntax Check"

        ''' <summary>
        ''' Numeric type codes, each paired with a three-letter code further down (0 with INT, 1
        ''' with FLT, 2 with STR); a new type needs both forms.
        ''' </summary>
        Public Const TYPE_INT As Integer = 0
        Public Const TYPE_FLT As Integer = 1
        Public Const TYPE_STR As Integer = 2

        Public Const TYPE_INT_STR As String = "INT"
        Public Const TYPE_FLT_STR As String = "FLT"
        Public Const TYPE_STR_STR As String = "STR"

#End Region

        Public Const brefreshSensorCount As Integer = 1
        Public Const b7BITS As Integer = 0

        Public Const senadr As String = ""
        Public Const devadr As String = "00"
        Public Const devbaud As Integer = 19200
        Public Const senno As Integer = 0
        ''' <summary>
        ''' False is stored here as an Integer, so the value is 0.
        ''' </summary>
        Public Const getREQ As Integer = False
        Public Const portname As String = ""
        Public Const temp_name As String = "temp"
        Public Const pyrfile As String = ""

        Public Const bmasked As Integer = 1
        Public Const param_property As Integer = 4

        ''not only for one protocol but for all protocols

        Public Const DISC_ADR_BROADCAST As Integer = 99
        ''' <summary>
        ''' Text form of DISC_ADR_BROADCAST; the two must keep the same value.
        ''' </summary>
        Public Const DISC_ADR_BROADCAST_STR As String = "99"
        ''' <summary>
        ''' 100 and 101 sit above the broadcast value 99, so these selectors never equal it.
        ''' </summary>
        Public Const DISC_ADR_ALL As Integer = 100
        Public Const DISC_ADR_ADR As Integer = 101

        ''' <summary>
        ''' -1 selects all baud rates and cannot clash with a real rate such as devbaud's 19200.
        ''' </summary>
        Public Const DISC_BAUD_ALL As Integer = -1

        Public Const DISC_DEVMAX As Integer = 32 '' 8 stück reichen nicht mehr aus 

        Public Const DISC_ALLPORTS As String = ""

#Region "DLL Disc Standard EVENT handler from not protocoll specific modules to be rerouted!"
        ''' <summary>
        ''' Without an As clause, a constant set to Nothing is typed Object and holds no handler;
        ''' those set to 0 are typed Integer.
        ''' </summary>
        Public Const ponportopened = Nothing
        Public Const ponportclosing = Nothing
        Public Const ponportclosed = Nothing
        Public Const ponbegin = Nothing

        Public Const ponfound = 0
        Public Const ponpyrsaveload = 0
        Public Const ponprogpress = Nothing
        Public Const pondiscfound = Nothing
        Public Const poncompleted = Nothing
#End Region

        ''port name where one shall start to search for disc.
        Public Const discport As String = ""

        Public Const onopenport As Integer = 0
        Public Const oncloseport As Integer = 0


#Region "blb layer counter"
        Public Const devfound As Integer = 0
        Public Const sencnt As Integer = 0

        Public Const psngdev As Integer = 0

#End Region


#Region "VISUM Devices"

        Public Const OnDiscBegin = Nothing
        Public Const OnDiscProgressed = Nothing
        Public Const OnDiscFound = Nothing

        Public Const OnDiscCompleted = Nothing

        Public Const OnPortOpened = Nothing
        Public Const OnPortClosing = Nothing
        Public Const OnPortClosed = Nothing

        ''non defined value as signal (-1)
        Public Const TOUT_DEPENDING_OF_BAUD As Integer = -1


        Public Const emptyupp As String = ""


        ''End of Message sign
        Public Const CarriageReturn As Byte = &HD


        ''in ms
        Public Const READTOUT As Integer = 1000 ''ms wait for answer
        ''' <summary>
        ''' Used as a 0/1 switch, like bmasked and brefreshSensorCount.
        ''' </summary>
        Public Const READCHARWISE As Integer = 1


        Public Const anslen As Integer = 0


        ''' <summary>
        ''' Marker strings kept apart from normal text; each ends in question marks.
        ''' </summary>
        Public Const LOADREQUIRED As String = "Settings??"
        Public Const READFAILED As String = "ARGS??"
        Public Const UNKNOWNDRV As String = "DRV?"

        ''STANDARD PARAM file name for all sensor
        Public Const STANDARD_CFG_FILE As String = "STANDARD.CFG"

#End Region

    End Module
End Namespace
