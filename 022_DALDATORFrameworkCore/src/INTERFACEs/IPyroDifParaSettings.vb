' Declares measuring parameters as Set method plus read-only property pairs. Mode and analog
' output are enum types and Range is a structure. Analog input and ROI are typed only as Object,
' so their concrete type is left to the implementer.
Imports DALDATOR.Framework.Core.ENUMs
Namespace INTERFACEs
    Public Interface IPyroDifParaSettings


        Sub SetMode(ByVal vMode As PyroDifMode)
        ReadOnly Property Mode() As PyroDifMode


        Sub SetAnalogOutput(ByVal vAnalogOutput As AnalogOutput)
        ReadOnly Property AnalogOutput() As AnalogOutput

        Sub SetRange(ByVal vRange As Structures.Range)
        ReadOnly Property Range() As Structures.Range


        Sub SetAnalogInput(ByVal vAnalogInput As Object)
        ReadOnly Property AnalogInput() As Object

        Sub SetROI(ByVal vROI As Object)
        ReadOnly Property ROI() As Object

    End Interface

End Namespace
