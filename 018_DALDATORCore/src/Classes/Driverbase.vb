' Holds a driver's metadata (provider, date, version and its inf file's name, full path, version
' and last write time) in protected fields that only derived classes assign, and exposes them
' through overridable read-only properties. ToString turns these values into a one-line summary,
' and the = and <> operators compare two instances value by value. The create overrides return
' Nothing and RefreshNotifies does nothing, so this class supplies no info screen, context menu or
' notify array of its own. Dispose lets the base class release first, then resets the cached
' values.
Namespace Classes

    <Diagnostics.DebuggerDisplay("{ToString}")> _
    Public MustInherit Class Driverbase : Inherits T : Implements INTERFACEs.IDriverbase
        ''' <summary>
        ''' No property setter exists, so these fields change only through derived-class code or
        ''' Dispose.
        ''' </summary>
        Protected _provider As String
        Protected _driverDate As Date
        Protected _driverVersion As Version
        Protected _infFilename As String
        Protected _infFilefullname As String
        Protected _infFileVersion As Version
        Protected _infFileLastWriteDate As Date


#Region "Override..."

        Protected Overrides Function createInfoScreen(ByVal Obj As Object) As TInfoScreen
            Return Nothing
        End Function

        Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
            Return Nothing
        End Function

        Protected Overrides Function createSupportedNotifyArray() As INTERFACEs.IUserNotify()
            Return Nothing
        End Function

        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
        End Sub

#End Region

#Region "Overrides..."

        Public Overrides Function ToString() As String
            Dim s0 As String = Me.Provider
            Dim s1 As String = Nothing
            ' A default Date has zero ticks and is shown as "<null>". Otherwise the parts are
            ' joined month first with no zero padding, whatever the culture: month 3, day 7 gives
            ' "3/7/" followed by the year.
            Dim d As DateTime = Me.DriverDate : If d.Ticks > 0 Then s1 = String.Format("{0}/{1}/{2}", d.Month, d.Day, d.Year)

            Dim s2 As String = Nothing : If Me.DriverVersion IsNot Nothing Then s2 = Me.DriverVersion.ToString
            Dim s3 As String = Me.infFilename
            If String.IsNullOrEmpty(s0) Then s0 = "<null>"
            If String.IsNullOrEmpty(s3) Then s3 = "<null>"
            If String.IsNullOrEmpty(s2) Then s2 = "<null>"
            If String.IsNullOrEmpty(s1) Then s1 = "<null>"
            ' Yields "provider, date, version  (inf file name)" with two spaces before the
            ' parenthesis. Any missing part is replaced by "<null>", so the result is never empty.
            Return String.Format("{0}, {1}, {2}  ({3})", s0, s1, s2, s3)
        End Function

#End Region

        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
            MyBase.New(deviceManager)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
            ' Runs after MyBase.Dispose, so the base class can still read these values while it
            ' releases its own state.
            _driverDate = Nothing : _driverVersion = Nothing : _provider = Nothing : _infFileLastWriteDate = Nothing : _infFileVersion = Nothing
        End Sub

#Region "ImplementS IDriverbase..."
        Public Overridable ReadOnly Property Provider As String Implements INTERFACEs.IDriverbase.Provider
            Get
                Return _provider
            End Get
        End Property

        Public Overridable ReadOnly Property DriverDate As Date Implements INTERFACEs.IDriverbase.DriverDate
            Get
                Return _driverDate
            End Get
        End Property

        Public Overridable ReadOnly Property DriverVersion As Version Implements INTERFACEs.IDriverbase.DriverVersion
            Get
                Return _driverVersion
            End Get
        End Property

        Public Overridable ReadOnly Property infFilename As String Implements INTERFACEs.IDriverbase.infFilename
            Get
                'Infdriver.inf
                Return _infFilename
            End Get
        End Property

        Public Overridable ReadOnly Property infFilefullname As String Implements INTERFACEs.IDriverbase.infFilefullname
            Get
                Return _infFilefullname
            End Get
        End Property

        Public Overridable ReadOnly Property infFileVersion As Version Implements INTERFACEs.IDriverbase.infFileVersion
            Get
                '1.12.2310.0
                Return _infFileVersion
            End Get
        End Property

        Public Overridable ReadOnly Property infFileLastWriteDate As DateTime Implements INTERFACEs.IDriverbase.infFileLastWriteDate
            Get
                Return _infFileLastWriteDate
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Two Nothing references are equal, and exactly one Nothing is unequal. Otherwise all six
        ''' values must match, with the full inf path compared rather than infFilename. VB string =
        ''' treats Nothing and "" as equal, and Version's = operator accepts Nothing on either side.
        ''' </summary>
        Public Shared Operator =(ByVal obj1 As Driverbase, ByVal obj2 As Driverbase) As Boolean
            Dim e As Boolean
            If obj1 Is Nothing AndAlso obj2 Is Nothing Then
                e = True
            ElseIf obj1 Is Nothing OrElse obj2 Is Nothing Then
                e = False
            Else
                e = (obj1.Provider = obj2.Provider) AndAlso (obj1.DriverDate = obj2.DriverDate) AndAlso (obj1.DriverVersion = obj2.DriverVersion) _
                    AndAlso (obj1.infFilefullname = obj2.infFilefullname) AndAlso (obj1.infFileLastWriteDate = obj2.infFileLastWriteDate) AndAlso (obj1.infFileVersion = obj2.infFileVersion)
            End If
            Return e
        End Operator

        Public Shared Operator <>(ByVal obj1 As Driverbase, ByVal obj2 As Driverbase) As Boolean
            ' Defined as the negation of =, so the Nothing cases mirror it exactly.
            Return Not obj1 = obj2
        End Operator

    End Class

End Namespace
