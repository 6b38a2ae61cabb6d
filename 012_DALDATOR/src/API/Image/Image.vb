' Picks an icon and a key for a port, device, sensor or parameter entry, judged by which of the
' address strings are filled in. GetWantedImage first sorts the arguments into a kind, using the
' Is…Settings tests in a fixed order. GetImageBySettings then raises an event so a handler can
' supply its own image and key through the ByRef parameters. When no handler supplies an image, it
' falls back to the resource image for that kind. The devbaud value is passed along but never
' affects the choice.
Imports System.Drawing

Namespace API.Image
  Public Module Image

#Region " AP3DLL_GetImageBySettings "

    ''' <summary>
    ''' Handlers write to imagekey and image to supply their own icon, and wantedimage carries the
    ''' kind that was already worked out.
    ''' </summary>
    Public Event AP3DLL_GetImageBySettings(ByRef imagekey As String, ByRef image As Bitmap, _
                                           ByVal port As String, ByVal devadr As String, _
                                           ByVal devbaud As Integer, ByVal senadr As String, _
                                           ByVal paramname As String, _
                                           ByVal wantedimage As WantedImage)

    Public Function GetImageBySettings(ByRef imagekey As String, ByRef image As Bitmap, ByVal port As String, _
                                       ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, _
                                       ByVal paramname As String) As Boolean
      Dim wanted = GetWantedImage(port, devadr, devbaud, senadr, paramname)

      ' Settings that fit no kind return False with no image, and the event is not raised.
      If wanted = WantedImage.BadGetImageArguments Then
        image = Nothing
        Return False
      End If

      ' Clearing image before the event means a non-Nothing image afterwards can only have come
      ' from a handler.
      image = Nothing
      RaiseEvent AP3DLL_GetImageBySettings(imagekey, image, port, devadr, devbaud, senadr, paramname, wanted)

      ' A handler's image wins, and imagekey then holds whatever the handler left in it, which may
      ' be the caller's original value.
      If image IsNot Nothing Then
        Return True
      End If

      Select Case wanted
        Case WantedImage.Port
          imagekey = "port"
          image = Global.DALDATOR.API.Resources22.Resources22.port16
          Return True
        Case WantedImage.Device
          imagekey = "dev"
          image = Global.DALDATOR.API.Resources22.Resources22.dev16
          Return True
        Case WantedImage.Sensor
          imagekey = "sen"
          image = Global.DALDATOR.API.Resources22.Resources22.sen16
          Return True
        Case WantedImage.Parameter
          ' "temp" and "tint" share one resource but keep their own names as keys, while any other
          ' name, such as "level", gets the key "param".
          Select Case paramname
            Case "temp"
              imagekey = paramname
              image = Global.DALDATOR.API.Resources22.Resources22.temp16
            Case "tint"
              imagekey = paramname
              image = Global.DALDATOR.API.Resources22.Resources22.temp16
            Case Else
              imagekey = "param"
              image = Global.DALDATOR.API.Resources22.Resources22.par16
          End Select
          Return True
      End Select

      ' Reached only by a WantedImage value that has no case above.
      Return False
    End Function

    ''' <summary>
    ''' BadGetImageArguments comes first, so it is the enum's default value of 0.
    ''' </summary>
    Public Enum WantedImage
      BadGetImageArguments
      Port
      Device
      Sensor
      Parameter
    End Enum

    ''' <summary>
    ''' The first test that matches wins. For example, port "A", devadr "5", senadr "" and paramname
    ''' "" fail the port test because devadr is set, then pass the device test, giving Device.
    ''' </summary>
    Public Function GetWantedImage(ByVal port As String, ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, ByVal paramname As String) As WantedImage
      If IsPortSettings(port, devadr, devbaud, senadr, paramname) Then
        Return WantedImage.Port
      ElseIf IsDeviceSettings(port, devadr, devbaud, senadr, paramname) Then
        Return WantedImage.Device
      ElseIf IsSensorSettings(port, devadr, devbaud, senadr, paramname) Then
        Return WantedImage.Sensor
      ElseIf IsParameterSettings(port, devadr, devbaud, senadr, paramname) Then
        Return WantedImage.Parameter
      Else
        Return WantedImage.BadGetImageArguments
      End If
    End Function

    ''' <summary>
    ''' VB string comparison treats Nothing as equal to "", so a Nothing argument counts as empty
    ''' here. DebuggerNonUserCode makes the debugger step over these tests.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Function IsPortSettings(ByVal port As String, ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, ByVal paramname As String) As Boolean
      If port <> "" AndAlso devadr = "" AndAlso senadr = "" AndAlso paramname = "" Then
        Return True
      Else
        Return False
      End If
    End Function
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Function IsDeviceSettings(ByVal port As String, ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, ByVal paramname As String) As Boolean
      If port <> "" AndAlso devadr <> "" AndAlso senadr = "" AndAlso paramname = "" Then
        Return True
      Else
        Return False
      End If
    End Function
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Function IsSensorSettings(ByVal port As String, ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, ByVal paramname As String) As Boolean
      If port <> "" AndAlso devadr <> "" AndAlso senadr <> "" AndAlso paramname = "" Then
        Return True
      Else
        Return False
      End If
    End Function
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Function IsParameterSettings(ByVal port As String, ByVal devadr As String, ByVal devbaud As Integer, ByVal senadr As String, ByVal paramname As String) As Boolean
      ' Only paramname decides this, so a non-empty name gives Parameter even when port is empty.
      ' Port "", devadr "x" with the rest empty matches no test and gives BadGetImageArguments.
      If paramname <> "" Then
        Return True
      Else
        Return False
      End If
    End Function

#End Region

  End Module
End Namespace
