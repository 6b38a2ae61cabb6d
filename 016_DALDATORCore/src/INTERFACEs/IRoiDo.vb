' Relates RoiDoObj1 and RoiDoObj2 through an operator string and exposes state, activity, compare
' type and an IO control.
Namespace INTERFACEs
Public Interface IRoiDo
    Inherits INTERFACEs.IRoiSingleIoStateElement

    Function GetDoState() As Boolean
    Function GetDoActivity() As Enums.RoiDoActivitiy
    Sub SetDirty()
    ''' <summary>
    ''' Takes both objects and the operator as strings, plus the threshold, hysteresis and
    ''' Fahrenheit values that IRoiDoObj2 exposes as properties.
    ''' </summary>
    Sub SelectObjectsByStringFromFile(ByVal vObject1_String As String, ByVal vOP As String, ByVal vObject2_String As String, ByVal vThreshold As Int32, ByVal vHysteresis As Int32, ByVal vFahrenheit As Boolean)

    Property Op() As String
    Property State() As Boolean
    Property ForceChecked() As Boolean
    Property [CompareType]() As Enums.RoiCompareType
    Property IO() As INTERFACEs.IRoiIOcontrol
    ReadOnly Property RoiDoObj1() As INTERFACEs.IRoiDoObj1
    ReadOnly Property RoiDoObj2() As INTERFACEs.IRoiDoObj2

End Interface
End Namespace
