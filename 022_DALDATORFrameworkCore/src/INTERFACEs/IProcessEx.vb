Namespace INTERFACEs
    ''' <summary>
    ''' Interface to ensure that other processes and threads can also be manipulated with public methods
    ''' and that other objects can also listen when process starts or stops
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IProcessEx

        ''' <summary>Start Process accesible from other objects and threads</summary>
        Sub Start()

        ''' <summary>Stop Process accesible from other objects and threads</summary>
        Sub [Stop]()

        ''' <summary>Specifies whether Process is running</summary>
        ''' <value></value>
        ReadOnly Property IsRunning() As Boolean

        ''' <summary>EVENT, declaration, implementation and eventraiser</summary>
        ''' <remarks></remarks>
        Event _EStart(ByVal sStoper As Object, ByVal e As System.EventArgs)

        ''' <summary>Declaration of the EVENT raisers(need to be public so that other objects can call it)</summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Sub OnStart(ByVal e As System.EventArgs)

        ''' <summary>EVENT, declaration, implementation and eventraiser</summary>
        ''' <remarks></remarks>
        Event _EStop(ByVal sStoper As Object, ByVal e As System.EventArgs)

        ''' <summary>Declaration of the EVENT raisers(need to be public so that other objects can call it)</summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Sub OnStop(ByVal e As System.EventArgs)

        ''' <summary>
        ''' These delegates share the signatures of OnStart and OnStop. The raisers can therefore be
        ''' passed as delegates, for example to Control.Invoke or BeginInvoke, when called from
        ''' another thread.
        ''' </summary>
        Delegate Sub OnStartDelegate(ByVal e As System.EventArgs)
        Delegate Sub OnStopDelegate(ByVal e As System.EventArgs)

    End Interface

End Namespace
