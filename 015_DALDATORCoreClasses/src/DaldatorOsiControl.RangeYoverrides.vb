' Redeclares the control's Y-range read-only properties, and each getter returns the base class
' value unchanged. The overrides give this control a place to attach its own attributes. The two
' properties in the replace region are hidden from IntelliSense, the property grid and designer
' serialization, and are marked obsolete.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Events
Imports DALDATOR.Core.EventArgs
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Partial Public Class DaldatorOsiControl : Inherits DaldatorZoomControl : Implements IOsiControl : Implements ICsharpOsiControl : Implements IFotGraphControl

#Region "override Property's"

  ''' <summary>
  ''' None of these overrides alter behaviour, so any change to the base getters reaches callers of
  ''' this control directly.
  ''' </summary>
  Public Overrides ReadOnly Property RangeYreversed() As Boolean
    Get
      Return MyBase.RangeYreversed
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYunit() As String
    Get
      Return MyBase.RangeYunit
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYzoomMinDif() As Integer
    Get
      Return MyBase.RangeYzoomMinDif
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYgridUserStep() As Double
    Get
      Return MyBase.RangeYgridUserStep
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYzoom() As RangeF
    Get
      Return MyBase.RangeYzoom
    End Get
  End Property

#Region "replace"

  ''' <summary>
  ''' Obsolete without the error flag only raises a compile warning, and the getter still returns
  ''' the base value. Hidden keeps the designer from writing the value into generated code, and
  ''' Browsable(False) removes it from the property grid.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Overrides ReadOnly Property RangeYstartDate() As DateTime
    Get
      Return MyBase.RangeYstartDate
    End Get
  End Property

  <EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Overrides ReadOnly Property RangeY() As RangeF
    Get
      Return MyBase.RangeY
    End Get
  End Property

#End Region

#End Region

End Class
