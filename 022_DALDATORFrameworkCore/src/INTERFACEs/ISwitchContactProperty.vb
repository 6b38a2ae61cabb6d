' Read-only view of a switch contact's name, Double threshold and color.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design

Namespace INTERFACEs

  Public Interface ISwitchContactProperty

    ReadOnly Property Name As String
    ReadOnly Property Threshold As Double
    ReadOnly Property Color As Color

  End Interface

End Namespace
