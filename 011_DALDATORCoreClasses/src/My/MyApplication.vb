' Handles application-level events: any unhandled exception is shown in full in a critical message
' box. Startup runs once and, only for one specific user account running from a bin\debug folder,
' copies freshly built libraries into the project's Resources folder. When normal probing fails,
' AssemblyResolve loads the four known libraries from embedded resource bytes. It caches each one
' by simple name, so every later request for that name gets the same Assembly instance.
Imports System.IO
Imports System.Reflection

Namespace My
  Partial Class MyApplication
    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
      MsgBox(e.Exception.ToString, MsgBoxStyle.Critical)
    End Sub

    Private programmstarted As Boolean

    Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
      ' The flag makes the Startup body run at most once, even if the event is raised again.
      If programmstarted Then Exit Sub
      programmstarted = True
      'pre debug machine ... -----------------------------------------------------------------------------
      If My.User.Name = "DEVDOMAIN\developer" Then
        ' The relative paths below are resolved against the current directory, so they only point
        ' at the sibling projects and this project's Resources folder when the process starts
        ' inside bin\debug.
        If CurDir().ToLower.Contains("\bin\debug") = True Then
          Dim tSource As New System.IO.FileInfo("..\..\..\..\Core\Control\bin\Debug\DALDATOR.Core.dll")
          Dim tTarget As New System.IO.FileInfo("..\..\Resources\DALDATOR.Core.dll")
          ' File.Copy without the overwrite flag fails when the target exists, so each target is
          ' deleted first. File.Delete does not fail when the target is already missing.
          File.Delete(tTarget.FullName)
          File.Copy(tSource.FullName, tTarget.FullName)
          tSource = New System.IO.FileInfo("..\..\..\..\DeviceManager\Control\bin\Debug\DALDATOR.DeviceManager.dll")
          tTarget = New System.IO.FileInfo("..\..\Resources\DALDATOR.DeviceManager.dll")
          File.Delete(tTarget.FullName)
          File.Copy(tSource.FullName, tTarget.FullName)
          tSource = New System.IO.FileInfo("..\..\..\..\DeviceManager\TestApp\bin\Debug\Interop.Shell32.dll")
          tTarget = New System.IO.FileInfo("..\..\Resources\Interop.Shell32.dll")
          File.Delete(tTarget.FullName)
          File.Copy(tSource.FullName, tTarget.FullName)
          tSource = New System.IO.FileInfo("..\..\..\..\DeviceManager\External\Interop.WUApiLib.dll")
          tTarget = New System.IO.FileInfo("..\..\Resources\Interop.WUApiLib.dll")
          File.Delete(tTarget.FullName)
          File.Copy(tSource.FullName, tTarget.FullName)
        End If
      End If
      'pre debug machine ... -----------------------------------------------------------------------------
    End Sub

    Private WithEvents MyDomain As AppDomain = AppDomain.CurrentDomain
    ''' <summary>
    ''' Keyed by simple name, ignoring case. Loading the same bytes twice would give two distinct
    ''' Assembly instances whose types do not match each other.
    ''' </summary>
    Private ReadOnly loadedAssemblies As New Dictionary(Of String, Reflection.Assembly)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Raised only when normal probing fails. The requested name is matched by simple name and loaded
    ''' once from embedded bytes; any other name returns Nothing and the load fails as usual.
    ''' </summary>
    Private Function MyDomain_AssemblyResolve(sender As Object, args As System.ResolveEventArgs) As Reflection.Assembly Handles MyDomain.AssemblyResolve
      Dim name As String = New AssemblyName(args.Name).Name
      Dim loaded As Reflection.Assembly = Nothing
      If loadedAssemblies.TryGetValue(name, loaded) Then Return loaded
      ' The upper-invariant match makes the resource choice case-insensitive, consistent with the
      ' cache comparer.
      Select Case name.ToUpperInvariant()
        Case "DALDATOR.CORE" : loaded = [Assembly].Load(My.Resources.Resources.DALDATOR_Core)
        Case "INTEROP.SHELL32" : loaded = [Assembly].Load(My.Resources.Resources.Interop_Shell32)
        Case "INTEROP.WUAPILIB" : loaded = [Assembly].Load(My.Resources.Resources.Interop_WUApiLib)
        Case "DALDATOR.DEVICEMANAGER" : loaded = [Assembly].Load(My.Resources.Resources.DALDATOR_DeviceManager)
        Case Else : Return Nothing
      End Select
      ' Cached before returning, so a repeat request hits the TryGetValue shortcut instead of
      ' loading the bytes again.
      loadedAssemblies(name) = loaded
      Return loaded
    End Function

  End Class
End Namespace
