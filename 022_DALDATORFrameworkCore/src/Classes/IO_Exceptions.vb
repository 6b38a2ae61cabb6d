Option Explicit On

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

  ''' <summary>
  ''' Ausnahmeklasse zur Beschreibung eines Ladeprozesses für Module
  ''' </summary>
  Public Class ExBadModuleException
    Inherits Exception
    Implements IException

    ''' <summary>
    ''' Konstruktor für "module is badly dimensioned" exception
    ''' </summary>
    Public Sub New(ByVal vMessage As String)
      MyBase.New(vMessage)
    End Sub

  End Class

  ''' <summary>
  ''' The message names the missing module, e.g. vFunctionName "Print" gives "No Print module
  ''' found.".
  ''' </summary>
  Public Class ExBadIoModuleException
    Inherits ExBadModuleException
    Implements IException

    ''' <summary>
    ''' Konstruktor "No IO Module found" exception
    ''' </summary>
    Public Sub New(ByVal vFunctionName As String)
      MyBase.New(String.Format("No {0} module found.", vFunctionName))
    End Sub

  End Class

  Public Class ExDeviceLostException
    Inherits Exception
    Implements IException

    ''' <summary>
    ''' Konstruktor "DeviceLostExeption" exception
    ''' </summary>
    Public Sub New(ByVal vInnerException As Exception)
      ' Fixed message; the cause stays available as InnerException.
      MyBase.New("Device lost", vInnerException)
    End Sub

  End Class

  Public Class ExDeviceOpenException
    Inherits Exception
    Implements IException

    ''' <summary>
    ''' Konstruktor "DeviceOpenExeption" exception
    ''' </summary>
    Public Sub New(ByVal vInnerException As Exception)
      ' Fixed message, with the cause kept as InnerException.
      MyBase.New("Device can not be opend", vInnerException)
    End Sub

  End Class

End Namespace
