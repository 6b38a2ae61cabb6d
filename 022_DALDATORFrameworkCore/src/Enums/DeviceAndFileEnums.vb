Namespace Enums

#Region "Communication - Interfaces"

    ''' <summary>
    ''' Beschriebt den RectangleBorderStyle einer Zeichen Fläche
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RectangleBorderStyle
        None
        NorthWest
        NorthEast
        SouthWest
        SouthEast
    End Enum

    ''' <summary>
    ''' Defines Access when Communication Interfaces aktive
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' ACTIVITY is built from 016_DALDATORCore/src/Enums/ACTIVITY.vb
    Public Enum ACTIVITY
        ''' <summary>
        ''' The values are bits and can be combined, for example Reading Or Value = 18. The value 1
        ''' is not assigned to any member.
        ''' </summary>
        None = 0
        Value = 2
        Min = 4
        Max = 8
        Reading = 16
        Writing = 32
    End Enum
#End If

    ''' <summary>
    ''' None is 0, so an unset coding reads as None.
    ''' </summary>
#If False Then ' CODING is built from 016_DALDATORCore/src/Enums/CODING.vb
    Public Enum CODING
        None
        [String]
        Dec
        Hex
    End Enum
#End If

    ''' <summary>
    ''' Describes the different Commands
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' COMMAND is built from 016_DALDATORCore/src/Enums/COMMAND.vb
    Public Enum COMMAND
        ''' <summary>
        ''' The member names are kept as they stand, and ToString returns them, for example "v19".
        ''' [me] needs brackets because Me is a Visual Basic keyword.
        ''' </summary>
        None
        v19
        em
        ms
        pa
        su
        st
        vs
        na
        [me]
    End Enum
#End If

    ''' <summary>
    ''' The bracketed names are Visual Basic keywords or type names.
    ''' </summary>
#If False Then ' DataType is built from 016_DALDATORCore/src/Enums/DataType.vb
    Public Enum DataType
        None
        [Boolean]
        [Integer]
        [Enum]
        [String]
    End Enum
#End If

    ''' <summary>
    ''' Boolean als Enum
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' Boolean is built from 016_DALDATORCore/src/Enums/Boolean.vb
    Public Enum [Boolean]
        ''' <summary>
        ''' True is 1 here, but CInt of a Visual Basic Boolean True gives -1, which is no member.
        ''' Convert a Boolean with If(b, [True], [False]), not by casting its number.
        ''' </summary>
        [False] = 0
        [True] = 1
    End Enum
#End If

    ''' <summary>
    ''' Größen Einheiten in Byte
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' ByteUnit is built from 016_DALDATORCore/src/Enums/ByteUnit.vb
    Public Enum ByteUnit
        ''' <summary>
        ''' Each unit is 1024 times the one before it. For example 3 * MByte = 3145728. 2 * GByte
        ''' exceeds Integer.MaxValue, so multiply as Long.
        ''' </summary>
        [Byte] = 1
        KByte = 1024
        MByte = 1048576
        GByte = 1073741824
    End Enum
#End If

#End Region

#Region "Devices"

#Region "General"

    ''' <summary>
    ''' Possible Device Types
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' DeviceType is built from 016_DALDATORCore/src/Enums/DeviceSettings.vb
    Public Enum DeviceType
        ''' <summary>
        ''' None is 0, the default of an unset device type.
        ''' </summary>
        None
        Pyrom
        DA6000
        PI6000
        IO
    End Enum
#End If

    ''' <summary>
    ''' Device Kennungen
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' DEVICE is built from 016_DALDATORCore/src/Enums/DEVICE.vb
    Public Enum DEVICE
        ''' <summary>
        ''' The numbers are set explicitly and are not contiguous. IN5_plus = 70 is listed last, but
        ''' Enum.GetValues returns values sorted, which places it before IS_IGA_320 = 74.
        ''' </summary>
        None = 0
        xxx12er = 10
        ISR6 = 25
        IS6 = 26
        IGA_320_23 = 56
        IS_IGA_320 = 74
        PI6000 = 81
        PI6000N = 82
        ISR320 = 83
        T_400 = 87
        IN5_plus = 70
    End Enum
#End If

    ''' <summary>
    ''' Device Kennungen
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' Devices is built from 016_DALDATORCore/src/Enums/Devices.vb
    Public Enum Devices
        ''' <summary>
        ''' There is no 0 member, so a default-valued variable has no name and ToString gives "0".
        ''' The numbers 25, 26, 56, 74, 81, 82, 83 and 87 match those in DEVICE.
        ''' </summary>
        ISR6 = 25
        IS6_IGA6 = 26
        IGA6µ23 = 27
        IGAR6 = 28
        IGAR320 = 90
        IGA_320µ23 = 56
        IGA_140µ23 = 65
        IS_IGA_320 = 74
        IN2000 = 77
        IN_6_PL2_plus = 78
        IN6µ78 = 79
        PI6000 = 81
        PI6000N = 82
        ISR320 = 83
        Pulsar4Advanced = 84
        T_400 = 87
        Pulsar4Simple = 88
    End Enum
#End If

    ''' <summary>
    ''' Beschreibt mögliche Device Settings
    ''' </summary>
    ''' <remarks>Gehört in das Comm. und nicht hier her dann kann auch "Terminal" hurausgenommen werden</remarks>
#If False Then ' DeviceSettings is built from 016_DALDATORCore/src/Enums/DeviceSettings.vb
    Public Enum DeviceSettings
        ''' <summary>
        ''' The implicit values give None 0, BaudRate 1 and Address 2. Terminal is set to 4, so the
        ''' three settings are distinct bits.
        ''' </summary>
        None
        BaudRate
        [Address]
        [Terminal] = 4
    End Enum
#End If

    ''' <summary>
    ''' Possible Baud Rates
    ''' </summary>
    ''' <remarks>Can be set only</remarks>
#If False Then ' Baudrate is built from 016_DALDATORCore/src/Enums/Baudrate.vb
    Public Enum Baudrate
        ''' <summary>
        ''' Each member's value is the rate itself, so CInt(Baudrate.Bd19200) = 19200, the same as
        ''' DefaultBaudRate.
        ''' </summary>
        Bd1200 = 1200
        Bd2400 = 2400
        Bd4800 = 4800
        Bd9600 = 9600
        Bd19200 = 19200
        Bd38400 = 38400
        Bd57600 = 57600
        Bd115200 = 115200
        Bd230400 = 230400
        Bd460800 = 460800
        Bd921600 = 921600
        Bd1000000 = 1000000
        Bd1500000 = 1500000
        Bd2250000 = 2250000
        Bd4500000 = 4500000
    End Enum
#End If

    ''' <summary>
    ''' Possible Addresses  
    ''' </summary>
    ''' <remarks> Can be filled only by Code</remarks>
#If False Then ' Address is built from 016_DALDATORCore/src/Enums/Address.vb
    Public Enum Address
        ''' <summary>
        ''' Add00 to Add99 take the values 0 to 99 in order, so the digits in the name equal the
        ''' value, for example CInt(Add42) = 42. Inserting or removing a member breaks this.
        ''' </summary>
        Add00
        Add01
        Add02
        Add03
        Add04
        Add05
        Add06
        Add07
        Add08
        Add09
        Add10
        Add11
        Add12
        Add13
        Add14
        Add15
        Add16
        Add17
        Add18
        Add19
        Add20
        Add21
        Add22
        Add23
        Add24
        Add25
        Add26
        Add27
        Add28
        Add29
        Add30
        Add31
        Add32
        Add33
        Add34
        Add35
        Add36
        Add37
        Add38
        Add39
        Add40
        Add41
        Add42
        Add43
        Add44
        Add45
        Add46
        Add47
        Add48
        Add49
        Add50
        Add51
        Add52
        Add53
        Add54
        Add55
        Add56
        Add57
        Add58
        Add59
        Add60
        Add61
        Add62
        Add63
        Add64
        Add65
        Add66
        Add67
        Add68
        Add69
        Add70
        Add71
        Add72
        Add73
        Add74
        Add75
        Add76
        Add77
        Add78
        Add79
        Add80
        Add81
        Add82
        Add83
        Add84
        Add85
        Add86
        Add87
        Add88
        Add89
        Add90
        Add91
        Add92
        Add93
        Add94
        Add95
        Add96
        Add97
        Add98
        Add99
    End Enum
#End If

#End Region

#Region "Analog Electron"

#Region "Outputs"

    ''' <summary>
    ''' LutCalMode
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' LutCalMode is built from 016_DALDATORCore/src/Enums/LutCalMode.vb
    Public Enum LutCalMode
        TDepS = 0
        SDepT = 1
    End Enum
#End If

    ''' <summary>
    ''' The values are bits for combining, for example Unit Or Calibration = 129.
    ''' </summary>
#If False Then ' LutCriticalParam is built from 016_DALDATORCore/src/Enums/LutCriticalParam.vb
    Public Enum LutCriticalParam
        None = 0
        Unit = 1
        SpotBrightness = 2
        SpotTemperature = 4
        SetEmissivityXFnc = 8
        ChipBrightness = 16
        Items = 32
        Item = 64
        Calibration = 128
        Index = 256
        STpoint = 512
    End Enum
#End If

#If False Then ' LutLoadMode is built from 016_DALDATORCore/src/Enums/LutLoadMode.vb
    Public Enum LutLoadMode
        None
        FromFile
        FromABCD
    End Enum
#End If

    ''' <summary>
    ''' Maximalwert des ADC je nach Bit Auflösung
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' AdcBitType is built from 016_DALDATORCore/src/Enums/AdcBitType.vb
    Public Enum AdcBitType
        ''' <summary>
        ''' Each value is the largest count at that resolution, 2^n - 1. A 12-bit ADC gives 4095 and
        ''' a 16-bit ADC gives 65535, so the number of steps is the value + 1.
        ''' </summary>
        x12Bit = 4095
        x16Bit = 65535
    End Enum
#End If

    ''' <summary>
    ''' Describes the possible Analog Outputs of any Device
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' AnalogOutput is built from 016_DALDATORCore/src/Enums/AnalogOutput.vb
    Public Enum AnalogOutput
        ''' <summary>
        ''' None takes 0 here, so Ao_0_20 is 1 and Ao_4_20 is 2. In AnalogOutputRangeOption the same
        ''' names are 0 and 1, so casting between the two by number shifts by one.
        ''' </summary>
        None
        Ao_0_20
        Ao_4_20
    End Enum
#End If

    ''' <summary>
    ''' für Devices die verschiedene Ao_Mode haben kann
    ''' </summary>
    ''' <remarks>Nur um die Code lesbarkeit zu erhöhen Casten oder so ...</remarks>
#If False Then ' AnalogOutputRangeOption is built from 016_DALDATORCore/src/Enums/AnalogOutputRangeOption.vb
    Public Enum AnalogOutputRangeOption
        Ao_0_20
        Ao_4_20
    End Enum
#End If

    ''' <summary>
    ''' Beschriebt die AO Mode Values auf 1 Output -> VALUE denen man einsetllen kann 
    ''' </summary>
    ''' <remarks>Für Devices wo nur einzelne Werte bekannt sind</remarks>
#If False Then ' AnalogSingleValue is built from 016_DALDATORCore/src/Enums/AnalogSingleValue.vb
    Public Enum AnalogSingleValue
        Ao_00mA
        Ao_04mA
        Ao_20mA
    End Enum
#End If

#End Region

#End Region

#End Region

#Region "Drawing"
    ''' <summary>
    ''' Each member is a single bit. The highest member, F31, is 2^30; 2^31 would need the Integer
    ''' sign bit.
    ''' </summary>
#If False Then ' FLAGs is built from 016_DALDATORCore/src/Enums/FLAGs.vb
    Public Enum FLAGs
        None = 0
        F1 = 1
        F2 = 2
        F3 = 4
        F4 = 8
        F5 = 16
        F6 = 32
        F7 = 64
        F8 = 128
        F9 = 256
        F10 = 512
        F11 = 1024
        F12 = 2048
        F13 = 4096
        F14 = 8192
        F15 = 16384
        F16 = 32768
        F17 = 65536
        F18 = 131072
        F19 = 262144
        F20 = 524288
        F21 = 1048576
        F22 = 2097152
        F23 = 4194304
        F24 = 8388608
        F25 = 16777216
        F26 = 33554432
        F27 = 67108864
        F28 = 134217728
        F39 = 268435456
        F30 = 536870912
        F31 = 1073741824
    End Enum
#End If

    ''' <summary>
    ''' Achsen Auswahl
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' Axis is built from 016_DALDATORCore/src/Enums/Axis.vb
    Public Enum Axis
        ''' <summary>
        ''' XY is 2, not X Or Y (which would be 1), so Axis values cannot be combined as bits.
        ''' </summary>
        X = 0
        Y = 1
        XY = 2
    End Enum
#End If


#End Region

#Region "DevicesEx"


    ''' <summary>
    ''' Beschriebt ob ein Feld einen Enum, eine Bool oder Zahl beinhaltet
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' AvgMode is built from 016_DALDATORCore/src/Enums/AvgMode.vb
    Public Enum AvgMode

        ''' <summary>
        ''' Each filter member's value equals the number in its name, for example Filter15nd = 15.
        ''' Standard11nd is 11.
        ''' </summary>
        SamplingInterval = 1
        DisplayInterval = 2

        Standard11nd = 11
        Filter05nd = 5
        Filter10nd = 10
        Filter15nd = 15
        Filter20nd = 20
        Filter25nd = 25
        Filter30nd = 30
    End Enum
#End If

    ''' <summary>
    ''' Um filter zu auzuwählen für die darstellung
    ''' </summary>
#If False Then ' FilterOrdnung is built from 016_DALDATORCore/src/Enums/FilterOrdnung.vb
    Public Enum FilterOrdnung
        ''' <summary>
        ''' None is -1, so a default-valued variable of 0 has no name. Filter11Stnrd is listed first
        ''' but sorts after Filter10nd by value.
        ''' </summary>
        None = -1

        Filter11Stnrd = 11
        Filter01nd = 1
        Filter02nd = 2
        Filter03nd = 3
        Filter04nd = 4

        Filter05nd = 5
        Filter10nd = 10
        Filter15nd = 15
        Filter20nd = 20
        Filter25nd = 25
        Filter30nd = 30
    End Enum
#End If

#End Region


#Region "Filer"

#Region "Enums"

    ''' <summary>
    ''' The values are bits 1, 2 and 4, so operations can be combined with Or.
    ''' </summary>
#If False Then ' FilecoreName is built from 016_DALDATORCore/src/Enums/FilecoreName.vb
    Friend Enum FilecoreName
        SAVE = 1
        SAVEAS = 2
        OPEN = 4
    End Enum
#End If

#End Region

#Region "COMMENTED"
    'Containing all files, requested by a DALDATOR - Control
#End Region

#End Region

#Region "Files und Extentionen"

#Region "Enums"

    ''' <summary>
    ''' Unknown is 0, the default of an unset format. The remaining values follow listing order, so
    ''' reordering renumbers them.
    ''' </summary>
#If False Then ' FileFormat is built from 016_DALDATORCore/src/Enums/FileFormat.vb
    Public Enum FileFormat

        ''' <summary>
        ''' Unknow Extention can't be created
        ''' </summary>
        ''' <remarks></remarks>
        Unknown

        ''' <summary>
        ''' *.i14 = i12New
        ''' </summary>
        ''' <remarks></remarks>
        Raw

        ''' <summary>
        ''' Avi Diven with MSMPEG4v2
        ''' </summary>
        ''' <remarks></remarks>
        MsMPEG4v3

        ''' <summary>
        ''' *.Thermo own Implementation
        ''' </summary>
        ''' <remarks></remarks>
        Thermo

        ''' <summary>
        ''' *.avi = *.Thermo
        ''' </summary>
        ''' <remarks></remarks>
        TheSameAsFileExtention

        ''' <summary>
        ''' *.i12 = i12Old
        ''' </summary>
        ''' <remarks></remarks>
        i12New

        i12Old


    End Enum
#End If

    ''' <summary>
    ''' Unknown is 0 and All is 1. The rest follow listing order.
    ''' </summary>
#If False Then ' FileExtention is built from 016_DALDATORCore/src/Enums/FileExtention.vb
    Public Enum FileExtention
        Unknown
        All
        RoiProj
        Avi
        TiR
        TiD
        Zip
        Exe

        ''' <summary>
        ''' *.i14 = i12New
        ''' </summary>
        ''' <remarks></remarks>
        i12

        ''' <summary>
        ''' *.i12 = i12Old
        ''' </summary>
        ''' <remarks></remarks>
        i14
    End Enum
#End If


    ''' <summary>
    ''' Übergibt die RequestResult von Funktionen die apr property einen Pfad mit FileName oder Fodler Zurückliefern.
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' FileRequestResult is built from 016_DALDATORCore/src/Enums/FileRequestResult.vb
    Public Enum FileRequestResult
        ''' <summary>
        ''' Bedeutet daß der User keinen Pfad selektiert hat
        ''' </summary>
        ''' <remarks></remarks>
        UserCanceled = 0

        ''' <summary>
        ''' Enthält einen Header den der User bestätigt was ausdrückt daß ein gültiger pfad in .Info.Value vorhanden ist.
        ''' </summary>
        ''' <remarks></remarks>
        Ok = -1
    End Enum
#End If

#End Region

#Region "Frame Record"

    ''' <summary>
    ''' Each name gives width x height, but the values are 0 to 4, not pixel counts.
    ''' </summary>
#If False Then ' FrameSize is built from 016_DALDATORCore/src/Enums/FrameSize.vb
    Public Enum FrameSize
        f320x240
        f640x240
        f640x480
        f720x240
        f720x480
    End Enum
#End If

    ''' <summary>
    ''' Grabber Mode for MatroxImageGrabber
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' GrabberMode is built from 016_DALDATORCore/src/Enums/GrabberMode.vb
    Public Enum GrabberMode
        ''' <summary>
        ''' Sychronious Capture Mode
        ''' </summary>
        ''' <remarks></remarks>
        Sync
        ''' <summary>
        ''' ASychronious Capture Mode
        ''' </summary>
        ''' <remarks></remarks>
        Async
    End Enum
#End If

    ''' <summary>
    ''' RGB Kamera Typen die behandelt werden könen bei Grabber Mode von Controls
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RgbConvert

        ''' <summary>
        ''' RGB Mode aus ist
        ''' </summary>
        ''' <remarks></remarks>
        None = 0

        ''' <summary>
        ''' RGB Kamera welche RGGB bezieht Sich auf PixelFormat im uray Beispiel - redFirstAndGreenNext
        ''' </summary>
        ''' <remarks></remarks>
        RedfirstAndGreenNext

        ''' <summary>
        ''' RGB Kamera welche GRRG bezieht Sich auf PixelFormat im uray Beispiel - greenFirstandRedNext
        ''' </summary>
        ''' <remarks></remarks>
        GreenfirstAndRedNext

        ''' <summary>
        ''' RGB Kamera welche BGGR bezieht Sich auf PixelFormat im uray Beispiel - blueFirstandGreenNext
        ''' </summary>
        ''' <remarks></remarks>
        BluefirstAndGreenNext

        ''' <summary>
        ''' RGB Kamera welche GGRB bezieht Sich auf PixelFormat im uray Beispiel - greenFirstAndBlueNExt
        ''' </summary>
        ''' <remarks></remarks>
        GreenFirstAndBlueNExt

        ''' <summary>
        ''' RGB Kamera welche noch gar nicht bestimmt ist 
        ''' </summary>
        ''' <remarks></remarks>
        None2

    End Enum


#End Region

#Region "ImagingSource"

    ''' <summary>
    ''' The values are bits, except None at 0, so several copy modes can be combined with Or.
    ''' </summary>
#If False Then ' BitmapCopyMode is built from 016_DALDATORCore/src/Enums/BitmapCopyMode.vb
    Public Enum BitmapCopyMode
        None = 0
        Marshel = 1

        ''' <summary>
        ''' to be used to Paint Rois, Rectangles & Images in Frame - not Good: GDI performace Problem
        ''' </summary>
        ''' <remarks>CreateGraphics is needed on every Call and the Creation of a Graphics take a lot of Resources</remarks>
        Graphics = 2

        ''' <summary>
        ''' to be used to Show Data on DisplayControls
        ''' </summary>
        ''' <remarks>the DisplayControl will handle the Data as OriginalData Allways</remarks>
        NewBitmap = 4

        ''' <summary>
        ''' to calculate, store or Buffer Data
        ''' </summary>
        ''' <remarks>take care of the actual size of the Bitmap</remarks>
        ByteArray = 8

        ''' <summary>
        ''' to Paint Rois, Rectangles & Images in Frame  - not Good: GDI performace Problem
        ''' </summary>
        ''' <remarks>All Frames using the Graphics from PictureBox</remarks>
        DrawFrame = 16

    End Enum
#End If

#End Region

#Region "Matrox"

    ''' <summary>
    ''' Grabbing Files
    ''' </summary>
    ''' <remarks></remarks>
#If False Then ' FrameRecordCodec is built from 016_DALDATORCore/src/Enums/FrameRecordCodec.vb
    Public Enum FrameRecordCodec

        ''' <summary>
        ''' The values follow listing order: Avi_FLV1 0, Avi_MPEG2 2, Raw 6, Thermo 9. Inserting a
        ''' member shifts every value after it.
        ''' </summary>
        Avi_FLV1
        Avi_H263P

        ''' <summary>
        ''' .avi MPEG2 CodecName for .avi creation
        ''' <para>@ 16: 9 - 544x480 @ 10 fps</para>
        ''' </summary>
        ''' <remarks></remarks>
        Avi_MPEG2

        ''' <summary>
        ''' DX50    MPEG-4 Video (aka DivX)
        ''' (ffdshow MPEG-4 codec): DIVX, DX50
        ''' XVID    XVID_VfW MPEG-4 Video (aka XviD)  : XVID, XVIX
        ''' MP4V    Microsoft MPEG-4 Video Codec V1: MP4V
        ''' DIV1    Microsoft MPEG-4 Video Codec V1: DIV1
        ''' M4S2    Microsoft MPEG-4 Video Codec V2: M4S2, MP4S
        ''' 3IVD    3ivx MPEG-4 Video (aka 3ivx)
        ''' DIV3    DivX Low-Motion: DIV3, DIV4
        ''' MPG4    DivX 1.1: MPG4
        ''' MPEG-4 (ffdshow Codec) @ 640x480 and 8 bit color: 
        ''' </summary>
        ''' <remarks></remarks>
        Avi_MPEG4
        Avi_MSMPEG4v2

        ''' <summary>
        ''' MP42    Microsoft MPEG-4 Video Codec V2: MP42
        ''' Microsoft MPEG4-V3
        ''' </summary>
        ''' <remarks></remarks>
        Avi_MSMPEG4v3

        ''' <summary>
        ''' .avi
        ''' </summary>
        ''' <remarks></remarks>
        Raw

        Avi_WMV1
        Avi_WMV2
        Thermo
    End Enum
#End If

#End Region

#End Region

#Region "Grafic Classes"

    ''' <summary>
    ''' Describes a Horizontal or Vertical Image used by ImageEx
    ''' </summary>
#If False Then ' ImageDirection is built from 016_DALDATORCore/src/Enums/ImageDirection.vb
    Public Enum ImageDirection
        ''' <summary>
        ''' None is 0, the default when no direction is set.
        ''' </summary>
        None
        Vertical
        Horizontal
    End Enum
#End If

#End Region
End Namespace
