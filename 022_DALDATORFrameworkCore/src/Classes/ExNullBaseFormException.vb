Namespace Classes
    ''' <summary>
    ''' Exception: for missing form
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Class ExNullBaseFormException
        Inherits ExNullParamException
        Implements INTERFACEs.IException

        ''' <summary>
        ''' Passes text naming DALDATORBaseForm to ExNullParamException. The Type overload appends
        ''' the form type, for example "DALDATORBaseForm for MyApp.MainForm", and throws
        ''' NullReferenceException when given Nothing.
        ''' </summary>
        Sub New()
            ' First call MyBase.New(), but send our default message.
            MyBase.New("DALDATORBaseForm")
        End Sub

        ''' <summary>
        ''' Modify the message, but then call base (original) constructor.
        ''' </summary>
        ''' <param name="vContainerType">Type of the form.</param>
        Sub New(ByVal vContainerType As Type)
            ' Call base constructor, but modify the message

            MyBase.New("DALDATORBaseForm for " + vContainerType.ToString())
        End Sub

    End Class

End Namespace
