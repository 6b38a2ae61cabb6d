Namespace Classes
  Partial Class TInfoScreen
    Inherits UserControl

#Region "Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      For Each ctrl As Control In Me.Controls()
        If TypeOf ctrl Is Label Then
          '3.Release resources for all imaged labels
          CType(ctrl, Label).Image = Nothing
        End If
      Next
      ''2. Release resources for the tooltip
      ObjectEx.Dispose(Me._toolTip)
      Me._toolTip = Nothing

      MyBase.Dispose(disposing)
    End Sub
#End Region 'Dispose

#Region "InitializeComponent"
    Private Sub InitializeComponent()
      Me.SuspendLayout()
      '
      'TInfoScreen
      '
      Me.Name = "TInfoScreen"
      Me.Size = New System.Drawing.Size(369, 335)
      '
      Me.ResumeLayout(False)
    End Sub

#End Region 'InitializeComponent

  End Class
End Namespace
