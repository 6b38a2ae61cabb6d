' Display and scaling settings for an ROI listing combo box. Docking, display relation and bounds
' offset are read-write, while visibility, scaling range, unit and the current temperature values
' are read-only.
Namespace INTERFACEs
Public Interface IRoiListingComboBoxDisplay
    Inherits IRoiListingComboBox

#Region "Function"

#End Region

#Region "Events"

    ''' <summary>
    ''' _EScalingOptionChanged carries plain EventArgs.
    ''' </summary>
    Event _EScalingOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "Properties"
    Property ScalingDocked() As Boolean
    Property ScalingDispalyRelation() As Enums.RoiScalingDispalyRelation
    Property BoundsOffsetSize() As Size

    ReadOnly Property DisplayVisible() As Boolean
    ReadOnly Property ScalingVisible() As Boolean
    ReadOnly Property ScalingRange() As Structures.Range
    ReadOnly Property Unit() As String

    ''Gets the current temperature value.
    ReadOnly Property TempValue() As Integer
    ''Gets the current temperature source.
    ReadOnly Property TempSource() As Enums.RoiOutputs
    ''Gets the current temperature text.
    ReadOnly Property TempText() As String
    ''Gets the current temperature color.
    ReadOnly Property TempColor() As Drawing.Color

    ''' <summary>
    ''' Four background colors are exposed, one each for the wait, good, LOW and OVER states.
    ''' </summary>
    Overloads ReadOnly Property BackColorWait() As Drawing.Color
    Overloads ReadOnly Property BackColorGood() As Drawing.Color
    Overloads ReadOnly Property BackColorLOW() As Drawing.Color
    Overloads ReadOnly Property BackColorOVER() As Drawing.Color
#End Region

End Interface
End Namespace
