' Device model codes, each set explicitly, so values can be stored or compared as numbers. The
' numbering has gaps: no member is 13, 15 or 41 to 44, so casting such a number yields an unnamed
' value. DEVICE takes several of its values from members here.
Namespace Enums
Public Enum Devices
    IS10µIGA10 = 1
    IP10 = 2
    ISR12_IGAR12 = 3
    IS10L_IGA10L = 4
    ISQ10LO_IGAQ10LO = 5
    ISR12LO_IGAR12LO = 6
    IS12_IGA12 = 7
    IP12 = 8
    SCD120 = 9
    SCL120 = 10
    IS100_IGA100_IS120_IGA120 = 11
    IP100_IP120 = 12
    IS100L_IGA100L_dto120 = 14
    IE120 = 16
    Series1_2µ14_uncalibrated = 20
    IS14 = 21
    IGA14 = 22
    IN14 = 23
    IN12 = 24
#Region "Note Used Devices"
    ''' <summary>
    ''' DEVICE.ISR6 takes its value, 25, from this member.
    ''' </summary>
    ISR6 = 25               '12-09-2014
    IS6_IGA6 = 26           '  "
    IGA6µ23 = 27
    IGAR6 = 28               '12-09-2014
    Reservedfor_IGAR6_IN6_F_LO_plus_pro = 29
#End Region 'Note Used Devices
    Series_15_uncalibrated = 30
    IS15 = 31
    IGA15 = 32
    IN15plus = 33
    IN15 = 34
    IN15µ5plus = 35
    IN15µ5 = 36
    DataloggerDLL2000_Datenspeicher = 37
    IS8_IGA8 = 38
    ISR8 = 39
    IGA8µ23 = 40
    Series_600_MasterStation = 45
    IS50LOGL = 50
    IS5 = 51
    IGA5 = 52
    IS300_IGA300 = 53
    ISQ5_ISQ5LO_ISR50LO = 54
    IS20LO6 = 55
    IGA_320µ23 = 56
    IS5F_IS50µFLO = 57
    Pyroskop_S = 58
    Pyroskop_GA = 59
    IS140_IGA140 = 60
    ISµIGA50LOplus = 61
    ISR140_IGAR140 = 62
    IP140_IPE140 = 63
    IN140_IN140µ5 = 64
    IGA_140µ23 = 65
    ''' <summary>
    ''' DEVICE.IN5_plus takes its value, 70, from this member.
    ''' </summary>
    IN5_IN200µ210 = 70
    IN5µ5_IN200µ210µ5 = 71
    IN5µ4_IN200µ210µ4 = 72
    IN5µX = 73
    IS_IGA_320 = 74
    IN500 = 75
    IN520_IN530 = 76
    IN2000 = 77
    IN_6_PL2_plus = 78
    IN6µ78 = 79
    DA6000 = 80
    PI6000 = 81
    PI6000N = 82
    ISR320 = 83
    Pulsar4advanced = 84
    PulsarIII = 85
    KPE660HS = 86
    T_400 = 87
    Pulsar4Simple = 88
    T400_ZENTEVIK = 89
    IGAR320 = 90


    '
    ' Zusammenfassung:
    '     IKS_IS200 (V2.25)
    IKS_IS200 = 97
    '
    ' Zusammenfassung:
    '     IKSGA_IGA200 (V2.25)
    IKSGA_IGA200 = 98


    ILS = 99 'Laserlight source
End Enum
End Namespace
