Namespace INTERFACEs
    ''' <summary>
    ''' Interface to ensure that other objects can also know when process shows progress
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IProcessExProgressEvent

        ''' <summary>EVENT, declaration, implementation and eventraiser</summary>
        Event _EProgress(ByVal sStoper As Object, ByVal e As System.EventArgs)

        ''' <summary>Declaration of the EVENT raiser(needs to be public so that other objects can call it)</summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Sub OnProgress(ByVal e As System.EventArgs)

        ''' <summary>
        ''' This delegate shares the signature of OnProgress, so the raiser can be passed as a
        ''' delegate, for example to Control.Invoke from another thread.
        ''' </summary>
        Delegate Sub OnProgressDelegate(ByVal e As System.EventArgs)

    End Interface

End Namespace
