Namespace Classes
    ''' <summary>
    ''' Exception: for missing user control
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Class ExNullBaseUserControlException
        Inherits ExNullParamException
        Implements INTERFACEs.IException

        ''' <summary>
        ''' Passes text naming DALDATORBaseUserControl to ExNullParamException. The Type overload
        ''' appends the container type, for example "DALDATORBaseUserControl for MyApp.MainForm",
        ''' and throws NullReferenceException when given Nothing.
        ''' </summary>
        Sub New()
            ' First call MyBase.New(), but send our default message.
            MyBase.New("DALDATORBaseUserControl")
        End Sub

        ''' <summary>
        ''' Modify the message, but then call base (original) constructor.
        ''' </summary>
        ''' <param name="vContainerType">Type of the container.</param>
        Sub New(ByVal vContainerType As Type)
            ' Call base constructor, but modify the message

            MyBase.New("DALDATORBaseUserControl for " + vContainerType.ToString())
        End Sub

    End Class

End Namespace
