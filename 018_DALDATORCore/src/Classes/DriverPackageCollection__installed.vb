' Keeps the list of installed driver packages in step with the system INF directory. refreshMethod
' first rebuilds the driver-file list from oem*.inf files that match a template by provider or
' VID. Only when that step reports a change does it regroup the installed driver files into
' DriverPackage items, and the base refresh runs in every case. _lastItmCount and the force flag
' together decide whether the directory scan rebuilds anything. DPInstRemoveDriverPackages removes
' each installed package through DPInst, then refreshes so the collection shows what is left.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager.Functions
Imports System.Linq
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DriverPackageCollection__installed
    Inherits DriverPackageCollection
    Implements IDriverPackageCollection__installed

    ''' <summary>
    ''' Number of files the INF directory held at the last scan. Only a change in count triggers a
    ''' rebuild, so swapping one file for another at the same total is picked up only when the force
    ''' flag is set.
    ''' </summary>
    Private _lastItmCount As Integer

    Protected Overrides Function CreateNotificationsObject() As IT
      Return New DriverPackageCollectionNotification__installed(Me)
    End Function

    Public Overrides Function ToString() As String
      Return MyBase.ToString.Replace("DRVs", "DRVs__installed")
    End Function

    Public Sub New(ByVal deviceManager As IDeviceManager)
      MyBase.New(deviceManager)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
      MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
      Return New ToolContextMenuDeviceManager__DriverPackages__installed(DeviceManager)
    End Function

    Public Overridable Overloads Function DPInstRemoveDriverPackages() As ExeResponse Implements IDriverPackageCollection__installed.DPInstRemoveDriverPackages
      Dim result As New ExeResponse
      Dim resultsHARDWARE_Ids As New List(Of ExeResponse)
      Dim DriverPackages As New List(Of IDriverPackage)
      ' The items are copied into a separate list so the loop walks a fixed snapshot while each
      ' package is being removed.
      DriverPackages.AddRange(Me)
      For Each itm In DriverPackages
        If itm.Installed Then
          result = itm.DPInstRemoveDriverPackage
          resultsHARDWARE_Ids.Add(result)
          If result.IsSuccess Then
          Else
          End If
        End If
      Next
      ' Refresh runs before the responses are merged so that Me.Count shows the packages still
      ' present. Whether none remain is passed to getResponseFromResponses along with every
      ' per-package response.
      Refresh()
      Return getResponseFromResponses(resultsHARDWARE_Ids, Me.Count = 0, Enums.ExeWrapperType.DPInst)
    End Function

    Protected Overrides Function refreshMethod() As Boolean
      ' Because of AndAlso, packages are regrouped only when refresh_driverFiles returned True.
      ' The non-short-circuit Or makes MyBase.refreshMethod run every time, and the result is True
      ' if either side reported a change.
      Return (refresh_driverFiles() AndAlso refresh_driverPackages()) Or MyBase.refreshMethod
    End Function
    Private Function refresh_driverFiles() As Boolean
      Dim isDirty As Boolean = False

      Dim fileNames() As String = IO.Directory.GetFiles(Common.DeviceManager.Properties.DeviceManger.INFDir)

      ' When DPInst cannot launch, every driver file is disposed and the call reports dirty.
      If DeviceManager.DPInst.CanLaunch = False Then
        For Each itm In _driverFiles
          itm.Dispose()
        Next
        _driverFiles.Clear()
        isDirty = True
      Else
        If _lastItmCount <> fileNames.Length OrElse _forceItemsRefreshByNextDeviceManagerRefresh Then
          _forceItemsRefreshByNextDeviceManagerRefresh = False
          isDirty = True
          Dim progressBegun As Boolean = False
          ' Progress is begun only when no run is active, and it is completed at the end only if
          ' it was begun here, so an outer refresh keeps ownership of its progress.
          If Progress.IsRunning = False Then
            progressBegun = True
            Progress.RaiseProgressBegin()
          End If

          Progress.ReportProgress(0, fileNames.Length)

          For Each itm In _driverFiles
            itm.Dispose()
          Next
          _driverFiles.Clear()
          Dim lower As String
          Dim i As Integer = 0

          For Each fn In fileNames
            i += 1
            Progress.ReportProgress(i, fileNames.Length)

            lower = IO.Path.GetFileName(fn).ToLower
            ' The filter is case-insensitive: only names shaped like oem12.inf pass.
            If Not lower.StartsWith("oem") Then Continue For
            If Not lower.EndsWith(".inf") Then Continue For

            Dim itm As DriverFile = Nothing
            ' A file that fails to load is logged and skipped.
            Try
              itm = New DriverFile(fn, DeviceManager)
            Catch ex As Exception
              WriteLine(DeviceManger.StudySubject.errors, ex.Message)
            End Try

            If itm Is Nothing Then Continue For
            If String.IsNullOrEmpty(itm.Provider) Then GoTo Lb_Cont
            If String.IsNullOrEmpty(itm.VID) Then GoTo Lb_Cont

            ' The first template whose provider or VID matches, compared case-insensitively,
            ' decides the outcome. The file is kept only if IsOemAndCanBeFoundInSetupDrivers is
            ' True; otherwise Exit For skips the remaining templates.
            For Each _template As DriverPackage In Me.Templates
              If itm.Provider.ToLower = _template.Provider.ToLower OrElse
                  itm.VID.ToLower = _template.VID.ToLower Then
                If itm.IsOemAndCanBeFoundInSetupDrivers = False Then Exit For
                _driverFiles.Add(itm)
                GoTo Lb_Cont
              End If
            Next
' Every file not added to _driverFiles reaches this point and is disposed, including files with no
' provider or VID.
Lb_Cont:
            If _driverFiles.Contains(itm) Then Continue For
            itm.Dispose()
            itm = Nothing
          Next

          sortList(_driverFiles)
          WriteLine(DeviceManger.StudySubject.newItems, "Neue Elemente Erstellt    >>DriverFiles..")
          If progressBegun Then
            Progress.RaiseProgressCompleted()
          End If

        End If
      End If

      ' The count is recorded even when DPInst is unavailable, so the next scan compares against
      ' it.
      Me._lastItmCount = fileNames.Length
      Return isDirty
    End Function


    Protected Overrides Sub OnMonitoredContentChanged(ByVal e As EventArgs.MonitorContentChangedEventArgs)
      MyBase.OnMonitoredContentChanged(e)
    End Sub


    ''' <summary>
    ''' Clears all packages, then groups the installed driver files. Each pass takes the first
    ''' installed file still to check as the seed and collects every installed file with the same
    ''' Provider, DriverDate and DriverVersion. Those files are removed from the list and wrapped in
    ''' one package. For example, A and B with the same provider, date and version, plus C with a
    ''' newer version, give two packages: {A, B}, then {C}.
    ''' </summary>
    Private Function refresh_driverPackages() As Boolean
      'remove removed
      Clear(True)

      'add added
      Dim driverFiles_toCheck As New List(Of IDriverFile)
      driverFiles_toCheck.AddRange(Me.InstDriversFiles)

      Do
        Dim driverFiles_ProviderSimilar As New List(Of IDriverFile)
        For Each driverFile_Check In driverFiles_toCheck
          If driverFile_Check.Installed = False Then Continue For
          If driverFiles_ProviderSimilar.Count = 0 Then
            driverFiles_ProviderSimilar.Add(driverFile_Check)
          Else
            Dim df_1 As IDriverFile = driverFiles_ProviderSimilar(0)
            Dim df_2 As IDriverFile = driverFile_Check
            If df_1.Provider = df_2.Provider AndAlso
               df_1.DriverDate = df_2.DriverDate AndAlso
               df_1.DriverVersion = df_2.DriverVersion Then
              driverFiles_ProviderSimilar.Add(driverFile_Check)
            End If
          End If
        Next
        For Each driverFile_ProviderSimilar In driverFiles_ProviderSimilar
          driverFiles_toCheck.Remove(driverFile_ProviderSimilar)
        Next
        If driverFiles_ProviderSimilar.Count > 0 Then
          Dim driverPackage As New DriverPackage(DeviceManager, driverFiles_ProviderSimilar.ToArray, True)
          ' Whatever tryCreateDriverPackageNewUsingAvailableTemplates returns is what gets added.
          driverPackage = tryCreateDriverPackageNewUsingAvailableTemplates(driverPackage)
          Me.Add(driverPackage)
        End If
      Loop While driverFiles_toCheck.Count > 0
      If (Me.Count > 0) Then
        WriteLine(DeviceManger.StudySubject.newItems, "Neue Elemente Erstellt    >>DriverPackages")
      End If

      ' Always returns True, so a refresh that reaches this step counts as a change.
      Return True
    End Function
  End Class
End Namespace
