' Holds one request/answer exchange: the sent string split into a two-character address, a command
' and an optional trailing AddINF part, the received answer with its check result, and
' send/receive timestamps with the elapsed milliseconds. Every send setter ends in
' SetSendData(String, Integer), which clears the answer afterwards, so send data must be set
' before the answer. SetRecievedData(String, String()) stamps RecievedDate and derives Duration
' from SendDate. The Xml properties wrap these setters for serialization and restore the
' timestamps that reparsing would overwrite, so the order in which they are set changes the
' result.
Imports System.ComponentModel
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Obsolete.INTERFACEs


Namespace Obsolete.Classes
''' <exclude/>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1036:OverrideMethodsOnComparableTypes")>
<Serializable>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class DALDATORProtocolClass
    Inherits DALDATORBaseClassEx
    Implements IProtocol

    ''' <summary>
    ''' Milliseconds between SendDate and RecievedDate, or whatever SetDuration was last given; any
    ''' later SetRecievedData overwrites it.
    ''' </summary>
    Private _vDuration As Long
    Private _vProtocol As String
    Private _vAddress As String
    Private _vCommand As String
    Private _vAddINF As String
    Private _vActivity As SendActivity
    Private _vSendDate As Date
    ''' <summary>
    ''' Parts of the answer as given by the caller; the equality operator leaves this array out.
    ''' </summary>
    Private _vAnswerRecievedArray As String()
    Private _vAnswer As String
    Private _vResult As CHECKRESULT
    Private _vRecievedDate As Date

#Region " Constructers "

    Public Sub New()
        MyBase.New(True)
    End Sub

    ''' <summary>
    ''' Takes send data, answer and timestamps from the source, copying the answer array rather than
    ''' sharing it.
    ''' </summary>
    Public Sub New(vProtocol As IProtocol)
        MyBase.New(True)

        CopyProtocol(vProtocol)
    End Sub

    ''' <summary>
    ''' With no AddINF the Activity becomes Read.
    ''' </summary>
    Public Sub New(vProtocol As String)
        MyBase.New(True)

        SetSendData(vProtocol)
    End Sub

    Public Sub New(vProtocol As String, vAddINF As String)
        MyBase.New(True)

        SetSendData(vProtocol, vAddINF)
    End Sub

    Public Sub New(vProtocol As String, vAddInfPosotion As Integer)
        MyBase.New(True)

        SetSendData(vProtocol, vAddInfPosotion)
    End Sub

#End Region 'Constructers 

#Region " General Functions "

    ''' <summary>
    ''' Send data goes first because setting it clears the answer; the date step runs last and
    ''' replaces the timestamps and Duration that the earlier steps stamped with Now.
    ''' </summary>
    Public Overridable Sub CopyProtocol(obj As IProtocol) Implements IProtocol.CopyProtocol
        CopySendData(obj)
        CopyRecievedData(obj)
        CopyDate(obj)
    End Sub
    ''' <summary>
    ''' Same order as CopyProtocol, but the answer array is shared with the source and Result is
    ''' derived from the answer instead of taken from the source.
    ''' </summary>
    Public Overridable Sub SetProtocolImpl(vProtocolImpl As IProtocol) Implements IProtocol.SetProtocolImpl
        SetSendData(vProtocolImpl)
        SetRecievedData(vProtocolImpl)
        SetDate(vProtocolImpl)
    End Sub

    ''' <summary>
    ''' Leaves the send fields empty and Activity None, then ResetDate stamps both dates with Now
    ''' and sets Duration to 0.
    ''' </summary>
    Public Overridable Sub Reset() Implements IProtocol.Reset
        ResetSendData()
        ResetRecievedData()
        ResetDate()
    End Sub

#End Region 'General Functions

#Region " IProtocol "

    Public Overridable ReadOnly Property Duration() As Long Implements IProtocol.Duration
        Get
            Return _vDuration
        End Get
    End Property
    <Browsable(False)>
    Public Overridable ReadOnly Property ProtocolImpl() As IProtocol Implements IProtocol.ProtocolImpl
        Get
            Return Me
        End Get
    End Property

    Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean Implements IProtocol.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' A second call returns at once and does not run the base disposal again.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then
            Return
        Else
            MyBase.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' With the four placeholders in the template, "01WR5" plus vbCr, no answer and Duration 12
    ''' give "{Protocol=01WR5■; Answer=""; Result=…; t=12ms}". The WR, Address, Command and ADDINF
    ''' replacements change only text that is already present.
    ''' </summary>
    Public Overrides Function ToString() As String
        If IsDisposed OrElse DALDATOR.Core.Classes.Debug.Enabled_BaseClass_DisplayBaseTYPE Then
            Return MyBase.ToString
        Else
            Dim vReturn As String = Nothing
            vReturn = "{Protocol; Answer; Result; Duration}"

            vReturn = vReturn.Replace("WR", "WR=" & Activity.ToString)
            vReturn = vReturn.Replace("Protocol", "Protocol=" & IIf(String.IsNullOrEmpty(Protocol), """""", Protocol))
            vReturn = vReturn.Replace("Answer", "Answer=" & IIf(String.IsNullOrEmpty(Answer), """""", Answer))
            vReturn = vReturn.Replace("Result", "Result=" & Result.ToString)
            vReturn = vReturn.Replace("Duration", "t=" & Duration & "ms")

            vReturn = vReturn.Replace("Address", "Address=" & IIf(String.IsNullOrEmpty(Address), """""", Address))
            vReturn = vReturn.Replace("Command", "Command=" & IIf(String.IsNullOrEmpty(Command), """""", Command))
            vReturn = vReturn.Replace("ADDINF", "ADDINF=" & IIf(String.IsNullOrEmpty(AddINF), """""", AddINF))

            ' Carriage returns are shown as ■ so the text stays on one line.
            If Not String.IsNullOrEmpty(vReturn) Then vReturn = vReturn.Replace(vbCr, "■")

            Return vReturn
        End If
    End Function

    ''' <summary>
    ''' Compares ten values, excluding AnswerRecievedArray; the dates must match to the tick.
    ''' </summary>
    Public Shared Operator =(obj1 As DALDATORProtocolClass, obj2 As DALDATORProtocolClass) As Boolean
        Return _
        (
            obj1.Activity = obj2.Activity _
            AndAlso _
            obj1.AddINF = obj2.AddINF _
            AndAlso _
            obj1.Address = obj2.Address _
            AndAlso _
            obj1.Answer = obj2.Answer _
            AndAlso _
            obj1.Command = obj2.Command _
            AndAlso _
            obj1.Duration = obj2.Duration _
            AndAlso _
            obj1.Protocol = obj2.Protocol _
            AndAlso _
            obj1.Result = obj2.Result _
            AndAlso _
            obj1.SendDate = obj2.SendDate _
            AndAlso _
            obj1.RecievedDate = obj2.RecievedDate _
        )
    End Operator

    Public Shared Operator <>(obj1 As DALDATORProtocolClass, obj2 As DALDATORProtocolClass) As Boolean
        Return Not obj1 = obj2
    End Operator

#End Region 'IProtokoll

#Region " Date Functions "
    Public Overridable Sub CopyDate(vProtocol As IProtocol) Implements IProtocol.CopyDate
        SetDate(vProtocol)
    End Sub

    Public Overridable Sub SetDate(vProtocol As IProtocol) Implements IProtocol.SetDate
        SetSendDate(vProtocol.SendDate)
        SetRecievedDate(vProtocol.RecievedDate)
        SetDuration(vProtocol.Duration)
    End Sub

    ''' <summary>
    ''' Takes the stopwatch start and stop dates and its elapsed milliseconds as they are, without
    ''' recomputing Duration from the dates.
    ''' </summary>
    Public Overridable Sub SetDate(obj As IStopwatchEx) Implements IProtocol.SetDate
        SetSendDate(obj.StopwatchStartDate)
        SetRecievedDate(obj.StopwatchStopDate)
        SetDuration(obj.ElapsedMilliseconds)
    End Sub

    ''' <summary>
    ''' Now is read twice, so RecievedDate can be slightly later than SendDate while Duration is
    ''' still 0.
    ''' </summary>
    Public Overridable Sub ResetDate() Implements IProtocol.ResetDate
        SetSendDate(Now)
        SetRecievedDate(Now)
        SetDuration(0)
    End Sub
    Public Overridable Sub SetDuration(value As Long) Implements IRecievedDataFunction.SetDuration
        _vDuration = value
    End Sub

#End Region 'Date 

#Region " Send Functions  "

    Public Overridable Sub CopySendData(vProtocol As IProtocol) Implements IProtocol.CopySendData
        SetSendData(vProtocol)
    End Sub

    Public Overridable Sub SetSendData(vProtocol As IProtocol) Implements ISendDataFunction.SetSendData
        ' vProtocol has to be a DALDATORProtocolClass for the CType below.
        Basics.CheckIfNullOrEmpty(vProtocol)

        ' An equal record returns early, so its answer is not cleared; otherwise the string and
        ' AddINF are reparsed and the answer is reset.
        If (Me = CType(vProtocol, DALDATORProtocolClass)) Then Return
        SetSendData(vProtocol.Protocol, vProtocol.AddINF)
    End Sub

    Public Overridable Sub SetSendData(vProtocol As String) Implements ISendDataFunction.SetSendData
        ' -1 means no AddINF position, so the whole remainder after the address becomes the
        ' command.
        SetSendData(vProtocol, -1)
    End Sub

    Public Overridable Sub SetSendData(vProtocol As String, vAddINF As String) Implements IProtocol.SetSendData
        ' A null or empty AddINF is handled the same as no AddINF.
        If String.IsNullOrEmpty(vAddINF) Then
            SetSendData(vProtocol, -1)
        Else
            ' Example: "01WR5" with "5" gives position 4. The position is taken from the suffix,
            ' not from an earlier occurrence.
            If vProtocol IsNot Nothing AndAlso vProtocol.TrimEnd(ControlChars.Cr).EndsWith(vAddINF) Then
                SetSendData(vProtocol, vProtocol.TrimEnd(ControlChars.Cr).Length - vAddINF.Length)
            Else
                ' Example: "01WR" with "12" becomes "01WR12", and AddINF starts at index 4.
                SetSendData(vProtocol & vAddINF, Len(vProtocol))
            End If
        End If
    End Sub

    Public Overridable Sub ResetSendData() Implements IProtocol.ResetSendData
        SetSendData(Nothing, -1)
    End Sub

    ''' <summary>
    ''' Central parser: positions are 0-based here and converted for the 1-based Mid. A position
    ''' below -1 makes Mid throw.
    ''' </summary>
    Public Overridable Sub SetSendData(vProtocol As String, vAddINFPosition As Integer) Implements ISendDataFunction.SetSendData
        ' All fields are cleared first, so null, empty or two-character input leaves them empty
        ' with Activity None and SendDate at its default.
        SetProtocol(Nothing)
        SetAddress(Nothing)
        SetCommand(Nothing)
        SetAddINF(Nothing)

        SetActivity(SendActivity.None)
        SetSendDate(Nothing)

        If Not String.IsNullOrEmpty(vProtocol) Then
            ' The first two characters are the address, so only longer strings are parsed.
            If vProtocol.Length > 2 Then
                If vAddINFPosition = -1 Then
                    SetProtocol(vProtocol)
                    SetAddress(Mid(vProtocol, 1, 2))
                    ' The command keeps any AddINF text. For "01WR5" plus vbCr it is "WR5".
                    SetCommand(Mid(vProtocol, 3, vProtocol.Length).Replace(vbCr, String.Empty))
                    SetAddINF(Nothing)
                    SetActivity(SendActivity.Read)
                Else
                    SetProtocol(vProtocol)
                    SetAddress(Mid(vProtocol, 1, 2))
                    SetCommand(Mid(vProtocol, 3, vProtocol.Length).Replace(vbCr, String.Empty))
                    ' Position 4 on "01WR5" plus vbCr starts Mid at 5, giving "5", so Activity
                    ' becomes Write. On "01WR" plus vbCr only the vbCr remains, it is removed, and
                    ' Activity becomes Read. A start past the end also yields an empty AddINF.
                    SetAddINF(Mid(vProtocol, vAddINFPosition + 1, vProtocol.Length).Replace(vbCr, String.Empty))
                    SetActivity(IIf(String.IsNullOrEmpty(AddINF), SendActivity.Read, SendActivity.Write))
                End If
                ' SendDate is stamped only when parsing took place.
                SetSendDate(Now)
            End If
        End If

        ' Every parse clears the answer, stamps RecievedDate and recomputes Duration against the
        ' new SendDate.
        ResetRecievedData()
    End Sub

    Public Overridable Sub SetSendDate(value As Date) Implements ISendDataFunction.SetSendDate
        _vSendDate = value
    End Sub

    ''' <summary>
    ''' Explicit interface members forward to the Protected Friend setters so that both paths store
    ''' into the same field.
    ''' </summary>
    Private Sub __SetProtocol(value As String) Implements ISendDataFunction.SetProtocol
        SetProtocol(value)
    End Sub
    Protected Friend Sub SetProtocol(value As String)
        _vProtocol = value
    End Sub

    Private Sub __SetAddress(value As String) Implements ISendDataFunction.SetAddress
        SetAddress(value)
    End Sub
    Protected Friend Sub SetAddress(value As String)
        _vAddress = value
    End Sub

    Private Sub __SetCommand(value As String) Implements ISendDataFunction.SetCommand
        SetCommand(value)
    End Sub
    Protected Friend Sub SetCommand(value As String)
        _vCommand = value
    End Sub

    Private Sub __ISetAddINF(value As String) Implements ISendDataFunction.SetAddINF
        SetAddINF(value)
    End Sub
    Protected Friend Sub SetAddINF(value As String)
        _vAddINF = value
    End Sub

    Private Sub __ISetActivity(value As SendActivity) Implements ISendDataFunction.SetActivity
        SetActivity(value)
    End Sub
    Protected Friend Sub SetActivity(value As SendActivity)
        _vActivity = value
    End Sub

    Public Overridable ReadOnly Property Protocol() As String Implements IProtocol.Protocol
        Get
            Return _vProtocol
        End Get
    End Property
    Public Overridable ReadOnly Property Address() As String Implements IProtocol.Address
        Get
            Return _vAddress
        End Get
    End Property
    Public Overridable ReadOnly Property Command() As String Implements IProtocol.Command
        Get
            Return _vCommand
        End Get
    End Property
    Public Overridable ReadOnly Property AddINF() As String Implements IProtocol.AddINF
        Get
            Return _vAddINF
        End Get
    End Property

    Public Overridable ReadOnly Property Activity() As SendActivity Implements IProtocol.Activity
        Get
            Return _vActivity
        End Get
    End Property
    Public Overridable ReadOnly Property SendDate() As Date Implements IProtocol.SendDate
        Get
            Return _vSendDate
        End Get
    End Property
#End Region 'Send 

#Region " Recieved Functions"

    Public Overridable Sub CopyRecievedData(vProtocol As IProtocol) Implements IProtocol.CopyRecievedData
        Basics.CheckIfNullOrEmpty(vProtocol)

        ' vProtocol must be a DALDATORProtocolClass. An equal record is left as it is.
        If (Me = CType(vProtocol, DALDATORProtocolClass)) Then Return

        Dim vAnswerRecievedArray As String() = Nothing
        ' The source array is copied into a new one, so later changes to the source array do not
        ' reach this record.
        If vProtocol.AnswerRecievedArray IsNot Nothing Then
            Array.Resize(vAnswerRecievedArray, vProtocol.AnswerRecievedArray.Length)
            Array.Copy(vProtocol.AnswerRecievedArray, vAnswerRecievedArray, vAnswerRecievedArray.Length)
        End If
        SetRecievedData(vProtocol.Answer, vAnswerRecievedArray)

        ' The source's Result replaces the one that SetRecievedData derived from the answer.
        SetResult(vProtocol.Result)
    End Sub

    Public Overridable Sub SetRecievedData(vProtocol As IProtocol) Implements IRecievedDataFunction.SetRecievedData
        Basics.CheckIfNullOrEmpty(vProtocol)

        If (Me = CType(vProtocol, DALDATORProtocolClass)) Then Return

        ' The array reference is shared, and Result stays as derived from the answer.
        SetRecievedData(vProtocol.Answer, vProtocol.AnswerRecievedArray)
    End Sub

    Public Overridable Sub ResetRecievedData() Implements IProtocol.ResetRecievedData
        SetRecievedData(Nothing, Nothing)
        ' Replaces whatever result was derived from the null answer with None.
        SetResult(CHECKRESULT.None)
    End Sub

    Public Overridable Sub SetRecievedData(vAnswer As String) Implements IProtocol.SetRecievedData
        SetRecievedData(vAnswer, Nothing)
    End Sub

    Public Overridable Sub SetRecievedData(vAnswer As String, vAnswerRecievedArray As String()) Implements IProtocol.SetRecievedData
        SetAnswer(vAnswer)
        SetAnswerRecievedArray(vAnswerRecievedArray)

        ' Result always comes from the answer text, not from the array.
        SetResult(Basics.GetAnswerResult(vAnswer))

        SetRecievedDate(Now)

        ' SendDate 10:00:00.000 and a receive at 10:00:00.250 give 250. If SendDate is equal or
        ' later, the value is 0.
        If (RecievedDate > SendDate) Then
            SetDuration(CLng(RecievedDate.Subtract(SendDate).TotalMilliseconds))
        Else
            SetDuration(0)
        End If
    End Sub

    Public Overridable Sub SetRecievedDate(value As Date) Implements IRecievedDataFunction.SetRecievedDate
        _vRecievedDate = value
    End Sub

    Protected Friend Sub SetAnswer(value As String)
        _vAnswer = value
    End Sub

    Private Sub __SetAnswer(value As String) Implements IRecievedDataFunction.SetAnswer
        SetAnswer(value)
    End Sub

    Protected Friend Sub SetAnswerRecievedArray(array As String())
        _vAnswerRecievedArray = array
    End Sub
    Private Sub __SetAnswerRecievedArray(array As String()) Implements IRecievedDataFunction.SetAnswerRecievedArray
        SetAnswerRecievedArray(array)
    End Sub

    Protected Friend Sub SetResult(value As CHECKRESULT)
        _vResult = value
    End Sub

    Private Sub __SetResult(value As CHECKRESULT) Implements IRecievedDataFunction.SetResult
        SetResult(value)
    End Sub

    Public Overridable ReadOnly Property AnswerRecievedArray() As String() Implements IProtocol.AnswerRecievedArray
        Get
            Return _vAnswerRecievedArray
        End Get
    End Property
    Public Overridable ReadOnly Property Answer() As String Implements IProtocol.Answer
        Get
            Return _vAnswer
        End Get
    End Property

    Public Overridable ReadOnly Property Result() As CHECKRESULT Implements IProtocol.Result
        Get
            Return _vResult
        End Get
    End Property
    Public Overridable ReadOnly Property RecievedDate() As Date Implements IProtocol.RecievedDate
        Get
            Return _vRecievedDate
        End Get
    End Property
#End Region 'Recieved 

#Region " XML Properties "
    <Category("Xml")>
    Public Overridable Property XmlSendDate() As Date
        Get
            Return SendDate
        End Get
        Set(value As Date)
            ' Only stores the date; nothing is reparsed.
            SetSendDate(value)
        End Set
    End Property
    <Category("Xml")>
    Public Overridable Property XmlProtocol() As String
        Get
            Return Protocol
        End Get
        Set(value As String)
            ' Reparses the whole command with the current AddINF, which resets the answer. A
            ' SendDate already set is kept.
            Dim vSendDate As Date = SendDate
            SetSendData(value, AddINF)
            ' Restores the old SendDate unless it was the default value, which the reparse would
            ' otherwise replace with Now.
            If vSendDate <> Nothing Then SetSendDate(vSendDate)
        End Set
    End Property
    <Category("Xml")>
    Public Overridable Property XmlAddINF() As String
        Get
            Return AddINF
        End Get
        Set(value As String)
            ' Reparses the current Protocol. If Protocol is "01WR12" with no AddINF and this is
            ' set to "12", the suffix matches and AddINF starts at 4. If it is set to "34"
            ' instead, "34" is appended, giving "01WR1234".
            Dim vSendDate As Date = SendDate
            SetSendData(Protocol, value)
            If vSendDate <> Nothing Then SetSendDate(vSendDate)
        End Set
    End Property
    <Category("Xml")>
    Public Overridable Property XmlRecievedDate() As Date
        Get
            Return RecievedDate
        End Get
        Set(value As Date)
            SetRecievedDate(value)
        End Set
    End Property
    <Category("Xml")>
    Public Property XmlAnswer() As String
        Get
            Return Answer
        End Get
        Set(value As String)
            ' Recomputes Duration and Result. A RecievedDate already set is kept.
            Dim vRecievedDate As Date = RecievedDate
            ' The Duration computed here can be replaced afterwards by XmlDuration, so the value
            ' set last wins.
            SetRecievedData(value, AnswerRecievedArray)
            If vRecievedDate <> Nothing Then SetRecievedDate(vRecievedDate)
        End Set
    End Property
    <Category("Xml")>
    Public Property XmlAnswerRecievedArray() As String()
        Get
            Return AnswerRecievedArray
        End Get
        Set(value As String())
            ' Same pattern as XmlAnswer: the answer is re-derived with the new array and an
            ' existing RecievedDate is restored.
            Dim vRecievedDate As Date = RecievedDate
            SetRecievedData(Answer, value)
            If vRecievedDate <> Nothing Then SetRecievedDate(vRecievedDate)
        End Set
    End Property
    <Category("Xml")>
    Public Overridable Property XmlDuration() As Long
        Get
            Return Duration
        End Get
        Set(value As Long)
            ' Stored as given; a later XmlAnswer or XmlAnswerRecievedArray set recomputes it.
            SetDuration(value)
        End Set
    End Property
#End Region 'XML Properties


End Class 'DALDATORProtokollClass
End Namespace
