' Models one exchange with a device as text: the sent string split into a two-character address, a
' command and an optional additional-information tail, plus the received answer, its check result,
' send and receive timestamps and a duration in milliseconds. Every send-data setter funnels into
' SetSendData(String, Integer), which clears all send fields, parses, stamps SendDate and then
' resets the received side. Every received-data setter funnels into SetRecievedData(String,
' String()), which stamps RecievedDate and derives Duration from the two dates. The Copy and Set
' methods import another IProtocol in send, received, date order, and the Xml properties re-run
' these setters while keeping a date already set.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Obsolete.Classes
<Serializable> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class DALDATORProtocolClass
    Inherits DALDATORBaseClassEx
    Implements IProtocol

#Region " Def "

    Sub New()
        MyBase.New(True)
    End Sub

    ''' <summary>
    ''' Copies send data, answer, result, dates and duration from another protocol; see CopyProtocol
    ''' for why the order matters.
    ''' </summary>
    Sub New(ByVal vProtocol As IProtocol)
        MyBase.New(True)
        CopyProtocol(vProtocol)
    End Sub

    Sub New(ByVal vProtocol As String)
        MyBase.New(True)
        SetSendData(vProtocol)
    End Sub

    Sub New(ByVal vProtocol As String, ByVal vAddINF As String)
        MyBase.New(True)
        SetSendData(vProtocol, vAddINF)
    End Sub


    ''' <summary>
    ''' vAddInfPosotion is the zero-based index where the additional information starts in the text;
    ''' -1 means there is none and the text is parsed as a read.
    ''' </summary>
    Sub New(ByVal vProtocol As String, ByVal vAddInfPosotion As Integer)
        MyBase.New(True)
        SetSendData(vProtocol, vAddInfPosotion)
    End Sub


    ''' <summary>
    ''' Order matters: CopySendData ends by resetting the received data and stamping RecievedDate
    ''' with Now, so the received data must come next and CopyDate last, which puts the source's
    ''' dates and duration back over those stamps.
    ''' </summary>
    Public Overridable Sub CopyProtocol(ByVal obj As IProtocol) Implements IProtocolFunction.CopyProtocol

        CopySendData(obj)
        CopyRecievedData(obj)
        CopyDate(obj)

    End Sub

    ''' <summary>
    ''' Same order as CopyProtocol, but the answer array is shared with the source rather than
    ''' copied, and Result is recomputed from the answer instead of being taken from the source.
    ''' </summary>
    Public Overridable Sub SetProtocolImpl(ByVal vProtocolImpl As IProtocol) Implements IProtocol.SetProtocolImpl

        SetSendData(vProtocolImpl)
        SetRecievedData(vProtocolImpl)
        SetDate(vProtocolImpl)

    End Sub

    ''' <summary>
    ''' After the two resets, ResetDate sets both dates to Now and Duration to zero, so a reset
    ''' object reports t=0ms.
    ''' </summary>
    Public Overridable Overloads Sub Reset() Implements IProtocolFunction.Reset
        ResetSendData()
        ResetRecievedData()
        ResetDate()
    End Sub

    ''' <summary>
    ''' In milliseconds; written only through SetDuration.
    ''' </summary>
    Private _vDuration As Long

    Public Overridable ReadOnly Property Duration As Long Implements IProtocolProperty.Duration
        Get
            Return _vDuration
        End Get
    End Property

    ''' <summary>
    ''' Returns this object itself, so code holding only the interface reaches the concrete
    ''' instance.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overridable ReadOnly Property ProtocolImpl As IProtocol Implements IProtocol.ProtocolImpl
        Get
            Return Me
        End Get
    End Property

    Public Overridable Shadows ReadOnly Property IsDisposed As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Second and later calls return early, so the base Dispose runs once.
    ''' </summary>
    Public Overrides Sub Dispose()

        If IsDisposed Then Exit Sub
        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a one-line summary by replacing field names in a template with name=value text; empty
    ''' strings show as two quote marks and Duration is written as t=...ms.
    ''' </summary>
    Public Overrides Function ToString() As String

        ' When disposed, or when the inherited Enabled_BaseClass_DisplayBaseTYPE flag is set, the
        ' base class text is shown instead of the field summary.
        If IsDisposed OrElse Enabled_BaseClass_DisplayBaseTYPE Then Return MyBase.ToString

        Dim ObjectData As String = Nothing
        ' Example: Protocol 01RD, no answer, Result None and Duration 12 give {Protocol=01RD;
        ' Answer=""; Result=None; t=12ms}.
        ObjectData = "{Protocol; Answer; Result; Duration}"

        ObjectData = ObjectData.Replace("WR", "WR=" & Activity.ToString)
        ObjectData = ObjectData.Replace("Protocol", "Protocol=" & IIf(String.IsNullOrEmpty(Protocol), """""", Protocol))
        ObjectData = ObjectData.Replace("Answer", "Answer=" & IIf(String.IsNullOrEmpty(Answer), """""", Answer))
        ObjectData = ObjectData.Replace("Result", "Result=" & Result.ToString)
        ObjectData = ObjectData.Replace("Duration", "t=" & Duration & "ms")
        ObjectData = ObjectData.Replace("Address", "Address=" & IIf(String.IsNullOrEmpty(Address), """""", Address))
        ObjectData = ObjectData.Replace("Command", "Command=" & IIf(String.IsNullOrEmpty(Command), """""", Command))
        ObjectData = ObjectData.Replace("ADDINF", "ADDINF=" & IIf(String.IsNullOrEmpty(AddINF), """""", AddINF))


        ' Carriage returns in the protocol or answer are shown as ■ so the summary stays on a
        ' single line.
        If Not String.IsNullOrEmpty(ObjectData) Then ObjectData = ObjectData.Replace(vbCr, "■")

        Return ObjectData

    End Function

#End Region

    '=========================================================================
#Region " Equals "

    ''' <summary>
    ''' Value equality over ten fields; AnswerRecievedArray is not compared. VB string comparison
    ''' treats Nothing and "" as equal, so a cleared field and an empty one match.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As DALDATORProtocolClass, ByVal obj2 As DALDATORProtocolClass) As Boolean

        If obj1.Activity <> obj2.Activity OrElse
           obj1.AddINF <> obj2.AddINF OrElse
           obj1.Address <> obj2.Address OrElse
           obj1.Answer <> obj2.Answer OrElse
           obj1.Command <> obj2.Command OrElse
           obj1.Duration <> obj2.Duration OrElse
           obj1.Protocol <> obj2.Protocol OrElse
           obj1.Result <> obj2.Result OrElse
           obj1.SendDate <> obj2.SendDate OrElse
           obj1.RecievedDate <> obj2.RecievedDate Then Return False

        Return True

    End Operator

    Public Shared Operator <>(ByVal obj1 As DALDATORProtocolClass, ByVal obj2 As DALDATORProtocolClass) As Boolean
        Return Not (obj1 = obj2)
    End Operator


#End Region

    '=========================================================================
#Region " SendData "

    ''' <summary>
    ''' Sent-side fields, written only by the Set methods below and all cleared at the start of
    ''' every SetSendData(String, Integer).
    ''' </summary>
    Private _vProtocol As String
    Private _vAddress As String
    Private _vCommand As String
    Private _vAddINF As String
    Private _vActivity As SendActivity
    Private _vSendDate As Date

    Public Overridable Sub CopySendData(ByVal vProtocol As IProtocol)

        SetSendData(vProtocol)

    End Sub

    Public Overridable Sub SetSendData(ByVal vProtocol As IProtocol)

        CheckIfNullOrEmpty(vProtocol)

        ' Uses this class's value-equality operator, so a source whose fields and dates all match
        ' is skipped; re-parsing it would restamp SendDate and clear the answer.
        If Me = vProtocol Then Exit Sub

        ' Re-parses from the source's text and AddINF; SendDate becomes Now and the received data
        ' is cleared, so callers needing the source's dates apply them afterwards, as CopyProtocol
        ' does.
        SetSendData(vProtocol.Protocol, vProtocol.AddINF)

    End Sub

    ''' <summary>
    ''' Text alone is always parsed as a read request with no AddINF.
    ''' </summary>
    Public Overridable Sub SetSendData(ByVal vProtocol As String)
        SetSendData(vProtocol, -1)
    End Sub

    ''' <summary>
    ''' Turns an AddINF value into its start index in the text. Empty AddINF gives a read with index
    ''' -1. Text that already ends with AddINF, ignoring trailing carriage returns, gets index =
    ''' trimmed length - AddINF length: "01WR12"+CR with "12" gives 6-2=4. Otherwise AddINF is
    ''' appended and the index is the old length: "01WR" with "12" becomes "01WR12" at index 4. Len
    ''' of Nothing is 0.
    ''' </summary>
    Public Overridable Sub SetSendData(ByVal vProtocol As String, ByVal vAddINF As String)

        If String.IsNullOrEmpty(vAddINF) Then
            SetSendData(vProtocol, -1)
        ElseIf vProtocol IsNot Nothing AndAlso vProtocol.TrimEnd(ControlChars.Cr).EndsWith(vAddINF) Then
            SetSendData(vProtocol, vProtocol.TrimEnd(ControlChars.Cr).Length - vAddINF.Length)
        Else
            SetSendData(vProtocol & vAddINF, Len(vProtocol))
        End If

    End Sub

    Public Overridable Sub ResetSendData()
        SetSendData(Nothing, -1)
    End Sub

    ''' <summary>
    ''' vAddINFPosition is zero-based, so the one-based Mid starts at position+1; -1 selects a read.
    ''' </summary>
    Public Overridable Sub SetSendData(ByVal vProtocol As String, ByVal vAddINFPosition As Integer)

        ' Everything is cleared first, so Nothing or a text of two characters or fewer leaves an
        ' empty protocol with Activity None and SendDate at its default value.
        SetProtocol(Nothing)
        SetAddress(Nothing)
        SetCommand(Nothing)
        SetAddINF(Nothing)
        SetActivity(SendActivity.None)
        SetSendDate(Nothing)

        If Not String.IsNullOrEmpty(vProtocol) AndAlso vProtocol.Length > 2 Then


            If vAddINFPosition = -1 Then
                'Read
                SetProtocol(vProtocol)
                ' The first two characters are the address and the rest, with carriage returns
                ' removed, is the command. In the write branch the command still includes the
                ' AddINF tail: "01WR12" at index 4 gives Address 01, Command WR12, AddINF 12.
                SetAddress(Mid(vProtocol, 1, 2))
                SetCommand(Mid(vProtocol, 3, vProtocol.Length).Replace(vbCr, String.Empty))
                SetAddINF(Nothing)
                SetActivity(SendActivity.Read)
            Else
                'Write
                SetProtocol(vProtocol)
                SetAddress(Mid(vProtocol, 1, 2))
                SetCommand(Mid(vProtocol, 3, vProtocol.Length).Replace(vbCr, String.Empty))
                SetAddINF(Mid(vProtocol, vAddINFPosition + 1, vProtocol.Length).Replace(vbCr, String.Empty))

                ' A write position at or past the end of the text yields an empty AddINF, which is
                ' downgraded to a read.
                SetActivity(IIf(String.IsNullOrEmpty(AddINF), SendActivity.Read, SendActivity.Write))
            End If

            ' Only a parsed text gets a send time; Duration is later measured from it.
            SetSendDate(Now)
        End If

        ' Runs on every call, valid input or not, so new send data never keeps an answer from an
        ' earlier exchange.
        ResetRecievedData()

    End Sub

    Public Overridable Sub SetSendDate(ByVal value As Date) Implements ISendDataFunction.SetSendDate
        _vSendDate = value
    End Sub

    Protected Friend Sub SetProtocol(ByVal value As String) Implements ISendDataFunction.SetProtocol
        _vProtocol = value
    End Sub

    Protected Friend Sub SetAddress(ByVal value As String) Implements ISendDataFunction.SetAddress
        _vAddress = value
    End Sub

    Protected Friend Sub SetCommand(ByVal value As String) Implements ISendDataFunction.SetCommand
        _vCommand = value
    End Sub

    Protected Friend Sub SetAddINF(ByVal value As String) Implements ISendDataFunction.SetAddINF
        _vAddINF = value
    End Sub

    Protected Friend Sub SetActivity(ByVal value As SendActivity) Implements ISendDataFunction.SetActivity
        _vActivity = value
    End Sub


    Public Overridable ReadOnly Property Protocol As String Implements ISendDataProperty.Protocol
        Get
            Return _vProtocol
        End Get
    End Property

    Public Overridable ReadOnly Property Address As String Implements ISendDataProperty.Address
        Get
            Return _vAddress
        End Get
    End Property

    Public Overridable ReadOnly Property Command As String Implements ISendDataProperty.Command
        Get
            Return _vCommand
        End Get
    End Property

    Public Overridable ReadOnly Property AddINF As String Implements ISendDataProperty.AddINF
        Get
            Return _vAddINF
        End Get
    End Property

    Public Overridable ReadOnly Property Activity As SendActivity Implements ISendDataProperty.Activity
        Get
            Return _vActivity
        End Get
    End Property

    Public Overridable ReadOnly Property SendDate As Date Implements ISendDataProperty.SendDate
        Get
            Return _vSendDate
        End Get
    End Property

#End Region

    '=========================================================================
#Region " RecievedData "

    ''' <summary>
    ''' Received-side fields, written only by the setters below.
    ''' </summary>
    Private _vAnswerRecievedArray As String()
    Private _vAnswer As String
    Private _vResult As CHECKRESULT
    Private _vRecievedDate As Date

    Public Overridable Sub CopyRecievedData(ByVal vProtocol As IProtocol)

        CheckIfNullOrEmpty(vProtocol)

        If Me = vProtocol Then Exit Sub

        Dim RecievedArray As String() = Nothing


        ' The source array is copied into a new one, so later changes to the source's array do not
        ' reach this object; a Nothing array stays Nothing.
        If vProtocol.AnswerRecievedArray IsNot Nothing Then
            Array.Resize(RecievedArray, vProtocol.AnswerRecievedArray.Length)
            Array.Copy(vProtocol.AnswerRecievedArray, RecievedArray, RecievedArray.Length)
        End If

        ' This recomputes Result and stamps RecievedDate with Now; the next line then replaces the
        ' computed Result with the source's own.
        SetRecievedData(vProtocol.Answer, RecievedArray)

        SetResult(vProtocol.Result)

    End Sub

    Public Overridable Sub SetRecievedData(ByVal vProtocol As IProtocol)

        CheckIfNullOrEmpty(vProtocol)

        If Me = vProtocol Then Exit Sub

        SetRecievedData(vProtocol.Answer, vProtocol.AnswerRecievedArray)

    End Sub

    ''' <summary>
    ''' Clears answer and array and sets Result to None; RecievedDate is still stamped with Now by
    ''' SetRecievedData.
    ''' </summary>
    Public Overridable Sub ResetRecievedData()

        SetRecievedData(Nothing, Nothing)
        SetResult(CHECKRESULT.None)

    End Sub

    Public Overridable Sub SetRecievedData(ByVal vAnswer As String)
        SetRecievedData(vAnswer, Nothing)
    End Sub

    ''' <summary>
    ''' Result comes from GetAnswerResult on the answer and RecievedDate becomes Now. Duration is
    ''' the milliseconds since SendDate, or 0 when RecievedDate is not later: sent at 10:00:00.000
    ''' and answered at 10:00:00.250 gives 250.
    ''' </summary>
    Public Overridable Sub SetRecievedData(ByVal vAnswer As String, ByVal vAnswerRecievedArray As String())

        SetAnswer(vAnswer)

        SetAnswerRecievedArray(vAnswerRecievedArray)

        SetResult(GetAnswerResult(vAnswer))

        SetRecievedDate(Now)

        If Me.RecievedDate > SendDate Then SetDuration(Me.RecievedDate.Subtract(SendDate).TotalMilliseconds) Else SetDuration(0)

    End Sub

    Public Overridable Sub SetRecievedDate(ByVal value As Date) Implements IRecievedDataFunction.SetRecievedDate
        _vRecievedDate = value
    End Sub

    Protected Friend Sub SetAnswer(ByVal value As String) Implements IRecievedDataFunction.SetAnswer
        _vAnswer = value
    End Sub

    Protected Friend Sub SetAnswerRecievedArray(ByVal array As String()) Implements IRecievedDataFunction.SetAnswerRecievedArray
        _vAnswerRecievedArray = array
    End Sub

    Protected Friend Sub SetResult(ByVal value As CHECKRESULT) Implements IRecievedDataFunction.SetResult
        _vResult = value
    End Sub

    Public Overridable ReadOnly Property AnswerRecievedArray As String() Implements IRecievedDataProperty.AnswerRecievedArray
        Get
            Return _vAnswerRecievedArray
        End Get
    End Property

    Public Overridable ReadOnly Property Answer As String Implements IRecievedDataProperty.Answer
        Get
            Return _vAnswer
        End Get
    End Property

    Public Overridable ReadOnly Property Result As CHECKRESULT Implements IRecievedDataProperty.Result
        Get
            Return _vResult
        End Get
    End Property

    Public Overridable ReadOnly Property RecievedDate As Date Implements IRecievedDataProperty.RecievedDate
        Get
            Return _vRecievedDate
        End Get
    End Property

#Region " Xml "
    ''' <summary>
    ''' These date setters store the value without re-parsing, so Duration is left as it was.
    ''' </summary>
    <System.ComponentModel.Category("Xml")> _
    Public Overridable Property XmlSendDate As Date
        Get
            Return SendDate
        End Get
        Set(ByVal value As Date)
            SetSendDate(value)
        End Set
    End Property

    ''' <summary>
    ''' Setting this parses the text again with the current AddINF, which clears the answer; a
    ''' SendDate already set is kept. Answer and duration set before it are lost.
    ''' </summary>
    <System.ComponentModel.Category("Xml")> _
    Public Overridable Property XmlProtocol As String
        Get
            Return Protocol
        End Get
        Set(ByVal value As String)
            ' A Date equal to Nothing is the default value, so only a send date that was actually
            ' set is restored after the re-parse stamps Now.
            Dim vSendDate As Date = SendDate
            SetSendData(value, AddINF)
            If vSendDate <> Nothing Then SetSendDate(vSendDate)
        End Set
    End Property

    ''' <summary>
    ''' Re-parses the current Protocol with the new AddINF. Protocol already holds the old AddINF,
    ''' so a new value that is not its ending is appended: 01WR12 with 34 becomes 01WR1234.
    ''' </summary>
    <System.ComponentModel.Category("Xml")> _
    Public Overridable Property XmlAddINF As String
        Get
            Return AddINF
        End Get
        Set(ByVal value As String)
            Dim vSendDate As Date = SendDate
            SetSendData(Protocol, value)
            If vSendDate <> Nothing Then SetSendDate(vSendDate)
        End Set
    End Property

    <System.ComponentModel.Category("Xml")> _
    Public Overridable Property XmlRecievedDate As Date
        Get
            Return RecievedDate
        End Get
        Set(ByVal value As Date)
            SetRecievedDate(value)
        End Set
    End Property

    ''' <summary>
    ''' Keeps the current array and a RecievedDate already set, and recomputes Duration and
    ''' Result, so XmlDuration only holds if set after this.
    ''' </summary>
    <System.ComponentModel.Category("Xml")> _
    Public Property XmlAnswer As String
        Get
            Return Answer
        End Get
        Set(ByVal value As String)
            Dim vRecievedDate As Date = RecievedDate
            SetRecievedData(value, AnswerRecievedArray)
            If vRecievedDate <> Nothing Then SetRecievedDate(vRecievedDate)
        End Set
    End Property

    <System.ComponentModel.Category("Xml")> _
    Public Property XmlAnswerRecievedArray As String()
        Get
            Return AnswerRecievedArray
        End Get
        Set(ByVal value As String())
            ' Same pattern as XmlAnswer: the current answer is kept, and Result and Duration are
            ' recomputed before the saved RecievedDate is put back.
            Dim vRecievedDate As Date = RecievedDate
            SetRecievedData(Answer, value)
            If vRecievedDate <> Nothing Then SetRecievedDate(vRecievedDate)
        End Set
    End Property

    ''' <summary>
    ''' Stores the value directly; setting XmlProtocol, XmlAddINF, XmlAnswer or
    ''' XmlAnswerRecievedArray afterwards recomputes it.
    ''' </summary>
    <System.ComponentModel.Category("Xml")> _
    Public Overridable Property XmlDuration As Long
        Get
            Return Duration
        End Get
        Set(ByVal value As Long)
            SetDuration(value)
        End Set
    End Property
#End Region

#End Region

    '=========================================================================
#Region " Date "

    Public Overridable Sub CopyDate(ByVal vProtocol As IProtocol) Implements IProtocolFunction.CopyDate

        SetDate(vProtocol)

    End Sub

    ''' <summary>
    ''' Copies the three values as they are with no recomputation, so a Duration that disagrees with
    ''' the two dates is kept.
    ''' </summary>
    Public Overridable Overloads Sub SetDate(ByVal vProtocol As IProtocol) Implements IProtocolFunction.SetDate


        SetSendDate(vProtocol.SendDate)

        SetRecievedDate(vProtocol.RecievedDate)

        SetDuration(vProtocol.Duration)

    End Sub

    ''' <summary>
    ''' Send and received times come from the stopwatch's start and stop dates, and Duration comes
    ''' from its elapsed milliseconds.
    ''' </summary>
    Public Overridable Overloads Sub SetDate(ByVal obj As IStopwatchEx) Implements IProtocolFunction.SetDate


        SetSendDate(obj.StopwatchStartDate)

        SetRecievedDate(obj.StopwatchStopDate)

        SetDuration(obj.ElapsedMilliseconds)

    End Sub

    Public Overridable Sub ResetDate() Implements IProtocolFunction.ResetDate

        SetSendDate(Now)

        SetRecievedDate(Now)

        SetDuration(0)

    End Sub

    Public Overridable Sub SetDuration(ByVal value As Long) Implements INTERFACEs.ISendDataFunction.SetDuration
        _vDuration = value
    End Sub

#End Region

End Class
End Namespace
