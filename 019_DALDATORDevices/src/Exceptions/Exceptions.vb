' Groups the library's own exception types with one guard routine, all nested in a module so
' callers reach them through the Exceptions namespace. Each exception builds its whole message in
' its constructor from the arguments given, so nothing needs setting after construction.
' CheckIllegalAccess is the one routine that throws on its own, raising
' NotAllowedPropertySetAccess.
Namespace Exceptions
    Public Module Exceptions

        ''' <summary>
        ''' A caller passes True only when the set comes through the parent. False throws
        ''' NotAllowedPropertySetAccess, so any state change placed after this call is skipped.
        ''' </summary>
        Friend Sub CheckIllegalAccess(setbyparent As Boolean)
            If Not setbyparent Then Throw New NotAllowedPropertySetAccess()
        End Sub

        Public Class ParameterValueNotMeasurable : Inherits Exception
            Public Sub New(padt As ParameterData)
                ' The message reads padt.Value and padt.FullName, so a Nothing padt throws
                ' NullReferenceException before the exception is built.
                MyBase.New(String.Format("The value '{0}' is not measurable for '{1}'", padt.Value, padt.FullName))
            End Sub
        End Class

        Public Class IllegalCrossDiscoverCallsException : Inherits System.Exception
            Public Sub New()
                MyBase.New(String.Format("Illegal Cross Discover Calls"))
            End Sub
        End Class

        Public Class NotAllowedPropertySetAccess : Inherits System.Exception
            Public Sub New()
                MyBase.New("To prevent abuse events between parent and children it is recommneded to use the parent instead for setting this property.")
            End Sub
        End Class

        Public Class BadCommunicationException : Inherits Exception

            Public Sub New()
                MyBase.New("Bad communication check please settings, wiring and power supply")
            End Sub

        End Class

        Public Class UnknownImplementedSourceObjectTypeException : Inherits NotImplementedException

            Public Sub New(unknownobject As Object)
                ' Only the runtime type name of the argument goes into the message and the object
                ' itself is not kept. A Nothing argument fails on GetType.
                MyBase.New(String.Format("{0} is unknown implemented source object type, upgrade for logic and presentation layers is required", unknownobject.GetType.Name))
            End Sub

        End Class

        Public Class NotAvailableParameterException : Inherits Exception

            Public Sub New(paramname As String)
                MyBase.New(String.Format("the parameter '{0}' not available in API.DLL", paramname))
            End Sub

        End Class

        Public Class PresentParameterRequiredException : Inherits Exception

            Public Sub New(paramname As String)
                MyBase.New(String.Format("PresentParameter for '{0}' is required", paramname))
            End Sub

        End Class

        Public Class NotSupportedParameterException : Inherits Exception

            Public Sub New(paramname As String, py As Py)
                ' The message reads py.HeaderName, so py must not be Nothing.
                MyBase.New(String.Format("the parameter '{0}' not supported for {1}", paramname, py.HeaderName))
            End Sub

        End Class

        Public Class NotConnectedException : Inherits Exception

            Public Sub New(py As Py)
                MyBase.New(String.Format("Source object '{0}' not connected", py.HeaderName))
            End Sub

            ''' <summary>
            ''' Same message as the single-argument form, with the name of the parameter that needed
            ''' the connection added at the end.
            ''' </summary>
            Public Sub New(py As Py, param As String)
                MyBase.New(String.Format("Source object '{0}' not connected for {1}", py.HeaderName, param))
            End Sub

        End Class

        Public Class NoSourceObjectSelected : Inherits Exception

            Public Sub New()
                MyBase.New(String.Format("no source object selected"))
            End Sub

            Public Sub New(msg As String)
                MyBase.New(msg)
            End Sub
        End Class

        Public Class DeviceCollectionRequired : Inherits Exception
            Public Sub New()
                ' The type name comes from GetType, so the message follows any rename of
                ' DeviceCollection.
                MyBase.New(String.Format("{0} object required", GetType(DeviceCollection).Name))
            End Sub
        End Class

    End Module

End Namespace
