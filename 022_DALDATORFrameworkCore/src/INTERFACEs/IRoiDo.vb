Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs

  ''' <summary>
  ''' Representet the single digital output of IRoiIOcontrol.
  ''' </summary>
  Public Interface IRoiDo
    Inherits IRoiSingleIoStateElement

    ''' <summary>
    ''' Rebuilds both compared objects from their string forms as read from a file. It also takes
    ''' the operator, threshold, hysteresis and Fahrenheit flag.
    ''' </summary>
    Sub SelectObjectsByStringFromFile(vObject1_String As String, vOP As String, vObject2_String As String, vThreshold As Integer, vHysteresis As Integer, vFahrenheit As Boolean)
    Function GetDoState() As Boolean
    Function GetDoActivity() As RoiDoActivitiy
    Sub SetDirty()

    ''' <summary>
    ''' Op combines the results of the two objects with AND or OR.
    ''' </summary>
    Property Op As String 'AND or OR
    Property State As Boolean
    Property ForceChecked As Boolean 'HMI Commands
    Property CompareType As RoiCompareType
    Property [IO] As IRoiIOcontrol

    'DO Object1
    ReadOnly Property RoiDoObj1 As IRoiDoObj1
    ReadOnly Property RoiDoObj2 As IRoiDoObj2

  End Interface
End Namespace
