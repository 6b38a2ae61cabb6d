' Moves a configuration record between managed code and the native PYAPI64 library, and defines
' the argument record that reload-required handlers receive. GetCfg lets the native PYAPI_GetCfg
' fill a fresh Configuration by reference. SetCfg hands a copy back by value, and the public
' Config field is a module-wide holder the caller fills and pushes explicitly. Both records keep
' booleans and strings in Int64 fields. They are converted through b2n/n2b and StrToPtr/PtrToStr
' on every access, so the structures themselves carry only integers, nested records and a
' delegate.
Imports DALDATOR.MyLogger.DllApiDebugger
Imports DALDATOR.API.Conv
Imports DALDATOR.API.Str
Imports DALDATOR.API.Usr
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.Parameter.Parameter

Namespace API.Cfg
Public Module Cfg


#Region "Konfiguration"

    Public Structure Configuration
        ''' <summary>
        ''' The handler travels inside the record, so whatever delegate is stored here when SetCfg
        ''' runs goes out with it, and GetCfg returns whatever the native side put back.
        ''' </summary>
        Private _ponreloadrequiredevent As OnReloadRequiredDelegate
        ''' <summary>
        ''' The debug flag is kept as Int64, and bdebugcmd converts it with n2b on read and b2n on
        ''' write, so the stored field keeps a fixed 64-bit width.
        ''' </summary>
        Private _bdebugcmd As Int64
        Public Property ponReloadRequired As OnReloadRequiredDelegate
            Get
                Return _ponreloadrequiredevent
            End Get
            Set(value As OnReloadRequiredDelegate)
                _ponreloadrequiredevent = value
            End Set
        End Property
        Public Property bdebugcmd As Boolean
            Get
                Return n2b(CInt(_bdebugcmd))
            End Get
            Set(value As Boolean)
                _bdebugcmd = b2n(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Config is a structure, so it holds a copy: assigning GetCfg() to it snapshots the native
    ''' values, and edits here reach the native side only when passed to SetCfg(Config).
    ''' </summary>
    Public Config As Configuration

    Private Declare Function pGetCfg Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_GetCfg" (ByRef data As Configuration) As Int32
    Public Function GetCfg() As Configuration
        ' A fresh record is used, so any field the native call leaves untouched comes back as its
        ' default: no delegate and a zero debug field.
        Dim data As New Configuration
        pGetCfg(data)
        Return data
    End Function
    ''' <summary>
    ''' The record is passed ByVal here but ByRef to pGetCfg, so the native side gets a copy and
    ''' nothing it changes flows back into data.
    ''' </summary>
    Private Declare Function pSetCfg Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_SetCfg" (ByVal data As Configuration) As Int32
    Public Sub SetCfg(data As Configuration)
        pSetCfg(data)
    End Sub
#End Region

#Region "Reload Required Notification"
    ''' <summary> 
    ''' able to change changes to devices
    ''' </summary>
    Public Delegate Sub OnReloadRequiredDelegate(ByRef e As ReloadRequiredEventArgs)
    ''' <summary>
    ''' These are the arguments for OnReloadRequiredDelegate. Because the delegate takes them ByRef,
    ''' a handler's change to discoverhandled is seen by the code that raised it, while every other
    ''' value is fixed in the constructor.
    ''' </summary>
    <DebuggerDisplay("{ToString}")> _
    Public Structure ReloadRequiredEventArgs
        Private _devno As Int64
        Private _senno As Int64
        Private _discoverrequired As Int64
        Private _discoverhandled As Int64
        Private _changedparamname As Int64
        Private _changedparamvalue As Int64
        Private _reloadrequiredparamname As Int64
        Private _devset As devset
        Private _senset As senset
        ''' <summary>
        ''' Example: devno=3, senno=1, changedparamname 'rate' and reloadrequiredparamname 'range'
        ''' give "'rate' changed, update is required for devno=3, senno=1, param=range".
        ''' changedparamvalue is not part of the text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("'{2}' changed, update is required for devno={0}, senno={1}, param={3}", devno, senno, changedparamname, reloadrequiredparamname)
        End Function
        Public Sub New(devno As Int32, senno As Int32, discoverrequired As Boolean, discoverhandled As Boolean, changedparamname As String, changedparamvalue As String, reloadrequiredparamname As String, ByRef devset As devset, ByRef senset As senset)
            Me._devno = devno
            Me._senno = senno
            Me._discoverrequired = b2n(discoverrequired)
            Me._discoverhandled = b2n(discoverhandled)
            ' Strings are stored as pointer values from StrToPtr and turned back into text by
            ' PtrToStr each time a property reads them.
            Me._changedparamname = StrToPtr(changedparamname)
            Me._changedparamvalue = StrToPtr(changedparamvalue)
            Me._reloadrequiredparamname = StrToPtr(reloadrequiredparamname)
            Me._devset = devset
            Me._senset = senset
        End Sub
        ''' <summary>
        ''' The field is set from an Int32 in the constructor, so the widening to Int64 and this
        ''' narrowing read round-trip unchanged.
        ''' </summary>
        Public ReadOnly Property devno As Int32
            Get
                Return _devno
            End Get
        End Property
        Public ReadOnly Property senno As Int32
            Get
                Return _senno
            End Get
        End Property
        Public ReadOnly Property discoverrequired As Boolean
            Get
                Return n2b(CInt(_discoverrequired))
            End Get
        End Property
        ''' <summary>
        ''' This is the only writable member, so a handler can report that it dealt with discovery;
        ''' the value is stored through b2n, as in the constructor.
        ''' </summary>
        Public Property discoverhandled As Boolean
            Get
                Return n2b(CInt(_discoverhandled))
            End Get
            Set(value As Boolean)
                Me._discoverhandled = b2n(value)
            End Set
        End Property
        Public ReadOnly Property changedparamname As String
            Get
                Return PtrToStr(Me._changedparamname)
            End Get
        End Property
        Public ReadOnly Property changedparamvalue As String
            Get
                Return PtrToStr(Me._changedparamvalue)
            End Get
        End Property
        Public ReadOnly Property reloadrequiredparamname As String
            Get
                Return PtrToStr(Me._reloadrequiredparamname)
            End Get
        End Property
        Public ReadOnly Property devset As devset
            Get
                Return _devset
            End Get
        End Property
        Public ReadOnly Property senset As senset
            Get
                Return _senset
            End Get
        End Property
    End Structure
#End Region
End Module
End Namespace
