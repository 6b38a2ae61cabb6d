' Provides module-level helpers for the device-manager library. They log by subject, turn error,
' warning and info notify lists into an icon or a numbered text, and read and write driver dates
' and versions. They also locate INF files and driver registry data, and choose driver packages
' that match a hardware ID. Notify data flows from an IT object through null, busy and disposal
' checks into overloads that share one priority order: errors, then warnings, then infos, then
' success. Package lookups read the device manager's installed and setup collections and filter
' out duplicates by provider, date and version, and GetBestSupportedDriverPackageFromDrivers picks
' one package from such a list. State kept between calls is the supportedDriverPackages list,
' which each lookup clears and refills, and the application log captured once in _log.
Imports System.Drawing



Namespace Common.DeviceManager.Functions
    ''' <summary>
    ''' Because this is a Module, every member is shared across the process, so the
    ''' supportedDriverPackages list and the _log reference are single instances used by all callers
    ''' and threads.
    ''' </summary>
    Public Module DeviceManger


#Region "gloabl configuration for DALDATOR.DeviceManager.dll"

        ''' <summary>
        ''' Subjects passed to WriteLine. usbWatcher, guiUpdate, refresh and newItems are dropped
        ''' there without being logged, while all other subjects reach the log, wrapperAnswers with
        ''' extra formatting.
        ''' </summary>
        Public Enum StudySubject
            errors
            usbWatcher
            guiUpdate
            refresh
            wrapperCommands
            wrapperAnswers
            newItems
            waitSignal
            Information
        End Enum

#End Region


#Region "gloabl functions for DALDATOR.DeviceManager.dll"


        ''' <summary>
        ''' Gets a translation from a languageObject
        ''' </summary>
        Friend Function [Get](ByVal name As Core.Enums.TranslateDeviceManager, ByVal language As Core.Classes.Language) As String
            Dim DeviceManagerRM As String = Nothing

            ' Only ConnectUsbToInstall has a built-in English default, and any other name leaves
            ' the default as Nothing. The {0} and {1} placeholders are left unformatted, so the
            ' caller must run String.Format on the result.
            Select Case name

                Case Core.Enums.TranslateDeviceManager.ConnectUsbToInstall
                    DeviceManagerRM = "Before proceeding with the installation:{0}{0}" + _
                        "1- Connect all USB devices to be installed {0}{0}" + _
                        "2- Disconnect non-to-install USB devices {0}{0}" + _
                        "3- Wait until all pop-up windows disappears " + _
                        "in case the OS tries to install automatically from the windows update {0}{0}{0}" + _
                        "Click {1} to start the installation"


            End Select
            ' Without a language object the built-in default is returned as it is; otherwise the
            ' language object receives both the name and the default and decides the text.
            Return If(language Is Nothing, DeviceManagerRM, language.Get(name, DeviceManagerRM))
        End Function

        ''' <summary>
        ''' A function to check if the given control can still be invoked,
        ''' since destroying an object before destroying its inside threads could lead to a serious error (System.ObjectDisposedException)
        ''' </summary>
        Public Function CanInvoke(ByVal invokableObject As Windows.Forms.Control) As Boolean
            ' Invoke runs the empty canInvokeMethod on the control's thread and blocks until it
            ' finishes, so success shows the control could still marshal a call. Any exception,
            ' such as ObjectDisposedException or the error for a control whose window handle is
            ' not created, becomes False instead of being thrown.
            Try
                invokableObject.Invoke(Sub() canInvokeMethod())
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Empty target for CanInvoke: only whether the Invoke call completes matters, not any work
        ''' done here.
        ''' </summary>
        Private Sub canInvokeMethod()

        End Sub

        ''' <summary>
        ''' Gives True for any notify that is not Nothing; the notify's content is not examined.
        ''' </summary>
        Friend Function canAddNotify(ByVal notify As Core.INTERFACEs.IUserNotify) As Boolean
            If notify Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function


#Region "VersionTryParse/DateTimeTryParse"

        ''' <summary>
        ''' Reads month, day and year, in that order, from a string split on '/' or '-', which is
        ''' the order DriverDateToText writes. A string containing '/' is split on '/' even if it
        ''' also contains '-'. Nothing, or a string with neither separator, gives Nothing, which for
        ''' a Date return is the default DateTime value rather than a null.
        ''' </summary>
        Public Function DateFromString(ByVal s As String) As Date
            If s Is Nothing Then
                Return Nothing
            End If

            s = Trim(s)

            Dim splits As String() = Nothing
            If s.Contains("/") Then
                splits = s.Split(New Char() {"/"c})
            ElseIf s.Contains("-") Then
                splits = s.Split(New Char() {"-"c})
            End If
            If splits Is Nothing Then
                Return Nothing
            Else
                ' The input needs at least three numeric parts: fewer parts throw
                ' IndexOutOfRangeException and a non-numeric part makes CInt throw, while any
                ' parts after the third are ignored.
                Return New DateTime(CInt(splits(2)), CInt(splits(0)), CInt(splits(1)))
            End If

        End Function

        ''' <summary>
        ''' Parses s to a version, missing parts are filled with 0
        ''' </summary>
        Public Function VersionFromString(ByVal s As String) As Version
            ' Nothing, or a string without any dot, gives Nothing, so a bare major number such as
            ' "5" is rejected rather than padded.
            If s Is Nothing Then
                Return Nothing
            End If
            If Not s.Contains(".") Then
                Return Nothing
            End If

            s = Trim(s)
            While s.Split(New Char() {"."c}).Length < 4
                s += ".0"
            End While

            Return New Version(s)
        End Function

#End Region

#Region "NullRegistry/NotNulRegistry"

        Public Function IsNotNullRegistry(ByVal s As Core.Classes.UsbRegistrycore) As Boolean
            Return Not IsNullRegistry(s)
        End Function

        ''' <summary>
        ''' A registry wrapper counts as null both when the reference is Nothing and when its key is
        ''' absent, so callers can use one test before reading values; IsNotNullRegistry is the
        ''' exact negation.
        ''' </summary>
        Public Function IsNullRegistry(ByVal s As Core.Classes.UsbRegistrycore) As Boolean
            If s Is Nothing Then
                Return True
            ElseIf Not s.HKeyExists Then
                Return True
            Else
                Return False
            End If
        End Function


#End Region


#Region "INFfile"


        ''' <summary>
        ''' Adding the direcotry prefix to the infFilename
        ''' </summary>
        Public Function AppendINF_DirToFile(ByVal infFilename As String) As String
            ' The directory and the file name are joined with no separator in between, so any path
            ' separator must come from what CcDir returns for the INF directory setting.
            Return String.Format("{0}{1}", Core.Classes.DirectoryEx.CcDir(Properties.DeviceManger.INFDir), infFilename)
        End Function

#End Region


        Public Function RegistryExists(ByVal hkey As String) As Boolean
            If String.IsNullOrEmpty(hkey) Then
                Return False
            Else
                ' Nothing or an empty path is reported as missing without touching the registry.
                ' Otherwise the Using block disposes the opened key as soon as the check is done,
                ' since only whether GetSubReg returned a key matters.
                Using subReg As Microsoft.Win32.RegistryKey = Core.Classes.RegistryEx.GetSubReg(hkey)
                    Return subReg IsNot Nothing
                End Using
            End If
        End Function


        ''' <summary>
        ''' Keeps or replaces the caller's current DriverFile so that it follows the INF file named
        ''' in the registry. Because curInfDriverInfo is passed ByVal, the caller must store the
        ''' return value, and the object it passed in may have been disposed. When driverRegistry is
        ''' Nothing or its driver-info key is missing, the current object is returned untouched.
        ''' </summary>
        Public Function TryCreateInfDriverInfo(ByVal driverRegistry As Core.Classes.DriverRegistry, ByVal curInfDriverInfo As Core.Classes.DriverFile) As Core.Classes.DriverFile

            If driverRegistry IsNot Nothing AndAlso driverRegistry.RegUsbDriverInfo.HKeyExists Then
                ''for win server 2003 (and other OS), the inf filename is part without the full path like "X.INF"
                ''So we can not check on its file existence
                Dim infFileFullname As String = driverRegistry.infFilefullname
                If System.IO.File.Exists(infFileFullname) Then
                    ' A new DriverFile is built only when there is none yet or its path differs
                    ' from the registry's, compared case-insensitively through ToLower, so
                    ' repeated calls for an unchanged INF reuse the same object.
                    If curInfDriverInfo Is Nothing OrElse curInfDriverInfo.infFilefullname.ToLower <> infFileFullname.ToLower Then
                        If TypeOf curInfDriverInfo Is IDisposable Then
                            DirectCast(curInfDriverInfo, IDisposable).Dispose()
                        End If
                        curInfDriverInfo = Nothing
                        Try
                            curInfDriverInfo = New Core.Classes.DriverFile(infFileFullname)
                        Catch ex As Exception
                            ' If construction fails but the file is still there, the exception is
                            ' rethrown. If the file vanished in the meantime, the failure is
                            ' swallowed and Nothing is returned.
                            If System.IO.File.Exists(infFileFullname) Then
                                Throw ex
                            End If
                        End Try
                    End If
                Else
                    ' The registry names a file that is not on disk, so any previous DriverFile is
                    ' disposed and the result is Nothing.
                    If TypeOf curInfDriverInfo Is IDisposable Then
                        DirectCast(curInfDriverInfo, IDisposable).Dispose()
                    End If
                    curInfDriverInfo = Nothing
                End If
            End If
            Return curInfDriverInfo
        End Function


#Region "GetNotify/GetMessage"


        ''' <summary>
        ''' Generates notify image based on errors and warnings and infos
        ''' </summary>
        ''' <param name="considerInfos">if True Infos are considered</param>
        Public Function GetNotifyImageFrom(ByVal T As Core.INTERFACEs.IT, ByVal considerInfos As Boolean) As Bitmap

            ' Returns no image while T is Nothing, busy or disposed, or while any of its three
            ' collections is Nothing, so the caller shows no status at all instead of one built
            ' from incomplete data.
            If T Is Nothing Then
                Return Nothing
            ElseIf T.IsBusy Then
                Return Nothing
            ElseIf T.IsDisposed Then
                Return Nothing
            ElseIf T.Errors Is Nothing Then
                Return Nothing
            ElseIf T.Warnings Is Nothing Then
                Return Nothing
            ElseIf T.Infos Is Nothing Then
                Return Nothing
            Else
                ' The overloads below receive the Copy results of the three collections rather
                ' than the collection properties themselves.
                Dim errors As Core.Classes.TNotifyCollection = T.Errors.Copy
                Dim warnings As Core.Classes.TNotifyCollection = T.Warnings.Copy
                Dim infos As Core.Classes.TNotifyCollection = T.Infos.Copy


                ' Without infos, the two-list overload passes Nothing for infos, so a T that has
                ' only infos shows the ok image.
                If considerInfos Then
                    Return GetNotifyImageFrom(errors, warnings, infos)
                Else
                    Return GetNotifyImageFrom(errors, warnings)
                End If
            End If
        End Function

        ''' <summary>
        ''' Behaves like the three-list overload with infos set to Nothing, so only errors and
        ''' warnings can move the image away from ok.
        ''' </summary>
        Public Function GetNotifyImageFrom(ByVal errors As IList(Of Core.INTERFACEs.IUserNotify), ByVal warnings As IList(Of Core.INTERFACEs.IUserNotify)) As Bitmap
            Return GetNotifyImageFrom(errors, warnings, Nothing)
        End Function

        ''' <summary>
        ''' return error or warning notify (return false for info or successful work)
        ''' </summary>
        Public Function isFatalNotify(ByVal T As Core.INTERFACEs.IT) As Boolean

            ' Unlike GetNotifyImageFrom, this does not exclude a busy T. A T that is Nothing or
            ' disposed, or that has any missing collection, counts as not fatal.
            If T Is Nothing Then
                Return False
            ElseIf T.IsDisposed Then
                Return False

            ElseIf T.Errors Is Nothing Then
                Return False
            ElseIf T.Warnings Is Nothing Then
                Return False
            ElseIf T.Infos Is Nothing Then
                Return False
            Else
                ' Fatal means at least one error or warning, and infos never make the result True;
                ' for example, 0 errors, 0 warnings and 3 infos give False.
                If T.Errors IsNot Nothing AndAlso T.Errors.Count > 0 Then
                    Return True
                ElseIf T.Warnings IsNot Nothing AndAlso T.Warnings.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Generates notify image based on errors and warnings and infos
        ''' </summary>
        Public Function GetNotifyImageFrom(ByVal errors As IList(Of Core.INTERFACEs.IUserNotify), _
                                           ByVal warnings As IList(Of Core.INTERFACEs.IUserNotify), _
                                           ByVal infos As IList(Of Core.INTERFACEs.IUserNotify)) As Bitmap
            ' The priority is fixed. Any error gives the error icon even when warnings exist;
            ' warnings come next, then infos, and only fully empty lists give the ok icon. Nothing
            ' for errors or warnings gives no image, while Nothing for infos just skips the info
            ' step.
            If errors Is Nothing Then
                Return Nothing
            ElseIf warnings Is Nothing Then
                Return Nothing
            ElseIf errors.Count > 0 Then
                Return Images.DeviceManger.Image_error_16
            ElseIf warnings.Count > 0 Then
                Return Images.DeviceManger.Image_warning_16
            ElseIf infos IsNot Nothing AndAlso infos.Count > 0 Then
                Return Images.DeviceManger.Image_info_16
            Else
                Return Images.DeviceManger.Image_ok_16
            End If
        End Function


        ''' <summary>
        ''' Follows the pattern of GetNotifyImageFrom(T, considerInfos). A disposed T or any missing
        ''' collection gives Nothing, and considerInfos decides whether the infos section is built.
        ''' </summary>
        Public Function GetNotifyMessageFrom(ByVal T As Core.INTERFACEs.IT, ByVal considerInfos As Boolean) As String
            If T.IsDisposed Then
                Return Nothing
            ElseIf T.Errors Is Nothing Then
                Return Nothing
            ElseIf T.Warnings Is Nothing Then
                Return Nothing
            ElseIf T.Infos Is Nothing Then
                Return Nothing
            Else

                Dim errors As Core.Classes.TNotifyCollection = T.Errors.Copy
                Dim warnings As Core.Classes.TNotifyCollection = T.Warnings.Copy
                Dim infos As Core.Classes.TNotifyCollection = T.Infos.Copy

                If considerInfos Then
                    Return GetNotifyMessageFrom(errors, warnings, infos)
                Else
                    Return GetNotifyMessageFrom(errors, warnings)
                End If
            End If


        End Function

        ''' <summary>
        ''' Leaves out the infos section by passing Nothing to the three-list overload.
        ''' </summary>
        Public Function GetNotifyMessageFrom(ByVal errors As IList, ByVal warnings As IList) As String
            Return GetNotifyMessageFrom(errors, warnings, Nothing)
        End Function

        Public Function GetNotifyMessageFrom(ByVal errors As IList, ByVal warnings As IList, ByVal infos As IList) As String
            ' Builds up to three sections, errors, warnings and infos in that order, each headed
            ' by its title and numbered. After each section a line break is added whenever any
            ' text exists, and AppendNewLine adds another before the next section, so sections are
            ' separated by a blank line and the result ends with a line break.
            Dim notifyMessage As String = Nothing

            If errors IsNot Nothing Then
                notifyMessage = AppendNewLine(notifyMessage, GetNotifyMessageFrom(errors, "Error(s):", ""))
            End If

            If Not String.IsNullOrEmpty(notifyMessage) Then
                notifyMessage += vbCrLf
            End If

            ' An empty list gives Nothing from the section builder, yet AppendNewLine still adds a
            ' line break to the existing text. For example, one error with empty warnings and
            ' Nothing for infos leaves the error section followed by four line breaks. When every
            ' list is empty or Nothing, the result is Nothing or an empty string.
            If warnings IsNot Nothing Then
                notifyMessage = AppendNewLine(notifyMessage, GetNotifyMessageFrom(warnings, "Warning(s):", ""))
            End If

            If Not String.IsNullOrEmpty(notifyMessage) Then
                notifyMessage += vbCrLf
            End If

            If infos IsNot Nothing Then
                notifyMessage = AppendNewLine(notifyMessage, GetNotifyMessageFrom(infos, "Info(s):", ""))
            End If

            If Not String.IsNullOrEmpty(notifyMessage) Then
                notifyMessage += vbCrLf
            End If

            Return notifyMessage
        End Function

        ''' <summary>
        ''' Returns Nothing for an empty list; otherwise returns the title followed by one numbered
        ''' entry per message, each preceded by a blank line. The list must not be Nothing, which
        ''' the public overload checks before calling.
        ''' </summary>
        Private Function GetNotifyMessageFrom(ByVal notifies As IList, ByVal title As String, ByVal trix As String) As String
            If notifies.Count = 0 Then
                Return Nothing
            Else
                Dim s As String = title
                Dim trixSpace As String = ""

                Dim nb As Integer = 1
                For Each notify As Core.INTERFACEs.IUserNotify In notifies
                    Dim msg As String = Nothing
                    Try
                        ' Each item must be a UserNotify for Message to be read. Any other
                        ' IUserNotify type fails the cast, and the catch ends the loop while
                        ' keeping the entries already written.
                        msg = DirectCast(notify, Core.Classes.UserNotify).Message
                        If msg IsNot Nothing Then
                            ' Duplicates are skipped by a substring test against all the text
                            ' built so far, title included, while nb still advances. For example,
                            ' messages A, A, B give the entries 1) A and 3) B.
                            If Not s.Contains(msg) Then
                                s &= vbCrLf & vbCrLf & trixSpace & nb & ") " & msg
                            End If
                        End If
                    Catch ex As Exception
                        Exit For
                    End Try
                    nb += 1
                Next

                Return s
            End If
        End Function

#End Region

#Region "ListEqual"

        ''' <summary>
        ''' Compares the elements in order with Equals, so the same items in a different order are
        ''' unequal. Two Nothing lists are equal, but a single Nothing list is not.
        ''' </summary>
        Public Function ListEqual(ByVal obj1 As IList, ByVal obj2 As IList) As Boolean
            If obj1 Is Nothing AndAlso obj2 Is Nothing Then
                Return True
            ElseIf obj1 Is Nothing OrElse obj2 Is Nothing Then
                Return False
            Else
                If obj1.Count <> obj2.Count Then
                    Return False
                End If

                For i As Integer = 0 To obj1.Count - 1
                    If Not obj1(i).Equals(obj2(i)) Then
                        Return False
                    End If
                Next
                Return True
            End If
        End Function

#End Region


#Region "WriteErrorLine"

        ''' <summary>
        ''' Error lines use the errors subject, which WriteLine never suppresses. For example,
        ''' WriteError("x") on a foreground thread logs "####### uithread, ####### ERROR ####### x".
        ''' </summary>
        Public Sub WriteError(ByVal s As String)
            WriteLine(StudySubject.errors, String.Format("####### ERROR ####### {0}", s))
        End Sub

        Public Sub WriteLine(ByVal subj As StudySubject, ByVal s As String)
            ' The Select only filters and formats. The errors and waitSignal cases are empty, so
            ' those subjects fall through to logging unchanged, as do wrapperCommands and
            ' Information, which no case names.
            Select Case subj
                Case StudySubject.wrapperAnswers
                    If s IsNot Nothing Then
                        ' Answers are indented by 20 spaces and an arrow, then flattened to one
                        ' log line. CRLF is replaced before LF, so a Windows line break becomes a
                        ' single ### rather than a carriage return followed by ###.
                        s = Space(20) + "-->  " + s.Replace(vbCrLf, "###").Replace(vbLf, "###")
                    End If

                Case StudySubject.errors
                Case StudySubject.waitSignal

                ' These subjects return before anything is written, so calls with them do nothing
                ' beyond the Select.
                Case StudySubject.usbWatcher, _
                     StudySubject.guiUpdate, _
                     StudySubject.refresh, _
                     StudySubject.newItems
                    Return
            End Select

            ' The label comes only from IsBackground, so any foreground thread, not just the UI
            ' thread, is tagged uithread.
            If System.Threading.Thread.CurrentThread.IsBackground Then
                s = "bgThread, " + s
            Else
                s = "uithread, " + s
            End If

            _log.WriteEntry("####### " + s)
        End Sub

        ''' <summary>
        ''' The application log, taken once for every thread: My.Application is made per thread, and
        ''' on Mono each one's file listener opens the log file alone, so a second thread's write
        ''' failed (sharing violation) where .NET's listeners share the one file.
        ''' </summary>
        Private ReadOnly _log As Logging.Log = My.Application.Log

#End Region

        ''' <summary>
        ''' Adds a CRLF only when s already has text, so the first appended line has no leading
        ''' break; a sNewLine of Nothing still adds the break.
        ''' </summary>
        Public Function AppendNewLine(ByVal s As String, ByVal sNewLine As String) As String
            If Not String.IsNullOrEmpty(s) Then
                s += vbCrLf
            End If
            s += sNewLine

            Return s
        End Function

#Region "UsbDriverInstalled"

        ''' <summary>
        ''' Each overload narrows the input and returns False as soon as a link is missing: the
        ''' driver registry, its USB key, the Driver value, the driver-info key, and finally the INF
        ''' file on disk.
        ''' </summary>
        Public Function UsbDriverInstalled(ByVal driverRegistry As Core.INTERFACEs.IDriverRegistry) As Boolean
            If driverRegistry Is Nothing Then
                Return False
            End If
            Return UsbDriverInstalled(driverRegistry.RegUsbDriverInfo)
        End Function

        Public Function UsbDriverInstalled(ByVal regUSB As Core.Classes.UsbRegistry) As Boolean
            If regUSB Is Nothing Then
                Return False
            ElseIf Not regUSB.HKeyExists Then
                Return False
            ElseIf String.IsNullOrEmpty(regUSB.Driver) Then
                Return False
            Else
                ' The driver-info wrapper is built from the USB registry entry, and Using disposes
                ' it once its answer is known.
                Using regDriverInfo As New Core.Classes.UsbRegistryDriverInfo(regUSB, Core.Classes.UsbRegistrycore.HKeySource.DriverInfo)
                    Return UsbDriverInstalled(regDriverInfo)
                End Using

            End If

        End Function

        Public Function UsbDriverInstalled(ByVal regDriverInfo As Core.Classes.UsbRegistryDriverInfo) As Boolean
            If regDriverInfo Is Nothing Then
                Return False
            ElseIf Not regDriverInfo.HKeyExists Then
                Return False
            Else
                ' Installed means the INF named in the registry exists under the INF directory;
                ' the registry entries alone are not enough.
                Return System.IO.File.Exists(AppendINF_DirToFile(regDriverInfo.InfPath))
            End If
        End Function


#End Region


        ''' <summary>
        ''' Sorts the list in place. Items are copied to an array and sorted with Array.Sort, which
        ''' needs mutually comparable elements and throws InvalidOperationException otherwise. The
        ''' sorted items are then written back after Clear, so the caller keeps the same list
        ''' instance.
        ''' </summary>
        Friend Sub sortList(ByRef lst As IList)
            Dim tab() As Object = Nothing
            ' For an empty list this declares tab(-1), a zero-length array, so the sort and the
            ' refill do nothing.
            ReDim Preserve tab(lst.Count - 1)

            For i As Integer = 0 To lst.Count - 1
                tab(i) = lst(i)
            Next

            Array.Sort(tab)

            lst.Clear()
            For Each t As Object In tab
                lst.Add(t)
            Next

            tab = Nothing
        End Sub

#Region "Responses"

        ''' <summary>
        ''' When succeesCase is True, the responses are not examined and the wrapper type's standard
        ''' success response is returned. Otherwise the first failing response in list order wins,
        ''' and if none failed the success response is returned after all. A wrapper type other than
        ''' Devcon or DPInst reaches no Return, so the structure's default value comes back.
        ''' </summary>
        Friend Function getResponseFromResponses(ByVal responses As List(Of Core.Structures.ExeResponse), _
                                                 ByVal succeesCase As Boolean, _
                                                 ByVal wrapperType As Core.Enums.ExeWrapperType) As Core.Structures.ExeResponse

            If succeesCase Then
                Select Case wrapperType
                    Case Core.Enums.ExeWrapperType.Devcon
                        Return Core.Structures.ExeResponse.SuccessDevconResponse
                    Case Core.Enums.ExeWrapperType.DPInst
                        Return Core.Structures.ExeResponse.SuccessDPInstResponse
                End Select
            Else
                For Each response As Core.Structures.ExeResponse In responses
                    If Not response.IsSuccess Then
                        Return response
                    End If
                Next
                Select Case wrapperType
                    Case Core.Enums.ExeWrapperType.Devcon
                        Return Core.Structures.ExeResponse.SuccessDevconResponse
                    Case Core.Enums.ExeWrapperType.DPInst
                        Return Core.Structures.ExeResponse.SuccessDPInstResponse
                End Select

            End If
        End Function

#End Region


#Region "InfsFiles"

        ''' <summary>
        ''' return the infFiles list found in the selected path and its sub directories
        ''' </summary>
        Public Function GetInfFilesFromSelectdPath(ByVal selectedPath As String) As List(Of String)
            ' Starts the recursive walk with a new list, so each call returns its own list.
            Return GetInfFilesFromSelectdPath(selectedPath, New List(Of String)())
        End Function

        ''' <summary>
        ''' The walk is depth-first, adding a directory's files before those of its subdirectories.
        ''' The extension test upper-cases the name, so .inf, .INF and .Inf all match. Exceptions
        ''' from Directory.GetFiles or GetDirectories, such as for a missing path or denied access,
        ''' are not caught and end the whole search.
        ''' </summary>
        Private Function GetInfFilesFromSelectdPath(ByVal selectedPath As String, ByRef infFiles As List(Of String)) As List(Of String)

            Dim files As String() = System.IO.Directory.GetFiles(selectedPath)
            For Each file As String In files
                If file.ToUpper.EndsWith(".INF") Then
                    infFiles.Add(file)
                End If
            Next

            Dim subDirs As String() = System.IO.Directory.GetDirectories(selectedPath)
            For Each subdir As String In subDirs
                GetInfFilesFromSelectdPath(subdir, infFiles)
            Next

            Return infFiles

        End Function

#End Region

        ''' <summary>
        ''' Fills inDriverPackages with other packages that have the same number of driver files as
        ''' the source and share at least one non-empty PID with it in some driver-file pair. The
        ''' setup collection of the source's device manager is searched first, then the installed
        ''' collection. The list passed in is cleared first and is also the return value; when the
        ''' device manager is Nothing it stays empty and Nothing is returned.
        ''' </summary>
        Public Function GetEquivalentDriverPackages(ByVal sourceDriverPackage As Core.INTERFACEs.IDriverPackage, ByVal inDriverPackages As System.Collections.Generic.List(Of Core.INTERFACEs.IDriverPackage)) As List(Of Core.INTERFACEs.IDriverPackage)
            inDriverPackages.Clear()
            With sourceDriverPackage
                If .DeviceManager Is Nothing Then
                    Return Nothing
                Else
                    Dim collecs As New List(Of Core.INTERFACEs.IDriverPackageCollection)
                    collecs.Add(.DeviceManager.DriverPackages__setup)
                    collecs.Add(.DeviceManager.DriverPackages__installed)
                    For Each collec As Core.INTERFACEs.IDriverPackageCollection In collecs
                        For Each driverPackage As Core.INTERFACEs.IDriverPackage In collec
                            With driverPackage
                                ' Reference comparison excludes the source package itself, and an
                                ' empty package on either side never matches.
                                If sourceDriverPackage IsNot driverPackage Then
                                    If Not sourceDriverPackage.IsEmpty AndAlso Not .IsEmpty Then
                                        If sourceDriverPackage.DriverFiles.Count = .DriverFiles.Count Then
                                            For Each driverFile1 As Core.INTERFACEs.IDriverFile In sourceDriverPackage.DriverFiles
                                                For Each driverFile2 As Core.INTERFACEs.IDriverFile In .DriverFiles
                                                    Dim pIDs1 As New List(Of String)
                                                    pIDs1.AddRange(driverFile1.PIDs)

                                                    Dim pIDs2 As New List(Of String)
                                                    pIDs2.AddRange(driverFile2.PIDs)

                                                    ' One shared PID is enough: the package is added,
                                                    ' and GoTo skips its remaining file pairs, so a
                                                    ' package is added at most once per collection it
                                                    ' appears in.
                                                    For Each pID1 As String In pIDs1
                                                        If Not String.IsNullOrEmpty(pID1) Then
                                                            If pIDs2.Contains(pID1) Then
                                                                inDriverPackages.Add(driverPackage)
                                                                GoTo nextDriverPackage
                                                            End If
                                                        End If
                                                    Next
                                                Next
                                            Next
                                        End If
                                    End If
                                End If
                            End With
nextDriverPackage:
                        Next
                    Next
                    Return inDriverPackages
                End If
            End With

        End Function


        ''' <summary>
        ''' Shared result list for GetSupportedDriverPackagesFromDriversByPID. Each call clears and
        ''' refills this same instance and returns it, so a list obtained from an earlier call
        ''' changes on the next call.
        ''' </summary>
        Private supportedDriverPackages As List(Of Core.INTERFACEs.IDriverPackage)

        ''' <summary>
        ''' from driverDB collect DriverCollection return the list of driverPackages
        ''' supporting given pID
        ''' </summary>
        Public Function GetSupportedDriverPackagesFromDriversByPID(ByVal pID As String, _
                                                                   ByVal deviceManager As Core.INTERFACEs.IDeviceManager, _
                                                                   Optional ByVal includeSetup As Boolean = True, _
                                                                   Optional ByVal includeInstalled As Boolean = True) As List(Of Core.INTERFACEs.IDriverPackage)

            If supportedDriverPackages Is Nothing Then
                supportedDriverPackages = New List(Of Core.INTERFACEs.IDriverPackage)
            Else
                supportedDriverPackages.Clear()
            End If

            If deviceManager Is Nothing Then
                Return supportedDriverPackages
            ElseIf String.IsNullOrEmpty(pID) Then
                Return supportedDriverPackages
            End If
            pID = pID.ToUpper

            ' Installed packages are scanned before setup ones, so when two packages have equal
            ' provider, date and version, the installed one is the one kept.
            Dim collecs As New List(Of Core.INTERFACEs.IDriverPackageCollection)
            If includeInstalled Then
                collecs.Add(deviceManager.DriverPackages__installed)
            End If
            If includeSetup Then
                collecs.Add(deviceManager.DriverPackages__setup)
            End If


            For Each collec As Core.INTERFACEs.IDriverPackageCollection In collecs
                For Each driverPackage As Core.INTERFACEs.IDriverPackage In collec
                    For Each driverFile As Core.INTERFACEs.IDriverFile In driverPackage.DriverFiles
                        If driverFile.PIDs.Contains(pID) Then
                            ' A package is added only if it is not already listed, is not a
                            ' duplicate by provider, date and version, and neither its errors nor
                            ' its warnings report FindSolutionRequired for it.
                            If canAddDriverPackageToList(supportedDriverPackages, driverPackage) Then
                                If Not driverPackage.Errors.FindSolutionRequired(driverPackage) Then
                                    If Not driverPackage.Warnings.FindSolutionRequired(driverPackage) Then
                                        supportedDriverPackages.Add(driverPackage)
                                        ' Exit For leaves the driver-file loop after the package
                                        ' is added, moving on to the next package.
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Next
            Return supportedDriverPackages

        End Function

        ''' <summary>
        ''' to check if before adding driverPackage to driverPackages list we need to check if it's duplicate (same version/date) in an 
        ''' other version/date different package
        ''' return false if driverPacakges contayns a same driver
        ''' </summary>
        Private Function canAddDriverPackageToList(ByVal driverPackages As List(Of Core.INTERFACEs.IDriverPackage), _
                                                   ByVal driverPackage As Core.INTERFACEs.IDriverPackage) As Boolean

            ' Rejects the same instance, and also any package whose provider, driver date and
            ' driver version all equal those of a package already listed. For example, of two
            ' packages from one provider with identical date and version, only the first one seen
            ' is kept.
            If driverPackages.Contains(driverPackage) Then
                Return False
            Else
                For Each drvpckg As Core.INTERFACEs.IDriverPackage In driverPackages
                    If drvpckg.Provider = driverPackage.Provider Then
                        If drvpckg.DriverDate = driverPackage.DriverDate Then
                            If drvpckg.DriverVersion = driverPackage.DriverVersion Then
                                Return False
                            End If
                        End If
                    End If
                Next
                Return True
            End If
        End Function

#Region "GetInstalledDriverPackage"


#End Region

        ''' <summary>
        ''' Packages are registered in deviceManager.DriverPackages__installed, but adding due to sync in deviceManager.RegistryNotification
        ''' task may cause errors
        ''' Then this take notice of all driverfiles in case they setupInstalled and start searching by their infFilenames
        ''' </summary>
        Public Function GetUsbInstalledDriverPackageFromDrivers(ByVal usb As Core.INTERFACEs.IUSB) As Core.INTERFACEs.IDriverPackage
            ' Compares the USB's installed driver files with the driver files of installed
            ' packages on INF full name, provider, driver date and driver version, using exact
            ' equality for all four. Returns the first matching package in collection order, or
            ' Nothing when none matches or the device manager or its installed collection is
            ' missing.
            If usb.DeviceManager Is Nothing Then
                Return Nothing
            ElseIf usb.DeviceManager.DriverPackages__installed Is Nothing Then
                Return Nothing
            Else
                For Each drvPackg As Core.INTERFACEs.IDriverPackage In usb.DeviceManager.DriverPackages__installed
                    For Each drvfile As Core.INTERFACEs.IDriverFile In drvPackg.DriverFiles
                        For Each installedDriverFile As Core.INTERFACEs.IDriverFile In usb.InstalledDriverFileArray
                            ' A part without an installed driver has no file (Nothing), as the other
                            ' readers of InstalledDriverFileArray skip it.
                            If installedDriverFile Is Nothing Then Continue For
                            With installedDriverFile
                                If .infFilefullname = drvfile.infFilefullname Then
                                    If .Provider = drvfile.Provider Then
                                        If .DriverDate = drvfile.DriverDate Then
                                            If .DriverVersion = drvfile.DriverVersion Then
                                                Return drvPackg
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next
                    Next
                Next
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Picks one package from a candidate list by comparing driver files that share a class
        ''' GUID. The first package is taken as it is. A later package with a file of the same class
        ''' GUID replaces the selection when the selected file has an older date or a lower version,
        ''' either one being enough. A package whose files share no class GUID with the selection is
        ''' appended as a second entry.
        ''' </summary>
        Public Function GetBestSupportedDriverPackageFromDrivers(ByVal inDriverPackages As List(Of Core.INTERFACEs.IDriverPackage)) As Core.INTERFACEs.IDriverPackage
            Dim selectedPackages As New List(Of Core.INTERFACEs.IDriverPackage)
            For Each drvPackg As Core.INTERFACEs.IDriverPackage In inDriverPackages
                For Each drvfile As Core.INTERFACEs.IDriverFile In drvPackg.DriverFiles
                    Select Case selectedPackages.Count
                        Case 0
                            selectedPackages.Add(drvPackg)
                            Exit For
                        Case 1
                            Dim alreadyAdded As Boolean

                            Dim nextStep = True
                            ' nextStep is cleared at the top and never set again, so this While
                            ' runs once.
                            While nextStep
                                nextStep = False
                                alreadyAdded = False
                                For Each absPckg As Core.INTERFACEs.IDriverPackage In selectedPackages
                                    For Each absDrvFile In absPckg.DriverFiles
                                        If absDrvFile.ClassGUID = drvfile.ClassGUID Then
                                            alreadyAdded = True
                                            ' For example, with selection A at version 1.0 and
                                            ' candidate B of the same class GUID at version 2.0, A
                                            ' is dropped, B becomes the selection, and GoTo moves
                                            ' on to B's next file.
                                            If absDrvFile.DriverDate < drvfile.DriverDate OrElse absDrvFile.DriverVersion < drvfile.DriverVersion Then
                                                selectedPackages.Clear()
                                                selectedPackages.Add(drvPackg)
                                                GoTo nextDriverFile
                                            End If
                                        End If
                                    Next
                                Next
                            End While

                            ' Adding a package here makes the count 2, which no Case handles, so
                            ' all later files and packages are skipped and the first selected
                            ' package is the one returned.
                            If Not alreadyAdded Then
                                selectedPackages.Add(drvPackg)
                            End If

                    End Select
nextDriverFile:
                Next
            Next
            Dim driverPackage As Core.INTERFACEs.IDriverPackage
            If selectedPackages.Count = 0 Then
                driverPackage = Nothing
            Else
                driverPackage = selectedPackages(0)
            End If
            selectedPackages = Nothing
            Return driverPackage
        End Function

        ''' <summary>
        ''' Writes the month without padding, the day padded to two digits and the year last,
        ''' separated by '/', which is the month/day/year order DateFromString reads.
        ''' </summary>
        Public Function DriverDateToText(ByVal value As DateTime) As String
            Return String.Format("{0}/{1}/{2}", value.Month, value.Day.ToString("00"), value.Year)
        End Function

        ''' <summary>
        ''' Nothing passes through unchanged; otherwise Version.ToString gives only the components
        ''' the Version was created with.
        ''' </summary>
        Public Function DriverVersionToText(ByVal value As Version) As String
            If value Is Nothing Then
                Return Nothing
            Else
                Return value.ToString
            End If
        End Function



#Region "ThrowNotImplementedException"
        ''' <summary>
        ''' Declared as a Function returning Object so it can stand where an expression is expected,
        ''' such as Return ThrowNotImplementedException(...); it always throws. The message is the
        ''' framework's default NotImplementedException text, a blank line, and then the method
        ''' name.
        ''' </summary>
        Public Function ThrowNotImplementedException(ByVal methodeFullName As String) As Object
            Throw New NotImplementedException(String.Format("{0}{1}{1}methodeFullName={2}{1}", New NotImplementedException().Message, vbCrLf, methodeFullName))
        End Function
        ''' <summary>
        ''' Throws only when the wrapper can launch. A wrapper that cannot launch makes this return
        ''' Nothing, so the caller sees no exception for the command.
        ''' </summary>
        Public Function ThrowCommandNotSupported(ByVal wrapper As Core.INTERFACEs.IExeWrapper, ByVal command As String) As Object
            If Not wrapper.CanLaunch Then
                Return Nothing
            Else
                Throw New NotSupportedException(String.Format("{0}{1}{1}Param={2}", New NotSupportedException().Message, vbCrLf, command))
            End If
        End Function
        ''' <summary>
        ''' Uses the same message layout as ThrowCommandNotSupported, with the parameter fixed to
        ''' FindSolution.
        ''' </summary>
        Public Sub ThrowFindSolutionNotSupported()
            Throw New NotSupportedException(String.Format("{0}{1}{1}Param={2}", New NotSupportedException().Message, vbCrLf, "FindSolution"))
        End Sub

        ''' <summary>
        ''' Returns Nothing for template or cache objects and when no device manager is attached.
        ''' Otherwise the innerNotifyArray items come first, added as given, followed by the Copy
        ''' result of each userNotifyArray item, and a new array in that order is returned.
        ''' </summary>
        Friend Function createSupportedNotifyArrayHelper(ByVal T As Core.INTERFACEs.IT, ByVal userNotifyArray As IList(Of Core.INTERFACEs.IUserNotify), ByVal ParamArray innerNotifyArray() As Core.INTERFACEs.IUserNotify) As Core.INTERFACEs.IUserNotify()

            If T.DeviceManager Is Nothing Then
                Return Nothing
            ElseIf T.IsTemplate Then
                Return Nothing
            ElseIf T.IsCache Then
                Return Nothing
            Else
                Dim Notifies As New List(Of Core.INTERFACEs.IUserNotify)
                If innerNotifyArray IsNot Nothing Then
                    Notifies.AddRange(innerNotifyArray)
                End If
                If userNotifyArray IsNot Nothing Then
                    For Each UserNotify As Core.INTERFACEs.IUserNotify In userNotifyArray
                        Notifies.Add(UserNotify.Copy)
                    Next
                End If
                Return Notifies.ToArray
            End If
        End Function
#End Region

#Region "DEVCONerrors"

        'http://msdn.microsoft.com/en-us/windows/hardware/gg463179.aspx
        ''' <summary>
        ''' all errors returned by devcon in case of -details option "Device status is %u"
        ''' </summary>
        Public Function GetDevconMessageFromErrorCode(ByVal errorCode As Integer) As String
            ' Maps devcon device problem codes to short texts. Any code not listed here, including
            ' 0, gives Nothing, meaning no text is known for that code.
            Select Case errorCode
                Case 1 : Return "This device is not configured correctly."
                Case 3 : Return "The driver for this devicemight be corrupted."
                Case 9 : Return "Windows cannot identify this hardware."
                Case 10 : Return "This device cannot start."
                Case 12 : Return "This device cannot find enough free resources that it can use."
                Case 14 : Return "This device cannot work properly until you restart your computer."
                Case 16 : Return "Windows cannot identify all the resources this device uses."
                Case 18 : Return "Reinstall the drivers for this device."
                Case 19 : Return "Windows cannot start this hardware device."
                Case 21 : Return "Windows is removing this device."
                Case 22 : Return "This device is disabled."
                Case 24 : Return "This device is notpresent, is not working properly."
                Case 28 : Return "The drivers for this device are not installed."
                Case 29 : Return "This device is disabled."
                Case 31 : Return "This device is not working properly."
                Case 32 : Return "A driver (service) for this device has been disabled."
                Case 33 : Return "Windows cannot determinewhich resources are required for this device."
                Case 34 : Return "Windows cannot determine the settings for this device."
                Case 35 : Return "Your computer's system firmware does not."
                Case 36 : Return "This device is requesting a PCI interrupt."
                Case 37 : Return "Windows cannot initialize the device driver for this hardware."
                Case 38 : Return "Windows cannot load the device driver."
                Case 39 : Return "Windows cannot load the device driver for this hardware."
                Case 40 : Return "Windows cannot access this hardware."
                Case 41 : Return "Windows successfully loaded the device driver."
                Case 42 : Return "Windows cannot load the device driver."
                Case 43 : Return "Windows has stopped this device because it has reported problems."
                Case 44 : Return "An application or service has shut down this hardware device."
                Case 45 : Return "Currently, this hardware device is not connected to the computer."
                Case 46 : Return "Windows cannot gain accessto this hardware device."
                Case 47 : Return "Windows cannot use this hardware device."
                Case 48 : Return "The software for this device has been blocked."
                Case 49 : Return "Windows cannot start new hardware devices."
                Case 50 : Return "Windows cannot apply all of the properties for this device."
                Case 51 : Return "This device is currently waiting on another device."
                Case 52 : Return "Windows cannot verify the digital signature for the drivers required for this device."
                Case 53 : Return "This device has been reserved for use by the Windows kernel debugger."
                Case 54 : Return "This device has failed and is undergoing a reset."
                Case Else : Return Nothing
            End Select
        End Function

#End Region


        ''' <summary>
        ''' Removes only the first notify whose runtime type matches exactly. Returns False and
        ''' leaves the list alone when none matches.
        ''' </summary>
        Public Function RemoveNotifyFromList(ByVal notifyList As IList(Of Core.INTERFACEs.IUserNotify), _
                                             ByVal oldNotifyType As Type) As Boolean
            Dim index As Integer = GetNotifyIndex(notifyList, oldNotifyType)
            If index = -1 Then
                Return False
            Else
                notifyList.RemoveAt(index)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Replaces the first notify of the given exact type in place, keeping its position;
        ''' newNotify does not have to be of that type.
        ''' </summary>
        Public Function ReplaceNotify(ByVal notifyList As IList(Of Core.INTERFACEs.IUserNotify), _
                                         ByVal oldNotifyType As Type, _
                                         ByVal newNotify As Core.INTERFACEs.IUserNotify) As Boolean
            Dim index As Integer = GetNotifyIndex(notifyList, oldNotifyType)
            If index = -1 Then
                Return False
            Else
                notifyList(index) = newNotify
                Return True
            End If
        End Function

        ''' <summary>
        ''' Matching compares full type names, so subclasses and any other types never match, and
        ''' the index is counted as the list is enumerated. -1 means no match, which is also the
        ''' result for an empty list.
        ''' </summary>
        Public Function GetNotifyIndex(ByVal notifyList As IList(Of Core.INTERFACEs.IUserNotify), _
                                        ByVal notifyType As Type) As Integer
            Dim index As Integer = -1
            For Each notify As Core.INTERFACEs.IUserNotify In notifyList
                index += 1
                If notifyType.FullName = notify.GetType.FullName Then
                    Return index
                End If
            Next
            Return -1

        End Function

        ''' <summary>
        ''' After USB SYSTEM implementation some pc's literaly loose serial comports due to direct/indirect(PnpUtil) removing of drivers files
        ''' This cause com port to bet the same as the previous removed one (absent during system change)
        ''' </summary>
        Public Sub ResetComDB()
            ' Builds a 32-element byte array (indices 0 to 31) with every byte left at its default
            ' and writes it as the binary ComDB value under the COM Name Arbiter key, replacing
            ' what was stored there. Writing under HKEY_LOCAL_MACHINE normally needs
            ' administrative rights.
            Dim comDB(31) As Byte
            Core.Classes.RegistryEx.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\COM Name Arbiter", "ComDB", comDB, Microsoft.Win32.RegistryValueKind.Binary)
        End Sub

#End Region

    End Module
End Namespace
