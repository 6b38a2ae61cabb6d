' Passes an IProtocol's send and receive data to event handlers through three read-only property
' interfaces. The wrapped protocol is the only state, and every property except ProtocolImpl
' forwards straight to it. Create the object with a protocol, or call SetProtocolImpl, before
' reading any property. The wrapped object can be swapped at any time, and later reads follow the
' new one.
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace Obsolete.EventArgs
''' <summary>
''' Read-only view of an IProtocol: every property reads the wrapped object when called, so values
''' reflect its state at read time, not when the event was raised.
''' </summary>
<System.Serializable> _
<System.Diagnostics.DebuggerNonUserCode> _
Public Class ProtocolEventArgs
    Inherits System.EventArgs
    Implements IProtocolProperty, ISendDataProperty, IRecievedDataProperty

#Region " Def "

    ''' <summary>
    ''' Every forwarding property dereferences this field, so it must be non-Nothing before any of
    ''' them is read.
    ''' </summary>
    Private _vProtocolImpl As IProtocol

    ''' <summary>
    ''' Leaves no wrapped object; every property throws NullReferenceException until SetProtocolImpl
    ''' is called.
    ''' </summary>
    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Nothing is accepted without a check and then behaves the same as the parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal vProtocolImpl As IProtocol)
        MyBase.New()
        _vProtocolImpl = vProtocolImpl
    End Sub

    ''' <summary>
    ''' Replaces the wrapped object; later reads reflect the new one.
    ''' </summary>
    Public Sub SetProtocolImpl(ByVal vProtocolImpl As IProtocol)
        _vProtocolImpl = vProtocolImpl
    End Sub

#End Region

#Region " Protocol "

    ''' <summary>
    ''' Duration is the only member of IProtocolProperty. The two regions below map
    ''' ISendDataProperty and IRecievedDataProperty one-to-one onto the IProtocol members of the
    ''' same names.
    ''' </summary>
    Public ReadOnly Property Duration As Long Implements IProtocolProperty.Duration
        Get
            Return _vProtocolImpl.Duration
        End Get
    End Property

    ''' <summary>
    ''' Unlike the interface properties, this returns the wrapped object itself, so a handler can
    ''' reach every IProtocol member through it. It returns Nothing rather than throwing when
    ''' nothing is wrapped.
    ''' </summary>
    Public ReadOnly Property ProtocolImpl As IProtocol
        Get
            Return _vProtocolImpl
        End Get
    End Property

#End Region

    '=========================================================================
#Region " SendData "

    Public ReadOnly Property Address As String Implements ISendDataProperty.Address
        Get
            Return _vProtocolImpl.Address
        End Get
    End Property

    Public ReadOnly Property Command As String Implements ISendDataProperty.Command
        Get
            Return _vProtocolImpl.Command
        End Get
    End Property

    Public ReadOnly Property AddINF As String Implements ISendDataProperty.AddINF
        Get
            Return _vProtocolImpl.AddINF
        End Get
    End Property

    Public ReadOnly Property Activity As SendActivity Implements ISendDataProperty.Activity
        Get
            Return _vProtocolImpl.Activity
        End Get
    End Property

    Public ReadOnly Property Protocol As String Implements ISendDataProperty.Protocol
        Get
            Return _vProtocolImpl.Protocol
        End Get
    End Property

    Public ReadOnly Property SendDate As Date Implements ISendDataProperty.SendDate
        Get
            Return _vProtocolImpl.SendDate
        End Get
    End Property

#End Region

    '=========================================================================
#Region " RecievedData "


    Public ReadOnly Property Answer As String Implements IRecievedDataProperty.Answer
        Get
            Return _vProtocolImpl.Answer
        End Get
    End Property

    ''' <summary>
    ''' The array comes straight from the wrapped object, and no copy is made here.
    ''' </summary>
    Public ReadOnly Property AnswerRecievedArray As String() Implements IRecievedDataProperty.AnswerRecievedArray
        Get
            Return _vProtocolImpl.AnswerRecievedArray
        End Get
    End Property

    Public ReadOnly Property RecievedDate As Date Implements IRecievedDataProperty.RecievedDate
        Get
            Return _vProtocolImpl.RecievedDate
        End Get
    End Property

    ''' <summary>
    ''' The result is passed through unchanged, with no check or translation of the CHECKRESULT
    ''' value.
    ''' </summary>
    Public ReadOnly Property Result As CHECKRESULT Implements IRecievedDataProperty.Result
        Get
            Return _vProtocolImpl.Result
        End Get
    End Property

#End Region

    '=========================================================================
End Class
End Namespace
