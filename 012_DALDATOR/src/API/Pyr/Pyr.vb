' Every public entry point hands its work to Run, for one device or sensor named by port and
' address, or to RunAll, for the units of the last discovery. Both pass each file to RunFile.
' RunFile raises a begin event and dispatches to Save, to Load, or to Delete or Print followed by
' Report. It then raises a completion event and turns any exception into an error text. Device
' lookups use the shared Found list of the discovery, and automatic file names use FolderPyr. A
' handler's cancel travels back up as the Canceled() text, which each caller compares so it can
' stop at once.
Imports System.Drawing.Printing
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.Parameter.Parameter

Namespace API.Pyr
  ''' <summary>
  ''' Backups of device settings: a .pyr file holds a device and all its sensors, a .sen file one
  ''' device or sensor. Each file is a text of "[sensor address]" sections ("[]" for the device)
  ''' with one "name=value" line per writable parameter, values unmasked. Save, Load, Delete and
  ''' Print report begin, every parameter and completion to onpyrsaveload, whose handler may
  ''' cancel. Results are "" or an error text.
  ''' </summary>
  Public Module Pyr

    ''' <summary>
    ''' The handler stops a run by setting bcancel or clearing bContinue on the args it gets; Raise
    ''' reads both flags after the call, so they take effect on that same event.
    ''' </summary>
    Public Delegate Sub OnPyrSaveLoadDelegate(ByRef e As PyrSaveLoadEventArgs)

    Public Class PyrMsgBox
      Public msg As String
      Public bquestion As Boolean
      Public binformation As Boolean
    End Class

    ''' <summary>
    ''' One parameter streamed to or from a file.
    ''' </summary>
    Public Class PyrProgressed
      ''' <summary>
      ''' bstreamed is True for every Save step, True for a Load step only when the write reported
      ''' success, and left False by Report.
      ''' </summary>
      Public bstreamed As Boolean
      Public paramnumber As Integer
      Public paramname As String
      ''' <summary>
      ''' On Save all three values are the value read from the unit. On Load, old is the value
      ''' before the write, new is the file's text and cur is what the write returned. Report fills
      ''' cur alone, from the file.
      ''' </summary>
      Public paramoldvalue As String
      Public paramnewvalue As String
      Public paramcurvalue As String
    End Class

    Public Class PyrFile
      ''' <summary>
      ''' NewArgs sets this from the file extension, compared without regard to case, so "X.SEN"
      ''' also counts as a .sen file.
      ''' </summary>
      Public bsenfile As Boolean
    End Class

    <DebuggerDisplay("{mainfile}")>
    Public Class PyrSaveLoadEventArgs
      ''' <summary>
      ''' NewArgs sets exactly one of these four, from the Task it is given.
      ''' </summary>
      Public bsave, bload, bdelete, bprint As Boolean
      ''' <summary>
      ''' Each event carries one stage: bbegin on RunFile's opening event, bprogressed for a
      ''' parameter or a failed step, bcompleted on the closing event.
      ''' </summary>
      Public bbegin, bprogressed, bcompleted As Boolean
      ''' <summary>
      ''' In this module brunning and devrunning are set only on the begin event.
      ''' </summary>
      Public brunning, devrunning, bdevchanged As Boolean
      Public bmsgbox As Boolean
      Public emsgbox As New PyrMsgBox
      Public eprogressed As New PyrProgressed
      ''' <summary>
      ''' Stays ERR_SUCCESS unless a step fails. Load puts the driver's error number here, and
      ''' RunFile puts ERROR_GENERAL on exceptions and on a completion that has an error text.
      ''' </summary>
      Public hresult As Err.Err.ERR = Err.Err.ERR.ERR_SUCCESS
      Public hresulthandled, bhresultfatal As Boolean
      Public bcancel As Boolean
      ''' <summary>
      ''' Either bcancel True or bContinue False makes Raise report a cancel.
      ''' </summary>
      Public bContinue As Boolean = True
      Public mainfile As String
      Public efile As New PyrFile
      Public ErrorMessage As String = ""
      ''' <summary>
      ''' NewArgs copies these from the Target. senno is 0 for the device itself, and Load resets it
      ''' for each section from that section's address.
      ''' </summary>
      Public devno, senno, sencnt As Integer
    End Class

    Private Enum Task
      Save
      Load
      Delete
      Print
    End Enum

    ''' <summary>
    ''' One unit a file belongs to: SenAdr "" is the device itself, otherwise one of its sensors.
    ''' SenNo is 0 for the device.
    ''' </summary>
    Private Class Target
      Public Port, DevAdr, SenAdr As String
      Public Baud, DevNo, SenNo, SenCnt As Integer
    End Class

    ' Settings that identify the device on its port are not streamed: loading them would move
    ' the device away from the address the rest of the file is written to.
    Private ReadOnly NotStreamed As String() = {"devadr", "baud"}

#Region "One device or sensor"
    ''' <summary>
    ''' Each Pyr and Sen pair differs only in the pyr flag handed to Run. That flag decides whether
    ''' the device's sensors become extra sections and which extension an automatic file name gets.
    ''' </summary>
    Public Function SavePyr(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Save, True, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function LoadPyr(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Load, True, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function DeletePyr(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Delete, True, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function PrintPyr(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Print, True, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function SaveSen(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Save, False, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function LoadSen(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Load, False, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function DeleteSen(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Delete, False, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function
    Public Function PrintSen(file As String, port As String, devadr As String, devbaud As Integer, senadr As String, brefreshSensorCount As Boolean, b7BITS As Boolean, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return Run(Task.Print, False, file, port, devadr, devbaud, senadr, ponpyrsaveload)
    End Function

    ''' <summary>
    ''' Builds the Target from the arguments and from the discovered device with this port and
    ''' address. When no device matches, DevNo, SenNo and SenCnt are 0 and no sensor sections are
    ''' added.
    ''' </summary>
    Private Function Run(task As Task, pyr As Boolean, file As String, port As String, devadr As String, devbaud As Integer, senadr As String, onpyr As OnPyrSaveLoadDelegate) As String
      Dim dev = FindFound(port, devadr)
      Dim t As New Target With {.Port = port, .DevAdr = devadr, .Baud = devbaud, .SenAdr = senadr,
                                .DevNo = If(dev.HasValue, dev.Value.Key.Number, 0), .SenNo = SensorNumber(dev, senadr), .SenCnt = If(dev.HasValue, dev.Value.Value.Length, 0)}
      ' Sensor sections are added only for a .pyr task on the device itself. For example, a device
      ' with sensors S1 and S2 gives the sections [], [S1] and [S2]; with senadr set, only that
      ' unit's section is written.
      Dim sensors = If(pyr AndAlso dev.HasValue AndAlso String.IsNullOrEmpty(senadr), dev.Value.Value.Select(Function(s) s.Address).ToArray, New String() {})
      ' No file given (the Auto tasks): the unit's own backup, named as the backups of all devices.
      If String.IsNullOrEmpty(file) AndAlso dev.HasValue Then file = AutoFile(dev.Value.Key, pyr, senadr)
      ' If file is empty and no device matched, the file calls in RunFile throw inside its Try,
      ' and the caller gets the exception message as the result.
      Return RunFile(task, file, t, sensors, onpyr)
    End Function

    ''' <summary>
    ''' Example: a header with Name "Dev" and Serialnumber "42" gives FolderPyr\Dev_42.pyr, or
    ''' Dev_42.sen for the device and Dev_42_S1.sen for sensor S1. VB's = treats Nothing like "", so
    ''' a Nothing senadr also gives the device's name.
    ''' </summary>
    Private Function AutoFile(d As devset, pyr As Boolean, senadr As String) As String
      Dim basename = IO.Path.Combine(MySettings.DllApiSettings.FolderPyr, String.Format("{0}_{1}", d.Header.Name, d.Header.Serialnumber))
      Return If(pyr, basename & ".pyr", basename & If(senadr = "", "", "_" & senadr) & ".sen")
    End Function
#End Region

#Region "All devices found"
    Public Function SavePyrs(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Save, True, devno, ponpyrsaveload)
    End Function
    Public Function LoadPyrs(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Load, True, devno, ponpyrsaveload)
    End Function
    Public Function DeletePyrs(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Delete, True, devno, ponpyrsaveload)
    End Function
    Public Function PrintPyrs(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Print, True, devno, ponpyrsaveload)
    End Function
    Public Function SaveSens(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Save, False, devno, ponpyrsaveload)
    End Function
    Public Function LoadSens(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Load, False, devno, ponpyrsaveload)
    End Function
    Public Function DeleteSens(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Delete, False, devno, ponpyrsaveload)
    End Function
    Public Function PrintSens(devno As Integer, senno As Integer, ponfound As OnDiscoverFoundDelegate, ponpyrsaveload As OnPyrSaveLoadDelegate) As String
      Return RunAll(Task.Print, False, devno, ponpyrsaveload)
    End Function

    ''' <summary>
    ''' devno -1 runs over every device of the last discovery, otherwise over that device only.
    ''' The files lie in DllApiSettings.FolderPyr, named by device name and serial number: one
    ''' .pyr per device, or one .sen per device and per sensor.
    ''' </summary>
    Private Function RunAll(task As Task, pyr As Boolean, devno As Integer, onpyr As OnPyrSaveLoadDelegate) As String
      ' Only the last failing file's text is returned; earlier errors reach the caller only
      ' through the events.
      Dim lasterror As String = ""
      ' ToArray copies the found devices first, so changes to Found made while handlers run do not
      ' disturb this loop.
      For Each dev In Found.ToArray
        If devno <> -1 AndAlso dev.Key.Number <> devno Then Continue For
        Dim d = dev.Key
        ' The device itself always comes first, with SenAdr "" and SenNo 0.
        Dim units As New List(Of Target) From {New Target With {.Port = d.PortName, .DevAdr = d.Address, .Baud = d.Baudrate, .SenAdr = "", .DevNo = d.Number, .SenCnt = dev.Value.Length}}
        If Not pyr Then
          ' For .sen files each sensor becomes its own unit, numbered by the sensor's own Number
          ' field.
          units.AddRange(dev.Value.Select(Function(s) New Target With {.Port = d.PortName, .DevAdr = d.Address, .Baud = d.Baudrate, .SenAdr = s.Address, .DevNo = d.Number, .SenNo = s.Number, .SenCnt = dev.Value.Length}))
        End If
        For Each t In units
          ' In this path file names are always automatic.
          Dim file = AutoFile(d, pyr, t.SenAdr)
          ' For .pyr the device's file gets one section per sensor. The .sen units get none, so
          ' each .sen file holds a single section.
          Dim errtext = RunFile(task, file, t, If(pyr, dev.Value.Select(Function(s) s.Address).ToArray, New String() {}), onpyr)
          ' A cancel, recognised by its message text, skips the remaining units and devices at
          ' once.
          If errtext = Canceled() Then Return errtext
          If Not String.IsNullOrEmpty(errtext) Then lasterror = errtext
        Next
      Next
      Return lasterror
    End Function
#End Region

#Region "Files"
    ''' <summary>
    ''' Raises an opening event, does the task's work, then raises a closing event; an exception or
    ''' error text from the work becomes the result.
    ''' </summary>
    Private Function RunFile(task As Task, file As String, t As Target, sensors As String(), onpyr As OnPyrSaveLoadDelegate) As String
      Dim e = NewArgs(task, file, t)
      e.bbegin = True
      e.brunning = True
      e.devrunning = True
      ' A cancel at the begin event returns before any work and before the completion event.
      If Raise(onpyr, e) Then Return Canceled()
      Dim result As String = ""
      Try
        Select Case task
          Case Task.Save
            result = Save(file, t, sensors, onpyr)
          Case Task.Load
            result = Load(file, t, onpyr)
          Case Task.Delete, Task.Print
            ' The lines are read before a delete so that Report can still list the deleted
            ' parameters. A missing file throws here and is caught below.
            Dim lines = IO.File.ReadAllLines(file)
            If task = Task.Delete Then IO.File.Delete(file) Else Print(file, lines)
            result = Report(task, file, t, lines, onpyr)
        End Select
      Catch ex As Exception
        result = ex.Message
        ' A file that cannot be had (no backup to delete) is reported as a failed step.
        Dim fe = NewArgs(task, file, t)
        fe.bprogressed = True
        fe.hresult = CType(Err.Err.ERROR_GENERAL, Err.Err.ERR)
        fe.ErrorMessage = result
        onpyr?.Invoke(fe)
      End Try
      ' The closing event is raised even after a failure or a cancel inside the work. It goes
      ' through Invoke, not Raise, so its cancel flags are not read.
      e = NewArgs(task, file, t)
      e.bcompleted = True
      ' A canceled run completes with ERR_SUCCESS; only other error texts mark the completion with
      ' ERROR_GENERAL.
      If Not String.IsNullOrEmpty(result) AndAlso result <> Canceled() Then e.hresult = CType(Err.Err.ERROR_GENERAL, Err.Err.ERR)
      onpyr?.Invoke(e)
      Return result
    End Function

    ''' <summary>
    ''' Reads each section's parameters from the unit and raises one event per value. The file is
    ''' written only after every section has been read.
    ''' </summary>
    Private Function Save(file As String, t As Target, sensors As String(), onpyr As OnPyrSaveLoadDelegate) As String
      Dim text As New Text.StringBuilder
      Dim number = 0
      ' The target's own section comes first: "[]" for the device or "[S1]" for sensor S1. The
      ' sensor sections from Run or RunAll follow it.
      For Each senadr In {t.SenAdr}.Concat(sensors)
        text.AppendLine(String.Format("[{0}]", senadr))
        ' The parameter list is built again for each section, since the supported set is checked
        ' per address.
        For Each name In StreamedParameters(t, senadr)
          Dim value = ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, name, t.Port, t.DevAdr, t.Baud, senadr, False, False, Nothing)
          text.AppendLine(String.Format("{0}={1}", name, value))
          number += 1
          Dim e = NewArgs(Task.Save, file, t)
          e.bprogressed = True
          e.eprogressed = New PyrProgressed With {.bstreamed = True, .paramnumber = number, .paramname = name, .paramoldvalue = value, .paramnewvalue = value, .paramcurvalue = value}
          ' A cancel here returns before the file is written, so an existing backup stays as it
          ' was.
          If Raise(onpyr, e) Then Return Canceled()
        Next
      Next
      ' Creates the backup folder when it is missing. A name without a folder resolves against the
      ' current directory through GetFullPath.
      IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(file)))
      ' WriteAllText replaces any earlier file of that name.
      IO.File.WriteAllText(file, text.ToString)
      Return ""
    End Function

    ''' <summary>
    ''' A .sen file's single section goes to the target itself, whatever address it was saved
    ''' from; sections of a .pyr file go to the sensor of their address.
    ''' </summary>
    Private Function Load(file As String, t As Target, onpyr As OnPyrSaveLoadDelegate) As String
      Dim lines = IO.File.ReadAllLines(file)
      ' A file with exactly one section is treated as a single-unit backup. For example, a .sen
      ' saved from sensor S1 and loaded onto S2 writes to S2. A .pyr holding only "[]" also
      ' counts.
      Dim single_ = lines.Count(Function(l) l.StartsWith("[")) = 1
      ' Lines before the first header, and all lines of a single-section file, go to the target's
      ' own address.
      Dim senadr = t.SenAdr
      Dim number = 0
      Dim lasterror As String = ""
      For Each line In lines
        If line.StartsWith("[") Then
          ' Trim strips the brackets: "[S1]" gives "S1", and "[]" gives "" for the device.
          If Not single_ Then senadr = line.Trim("["c, "]"c)
          Continue For
        End If
        Dim eq = line.IndexOf("="c)
        ' Skips lines without "=" (IndexOf gives -1) and lines with an empty name ("=" first,
        ' index 0).
        If eq < 1 Then Continue For
        Dim name = line.Substring(0, eq)
        ' Only the first "=" splits the line, so "x=a=b" writes "a=b" to parameter x.
        Dim value = line.Substring(eq + 1)
        ' The value before the write, kept for the event's old value.
        Dim old = ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, name, t.Port, t.DevAdr, t.Baud, senadr, False, False, Nothing)
        Dim cur = WriteParamValBySettings(name, value, t.Port, t.DevAdr, t.Baud, senadr, 0, 0, Nothing, Nothing, 0)
        ' Taken right after the write, before any further driver call for this line.
        Dim errno = Err.Err.ReadLastErrorNumber()
        number += 1
        Dim e = NewArgs(Task.Load, file, t)
        ' The target's own address keeps t.SenNo. Any other address gets its 1-based position
        ' among the discovered sensors, so the second sensor gives 2 and an unknown address gives
        ' 0.
        e.senno = If(senadr = t.SenAdr, t.SenNo, Array.IndexOf(SensorAddresses(t), senadr) + 1)
        e.bprogressed = True
        e.hresult = CType(CInt(errno), Err.Err.ERR)
        e.eprogressed = New PyrProgressed With {.bstreamed = e.hresult = Err.Err.ERR.ERR_SUCCESS, .paramnumber = number, .paramname = name, .paramoldvalue = old, .paramnewvalue = value, .paramcurvalue = cur}
        ' A failed write does not stop the load. lasterror keeps only the last failure, as "name:
        ' message".
        If e.hresult <> Err.Err.ERR.ERR_SUCCESS Then e.ErrorMessage = Err.Err.ReadErrorMessage(errno) : lasterror = String.Format("{0}: {1}", name, e.ErrorMessage)
        ' A cancel leaves every value already written on the unit.
        If Raise(onpyr, e) Then Return Canceled()
      Next
      Return lasterror
    End Function

    ''' <summary>
    ''' Reports each parameter of a deleted or printed file, as Save and Load report theirs.
    ''' </summary>
    Private Function Report(task As Task, file As String, t As Target, lines As String(), onpyr As OnPyrSaveLoadDelegate) As String
      ' number runs on across all sections, as in Save and Load.
      Dim number = 0
      For Each line In lines
        Dim eq = line.IndexOf("="c)
        If line.StartsWith("[") OrElse eq < 1 Then Continue For
        number += 1
        Dim e = NewArgs(task, file, t)
        e.bprogressed = True
        ' Only the name and the file's value are known here, so bstreamed stays False.
        e.eprogressed = New PyrProgressed With {.paramnumber = number, .paramname = line.Substring(0, eq), .paramcurvalue = line.Substring(eq + 1)}
        If Raise(onpyr, e) Then Return Canceled()
      Next
      Return ""
    End Function

    ''' <summary>
    ''' Sends the file's text to the printer set in the PrintDocument's default settings.
    ''' </summary>
    Private Sub Print(file As String, lines As String())
      Using doc As New PrintDocument
        doc.DocumentName = IO.Path.GetFileName(file)
        ' The whole text is drawn in one call at the top-left of the margins. HasMorePages is left
        ' False, so one page is printed.
        AddHandler doc.PrintPage, Sub(sender, pe)
                                    ' The font is created and disposed within each page event.
                                    Using f As New Font(FontFamily.GenericMonospace, 10)
                                      pe.Graphics.DrawString(String.Join(Environment.NewLine, lines), f, Brushes.Black, pe.MarginBounds.Location)
                                    End Using
                                  End Sub
        doc.Print()
      End Using
    End Sub

    ''' <summary>
    ''' The driver's writable parameters that the unit supports.
    ''' </summary>
    Private Function StreamedParameters(t As Target, senadr As String) As List(Of String)
      Dim li As New List(Of String)
      ' Walks the driver's parameter table by index, from 0 to ReadParamCount - 1.
      For i = 0 To CInt(ReadParamCount()) - 1
        Dim name = ReadParamNameByIndex(i)
        ' Contains compares exactly, so only the lower-case names "devadr" and "baud" are left
        ' out.
        If NotStreamed.Contains(name) Then Continue For
        ' A parameter is kept only when ItemOpto reads exactly "True" for this address and
        ' param_readonly reads exactly "False". Any other text, empty included, drops it.
        If ReadParamPropertyBySettings(ParameterProperty.ItemOpto, False, name, t.Port, t.DevAdr, t.Baud, senadr, False, False, Nothing) <> "True" Then Continue For
        If ReadParamPropertyBySettings(ParameterProperty.param_readonly, False, name, t.Port, t.DevAdr, t.Baud, senadr, False, False, Nothing) <> "False" Then Continue For
        li.Add(name)
      Next
      Return li
    End Function

    ''' <summary>
    ''' A fresh args object is built for each event, so flags a handler set on one event never carry
    ''' into the next.
    ''' </summary>
    Private Function NewArgs(task As Task, file As String, t As Target) As PyrSaveLoadEventArgs
      Return New PyrSaveLoadEventArgs With {.bsave = task = Pyr.Task.Save, .bload = task = Pyr.Task.Load, .bdelete = task = Pyr.Task.Delete, .bprint = task = Pyr.Task.Print,
                                            .mainfile = file, .efile = New PyrFile With {.bsenfile = String.Equals(IO.Path.GetExtension(file), ".sen", StringComparison.OrdinalIgnoreCase)},
                                            .devno = t.DevNo, .senno = t.SenNo, .sencnt = t.SenCnt}
    End Function

    ''' <summary>
    ''' True when the handler cancels.
    ''' </summary>
    Private Function Raise(onpyr As OnPyrSaveLoadDelegate, e As PyrSaveLoadEventArgs) As Boolean
      ' Without a handler nothing can cancel.
      If onpyr Is Nothing Then Return False
      onpyr(e)
      Return e.bcancel OrElse Not e.bContinue
    End Function

    ''' <summary>
    ''' A cancel is passed up as this message text, and RunFile and RunAll recognise it by comparing
    ''' strings.
    ''' </summary>
    Private Function Canceled() As String
      Return Err.Err.ReadErrorMessage(Err.Err.ERR.ERR_O_CANCELED)
    End Function

    ''' <summary>
    ''' Returns the first discovered device whose port name and address both equal the arguments, or
    ''' Nothing when none does.
    ''' </summary>
    Private Function FindFound(port As String, devadr As String) As KeyValuePair(Of devset, senset())?
      For Each dev In Found
        If dev.Key.PortName = port AndAlso dev.Key.Address = devadr Then Return dev
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Gives the sensor's 1-based position in the device's discovered list; for example, sensors S1
    ''' and S2 with address S2 give 2. Returns 0 for the device itself, for no device, or for an
    ''' address not found (FindIndex -1 plus 1).
    ''' </summary>
    Private Function SensorNumber(dev As KeyValuePair(Of devset, senset())?, senadr As String) As Integer
      If Not dev.HasValue OrElse String.IsNullOrEmpty(senadr) Then Return 0
      Return Array.FindIndex(dev.Value.Value, Function(s) s.Address = senadr) + 1
    End Function

    ''' <summary>
    ''' Repeats the discovery lookup on each call. Load reaches this only for lines of a section
    ''' other than the target's own, so it searches Found once per such line.
    ''' </summary>
    Private Function SensorAddresses(t As Target) As String()
      Dim dev = FindFound(t.Port, t.DevAdr)
      Return If(dev.HasValue, dev.Value.Value.Select(Function(s) s.Address).ToArray, New String() {})
    End Function
#End Region

  End Module
End Namespace
