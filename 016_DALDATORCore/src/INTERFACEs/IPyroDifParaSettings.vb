' Parameters use the same Set Sub and read-only property pattern. Mode and analog output are enums
' and range is a Structures.Range, while analog input and ROI are typed Object.
Namespace INTERFACEs
Public Interface IPyroDifParaSettings
    Sub SetMode(ByVal vMode As Enums.PyroDifMode)
    ReadOnly Property Mode() As Enums.PyroDifMode
    Sub SetAnalogOutput(ByVal vAnalogOutput As Enums.AnalogOutput)
    ReadOnly Property AnalogOutput() As Enums.AnalogOutput
    Sub SetRange(ByVal vRange As Structures.Range)
    ReadOnly Property Range() As Structures.Range
    Sub SetAnalogInput(ByVal vAnalogInput As Object)
    ReadOnly Property AnalogInput() As Object
    Sub SetROI(ByVal vROI As Object)
    ReadOnly Property ROI() As Object
End Interface
End Namespace
