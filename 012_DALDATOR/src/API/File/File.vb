' Relays the load and save stream notifications to any listeners. Each function raises its
' matching event with the argument object it receives and then returns that same argument, so a
' caller can read back what the handlers did with it.
Imports System.Drawing.Imaging
Imports System.IO
Imports DALDATOR.Devices

Namespace API.File
  Public Module File

#Region " Loading - 3DLL - AP3DLL_FileStreamLoad... "

    Public Event AP3DLL_FileStreamLoadBegin(ByVal e As FileStreamLoadBeginEventArgs)
    Public Function FileStreamLoadBegin(ByVal e As FileStreamLoadBeginEventArgs) As FileStreamLoadBeginEventArgs
      ' RaiseEvent calls the attached handlers one after another before returning. With no handler
      ' attached it does nothing, and the argument comes back untouched.
      RaiseEvent AP3DLL_FileStreamLoadBegin(e)
      Return e
    End Function
    Public Event AP3DLL_FileStreamLoading(ByVal e As FileStreamLoadingEventArgs)
    Public Function FileStreamLoading(ByVal e As FileStreamLoadingEventArgs) As FileStreamLoadingEventArgs
      RaiseEvent AP3DLL_FileStreamLoading(e)
      Return e
    End Function

#End Region

#Region " Saving - 3DLL - AP3DLL_FileStreamSave... "

    Public Event AP3DLL_FileStreamSaveBegin(ByVal e As FileStreamSaveBeginEventArgs)
    Public Function FileStreamSaveBegin(ByVal e As FileStreamSaveBeginEventArgs) As FileStreamSaveBeginEventArgs
      RaiseEvent AP3DLL_FileStreamSaveBegin(e)
      Return e
    End Function
    Public Event AP3DLL_FileStreamSaving(ByVal e As FileStreamSavingEventArgs)
    Public Function FileStreamSaving(ByVal e As FileStreamSavingEventArgs) As FileStreamSavingEventArgs
      RaiseEvent AP3DLL_FileStreamSaving(e)
      Return e
    End Function

#End Region

  End Module
End Namespace
