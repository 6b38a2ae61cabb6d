Imports System.Runtime.Serialization

Namespace Devices
    ''' <summary>
    ''' What every file stream (.cfg) load or save step hands to the plug-ins: the file, the object
    ''' being serialized and the formatter's SerializationInfo, where settings are read and written
    ''' by name.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class FileStreamEventArgs
        Inherits EventArgs

        Protected Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.FullFileName = fullfilename
            Me.SerializedObject = serializedobject
            Me.Info = info
            Me.Context = context
        End Sub

        Public ReadOnly Property FullFileName As String
        Public ReadOnly Property SerializedObject As Object
        Public ReadOnly Property Info As SerializationInfo
        Public ReadOnly Property Context As StreamingContext

        Public Overrides Function ToString() As String
            Return FullFileName
        End Function
    End Class
End Namespace
