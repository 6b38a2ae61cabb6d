Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs

  ''' <summary>
  ''' A display of IRoiListingComboBox with Scaling (Min,Max), background colors and TempValue as Text for troubleshooting.
  ''' </summary>
  ''' <remarks>To control scaling of running trends this Interfacemust be used as basic fot advanced digital outputs. </remarks>
  Public Interface IRoiListingComboBoxDisplay
    Inherits IRoiListingComboBox

    '-------- Combo Box ---------
    Delegate Sub _EScalingOptionChangedEventHandler(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' Raised when a scaling option changes. Per the remarks above, running trends use this
    ''' interface to control their scaling.
    ''' </summary>
    Event _EScalingOptionChanged As _EScalingOptionChangedEventHandler

    Property ScalingDocked As Boolean 'TextBox Options
    Property ScalingDispalyRelation As RoiScalingDispalyRelation 'ComboBox Options
    Property BoundsOffsetSize As Size 'EdgeOffsetDistance 'ComboBox Options

    ReadOnly Property DisplayVisible As Boolean
    ReadOnly Property ScalingVisible As Boolean
    ReadOnly Property ScalingRange As Range
    ReadOnly Property Unit As String
    ReadOnly Property TempValue As Integer
    ''' <summary>
    ''' TempValue is an Integer, and TempSource names the ROI output it comes from.
    ''' </summary>
    ReadOnly Property TempSource As RoiOutputs
    ReadOnly Property TempText As String
    ReadOnly Property TempColor As Color
    ''' <summary>
    ''' Background colors for the waiting, good, low and over states.
    ''' </summary>
    ReadOnly Property BackColorWait As Color
    ReadOnly Property BackColorGood As Color
    ReadOnly Property BackColorLOW As Color
    ReadOnly Property BackColorOVER As Color
  End Interface

End Namespace
