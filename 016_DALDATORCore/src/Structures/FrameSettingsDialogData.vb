' Read-only value carrying a threshold option, threshold temperature, temperature range, unit text
' and a thermal-imaging flag, all set by the single constructor. Two values compare equal through
' = and <> field by field.
Namespace Structures 

    ''' <summary>
    ''' Immutable threshold settings. With no copy constructor, any change needs all five values
    ''' again.
    ''' </summary>
    Public Structure FrameSettingsDialogData


#Region " Construction and Destruction "

        Public Sub New(ByVal vThresholdOption As Enums.ThresholdOption, ByVal vThresholdTemperature As Integer, ByVal vTemperatureRange As Structures.Range, ByVal vUnit As String, ByVal thermalImagingSupported As Boolean)
            Me.ThresholdOption = vThresholdOption
            Me.ThresholdTemperature = vThresholdTemperature
            Me.TemperatureRange = vTemperatureRange
            Me.Unit = vUnit
            Me.ThermalImagingSupported = thermalImagingSupported
        End Sub

#End Region

#Region " Operators "

        ''' <summary>
        ''' All five fields must match. Unit uses VB string =, so Nothing equals "".
        ''' </summary>
        Public Shared Operator =(ByVal obj1 As FrameSettingsDialogData, ByVal obj2 As FrameSettingsDialogData) As Boolean
            ' TemperatureRange is compared with Structures.Range's own = operator, so range
            ' equality follows whatever that operator checks.
            Return (obj1.ThresholdOption = obj2.ThresholdOption AndAlso _
                obj1.ThresholdTemperature = obj2.ThresholdTemperature AndAlso _
                obj1.TemperatureRange = obj2.TemperatureRange AndAlso _
                obj1.Unit = obj2.Unit AndAlso _
                obj1.ThermalImagingSupported = obj2.ThermalImagingSupported)
        End Operator

        Public Shared Operator <>(ByVal obj1 As FrameSettingsDialogData, ByVal obj2 As FrameSettingsDialogData) As Boolean
            ' Defined as the negation of =, so the two operators can never disagree.
            Return Not obj1 = obj2
        End Operator

#End Region

#Region " Variables "

        ''' <summary>
        ''' A default instance has every field at its default, with Unit as Nothing, and equals
        ''' another instance built with "" as the unit and otherwise matching values.
        ''' </summary>
        Public ReadOnly ThresholdOption As Enums.ThresholdOption
        Public ReadOnly ThresholdTemperature As Integer 
        Public ReadOnly TemperatureRange As Structures.Range 
        Public ReadOnly Unit As String 
        Public ReadOnly ThermalImagingSupported As Boolean 

#End Region

    End Structure

End Namespace 
