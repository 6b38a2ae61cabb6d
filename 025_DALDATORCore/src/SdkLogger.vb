' Holds the SDK's shared log writer and task selection. LogError shows each exception in a
' critical message box and then writes it to StreamWriter if one has been assigned.
Imports DALDATOR.Core.Enums

Public Module SdkLogger
    Public StreamWriter As System.IO.StreamWriter


    Public SdkLogTasks As Enums.SdkLogTask = Enums.SdkLogTask.None



    Public Sub LogError(ByVal ex As Exception)
        MsgBox(ex.ToString, MsgBoxStyle.Critical)

        ' StreamWriter stays Nothing until a caller assigns it; until then only the message box
        ' appears.
        If Not StreamWriter Is Nothing Then
            StreamWriter.WriteLine("")
            StreamWriter.WriteLine("")
            ' Two blank lines and a time-stamped separator mark the start of each entry.
            StreamWriter.WriteLine("@" & Date.Now.ToLongTimeString & "===========================================")
            StreamWriter.WriteLine(ex.ToString)
        End If
    End Sub

    Public Sub Log(ByVal task_current As Enums.SdkLogTask, ByVal s As String)
    End Sub

    Public Sub Log(ByVal task_current As Enums.SdkLogTask, ByVal format As String, ByVal ParamArray args() As Object)
    End Sub
End Module
