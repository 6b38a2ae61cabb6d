Namespace Obsolete.Enums
    ''' <summary>
    ''' Refers the translitionvalue of the pyromters
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TranslateParam
        ''' <summary>
        ''' Refers to the transmission
        ''' </summary>
        ''' <remarks></remarks>
        Transmission
        ''' <summary>
        ''' Refers to the reacionsetime
        ''' </summary>
        ''' <remarks></remarks>
        t90
        ''' <summary>
        ''' Refers to the currentoutput
        ''' </summary>
        ''' <remarks></remarks>
        CurrentOutput
        ''' <summary>
        ''' Refers to the deviceaddress
        ''' </summary>
        ''' <remarks></remarks>
        Address
        ''' <summary>
        ''' Refers to the selected baudrate
        ''' </summary>
        ''' <remarks></remarks>
        Baudrate
        ''' <summary>
        ''' Refers to the tmb
        ''' </summary>
        ''' <remarks></remarks>
        TMB
        ''' <summary>
        ''' Refers to the gmb
        ''' </summary>
        ''' <remarks></remarks>
        GMB
        ''' <summary>
        ''' Refers to the Staus of a selfstart
        ''' </summary>
        ''' <remarks></remarks>
        Test
        ''' <summary>
        ''' Refers to the scale that is selected
        ''' </summary>
        ''' <remarks></remarks>
        Unit
        ''' <summary>
        ''' Refers to the tcl 
        ''' </summary>
        ''' <remarks></remarks>
        tCL
        ''' <summary>
        ''' Refers to that status of the currentoutputsimulation
        ''' </summary>
        ''' <remarks></remarks>
        mA_Simulation
        ''' <summary>
        ''' Refers to the selected emiisivity
        ''' </summary>
        ''' <remarks></remarks>
        Emissivity
        ''' <summary>
        ''' Refers to the operatingmode
        ''' </summary>
        ''' <remarks></remarks>
        OperationMode
    End Enum
End Namespace
