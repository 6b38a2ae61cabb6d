Namespace INTERFACEs


  ''' <summary>
  ''' Represent single output or diagnose.
  ''' </summary>
  ''' <remarks>
  ''' IRoiSingleIoStateElement derived classes are used with IRoiSingleIoManager.
  ''' </remarks>
  Public Interface IRoiSingleIoStateElement


    'Execution
    Sub SetState()
    Sub SetDefault()

    'Enable
    Function IsON() As Boolean

    'Execution 
    Sub SetROI(value As IROI)
    Property TestEnabled() As Boolean
    ''' <summary>
    ''' The same Index is used for a digital output or a diagnose entry, so its meaning depends on
    ''' the implementing class.
    ''' </summary>
    Property Index() As Integer  'a DO or a DIAG Index
    Property Text As String

    'Roi Property
    ReadOnly Property ROI As IROI

  End Interface

End Namespace
