' Exception types that all implement IException, so callers can catch or test for this framework's
' errors as one group. Each type derives from Exception, except ExOutOfRangeException, which
' derives from ArgumentOutOfRangeException, and ExNullBaseClassException, which derives from
' ExNullParamException. The constructors mostly build the message text: a fixed default, the
' caller's text as given, or text made from a parameter name and values. Some defaults come from
' Helper members, whose text is defined elsewhere. DebuggerNonUserCode on every type lets a
' debugger set to Just My Code step over these constructors.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures


Namespace Classes

    <DebuggerNonUserCode>
    Public Class ExOutOfRangeException
        Inherits ArgumentOutOfRangeException
        Implements IException


        Sub New(ByVal vParamName As String, ByVal vCurValue As String, ByVal vWantedRange As Range)
            ' The message is the parameter name, a space, the current value in single quotes, then
            ' the wanted range's ToString in single quotes. The name is also passed as ParamName,
            ' so the base Message adds its own parameter-name line after this text.
            MyBase.New(vParamName, vParamName & Space(1) & "'" & vCurValue & "' is out of ligal range '" & vWantedRange.ToString & "'")
        End Sub
        Sub New(ByVal vParamName As String, ByVal vCurRange As Range, ByVal vWantedRange As Range)
            ' This is the same layout as the constructor above, except the current value is itself
            ' a Range and is shown through its ToString.
            MyBase.New(vParamName, vParamName & Space(1) & "'" & vCurRange.ToString & "' is out of ligal range '" & vWantedRange.ToString & "'")
        End Sub
        Sub New(ByVal vParamName As String, ByVal vMessage As String)
            ' The caller's message is used as given, and the name still fills ParamName.
            MyBase.New(vParamName, vMessage)
        End Sub

    End Class


    <DebuggerNonUserCode>
    Public Class ExNullLutException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New("Lookup table not created or not initialized")
        End Sub
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExErrorProgramingException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New("BelriLor Technologies GmbH: Error programming !")
        End Sub
        Sub New(ByVal vInnException As Exception)
            ' The inner exception's ToString (type, message and stack trace) is appended after two
            ' blank lines. It is not passed as InnerException, so that property stays Nothing, and
            ' a Nothing argument throws here.
            MyBase.New("BelriLor Technologies GmbH: Error programming !" & vbCrLf & vbCrLf & vInnException.ToString)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExErrorException
        Inherits Exception
        Implements IException
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExNullABCDException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New("Lookup table ABCD-items not initialzed or empty")
        End Sub
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class
    <DebuggerNonUserCode>
    Public Class ExPyromOfflineException
        Inherits Exception
        Implements IException

        Sub New()
            MyBase.New(Helper.Strings.PyromOfflineString)
        End Sub

        Sub New(vProtocol As Obsolete.INTERFACEs.IProtocol)
            MyBase.New(Helper.Strings.PyromOfflineStringBuilder(vProtocol))
        End Sub

        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExParamNotSupportedException
        Inherits Exception
        Implements IException

        Sub New()
            MyBase.New("Parameter not supported")
        End Sub
        Sub New(ByVal vParamName As String)
            ' The "x1" placeholder becomes the parameter name, so "Gain" gives "Gain not
            ' supported". A Nothing name removes the placeholder, giving " not supported".
            MyBase.New("x1 not supported".Replace("x1", vParamName))
        End Sub
        Sub New(ByVal vMessage As String, ByVal vParamName As String)
            ' Every "x1" in the caller's template is replaced, and a template without "x1" is used
            ' unchanged.
            MyBase.New(vMessage.Replace("x1", vParamName))
        End Sub
    End Class

    <DebuggerNonUserCode>
    Public Class ExNullBaseClassException
        Inherits ExNullParamException
        Implements IException

        Sub New()
            ' The default passes a class name where ExNullParamException expects a parameter name,
            ' so the null-parameter wording is reused for a missing base object.
            MyBase.New("DALDATORBaseClass")
        End Sub
        Sub New(ByVal vClassName As String)
            MyBase.New(vClassName)
        End Sub
        Sub New(ByVal vContainerType As Type)
            ' Type.ToString gives the full type name, for example "Namespace.MyContainer".
            MyBase.New("DALDATORBaseClass for " & vContainerType.ToString)
        End Sub


    End Class

    <DebuggerNonUserCode>
    Public Class ExCancelException
        Inherits Exception
        Implements IException

        'Cancel-Button wurde betätigt
        Sub New()
            ' The default text is taken from Helper.Messages.Canceled.
            MyBase.New(Helper.Messages.Canceled)
        End Sub

        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExWrongDeviceException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New("Wrong Device")
        End Sub
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class
    <DebuggerNonUserCode>
    Public Class ExWrongGrabberException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New("Wrong Grabber")
        End Sub
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub

    End Class

    <DebuggerNonUserCode>
    Public Class ExNullParamException
        Inherits Exception
        Implements IException
        Sub New()
            MyBase.New(Helper.Strings.NullParamString)
        End Sub
        Sub New(ByVal vParamName As String)
            ' The message text is produced by Helper.Strings.NullParamStringBuilder from the name.
            MyBase.New(Helper.Strings.NullParamStringBuilder(vParamName))
        End Sub
        Sub New(ByVal vMessage As String, ByVal vParamName As String)
            ' This uses the same "x1" substitution as ExParamNotSupportedException, so callers can
            ' supply their own wording.
            MyBase.New(vMessage.Replace("x1", vParamName))
        End Sub
    End Class
End Namespace
