Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports DALDATOR.Core.Common
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
  ''' <summary>
  ''' User control holding labels. Each UsbLabel gets its tooltip from its DataBinder.
  ''' </summary>
  Public Class TInfoScreen

#Region "Constructors"
    Public Sub New()
      'This call is required by the designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call.
      Me.DoubleBuffered = True

      Basics.InitToolTip(Me._toolTip)

      ' This calls the overridden Refresh, so tooltips are set for the labels created by
      ' InitializeComponent.
      Me.Refresh()
    End Sub
#End Region 'Constructors

#Region "Public Properties"
    ''' <summary>
    ''' A tooltip to display information to the enduser
    ''' </summary>
    Friend _toolTip As ToolTip
#End Region 'Public Properties

#Region "SideEffects"
    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)

      MyBase.OnFontChanged(e)

      ' Only direct child controls get the new font.
      For Each ctrl As Control In Me.Controls
        ctrl.Font = Me.Font
      Next
    End Sub
    Public Overrides Sub Refresh()
      MyBase.Refresh()
      ' Every Refresh reapplies the tooltips, so binder changes appear only after a Refresh.
      Me.setStateToolTip()
    End Sub
    ''' <summary>
    ''' Configures the tooltips to be displayed
    ''' </summary>
    Private Sub setStateToolTip()
      ' After Dispose sets _toolTip to Nothing, this does nothing.
      If Me._toolTip Is Nothing Then Return
      For Each ctrl As Control In Me.Controls()
        'Only Set if the type is an InfoScreen Label
        If TypeOf ctrl Is UsbLabel Then
          With CType(ctrl, UsbLabel)
            If .DataBinder Is Nothing Then
              ' Clears the tooltip, so a label that has lost its binder does not keep its old
              ' text.
              Me._toolTip.SetToolTip(ctrl, Nothing)
            Else
              Me._toolTip.SetToolTip(ctrl, .DataBinder.ToolTip)
            End If
          End With
        End If
      Next
    End Sub
#End Region 'SideEffects

  End Class

End Namespace
