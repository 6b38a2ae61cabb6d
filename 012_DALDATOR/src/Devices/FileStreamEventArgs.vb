#Region "imports"

Imports System.Runtime.Serialization

#End Region

Namespace Devices
#Region "FileStreamLoadEventArgs"
    ''' <summary>
    ''' Loading Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamLoadEventArgs
        Inherits FileStreamEventArgs

        ''' <summary>
        ''' Creates a new FileStreamLoadEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename from which data will be loaded</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' All four arguments go unchanged to the base class, whose Info is what Load reads
            ' from.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

        ''' <summary>
        ''' Loads a string value from the internal storage
        ''' </summary>
        ''' <param name="name">the name of the string value</param>
        ''' <param name="def">the default value that will be applied in case of an error while loading</param>
        ''' <returns>the loaded string</returns>
        ''' <remarks></remarks>
        Function Load(ByVal name As String, ByVal def As String) As String
            ' GetString throws when no entry with this name exists or it cannot become a string.
            ' Every exception is caught, so a missing or unreadable setting yields def instead of
            ' aborting the load. A def of Nothing is returned as Nothing.
            Try
                Return MyBase.Info.GetString(name)
            Catch ex As Exception
                Return def
            End Try
        End Function

    End Class


    ''' <summary>
    ''' During Loading Progress Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamLoadingEventArgs
        Inherits FileStreamLoadEventArgs

        ''' <summary>
        ''' Creates a new FileStreamLoadingEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename from which data will be loaded</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Adds nothing to FileStreamLoadEventArgs; the instance differs only in type, and Load
            ' is inherited, so it works the same here.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Loading Begin Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamLoadBeginEventArgs
        Inherits FileStreamLoadEventArgs

        ''' <summary>
        ''' Creates a new FileStreamLoadBeginEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename from which data will be loaded</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Same shape as the other load arguments; only the type tells this stage apart from
            ' the rest.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

    End Class

#End Region

#Region "FileStreamSaveEventArgs"

    ''' <summary>
    ''' Saving Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamSaveEventArgs
        Inherits FileStreamEventArgs

        ''' <summary>
        ''' Creates a new FileStreamSaveEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename to which data will be saved</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Names given to Save here are the names Load must later ask for, since both read and
            ' write a SerializationInfo by name.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

        ''' <summary>
        ''' Saves a string value to the internal storage
        ''' </summary>
        ''' <param name="name">the name of the string value</param>
        ''' <param name="value">the value to save</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal name As String, ByVal value As String)
            ' AddValue throws if the name was already added to this Info. The exception is
            ' discarded, so a second Save under the same name leaves the first value in place and
            ' the caller gets no signal. Other failures are discarded the same way.
            Try
                MyBase.Info.AddValue(name, value)
            Catch ex As Exception

            End Try
        End Sub

    End Class

    ''' <summary>
    ''' During Saving Progress Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamSavingEventArgs
        Inherits FileStreamSaveEventArgs

        ''' <summary>
        ''' Creates a new FileStreamSavingEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename to which data will be saved</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Only the type differs from FileStreamSaveEventArgs; Save is inherited and behaves
            ' the same.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Saving Begin Event Arguments
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Diagnostics.DebuggerNonUserCode()>
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class FileStreamSaveBeginEventArgs
        Inherits FileStreamSaveEventArgs

        ''' <summary>
        ''' Creates a new FileStreamSaveBeginEventArgs instance to work with
        ''' </summary>
        ''' <param name="fullfilename">the full filename to which data will be saved</param>
        ''' <param name="serializedobject">the serialized object(s)</param>
        ''' <param name="info">the Formatterinfo</param>
        ''' <param name="context">the formatter context</param>
        ''' <remarks></remarks>
        Sub New(ByVal fullfilename As String, ByVal serializedobject As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Also adds nothing; the start of saving is told apart from progress by type alone.
            MyBase.New(fullfilename, serializedobject, info, context)
        End Sub

    End Class

#End Region

End Namespace
