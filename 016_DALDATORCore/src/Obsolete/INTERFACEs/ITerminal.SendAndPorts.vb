Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Core.Obsolete.Classes
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.Obsolete.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Obsolete.INTERFACEs

    ''' <summary>
    ''' Error and dispose state come from the inherited IBaseClassEx; port and send events come from
    ''' ITerminalEvent.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Partial Public Interface ITerminal
        Inherits IBaseClassEx
        Inherits ITerminalEvent

#Region " TerminalImpl "
        Overloads Sub SetTerminalImpl(ByVal value As ITerminal)
        ReadOnly Property TerminalImpl As ITerminal
#End Region

        ''' <summary>
        ''' Re-declares the IsDisposed inherited from IBaseClassEx. An implementation must name both
        ''' in its Implements clause, either as one property or as two.
        ''' </summary>
        ReadOnly Property IsDisposed As Boolean

        ''' <summary>
        ''' Sends one protocol by using protocolstring
        ''' </summary>
        ''' <param name="vProtocol">Protocol to send as string</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' thread safe (not doSend())
        ''' it searches for a similar protocol by using protocolstring in protocolcollection and sends the protocol.sendData by using SendDoWork
        ''' sets own properties: 
        ''' LastSendChoosenProtocol = pSource
        ''' IsSending = True, 
        ''' LastSendChoosenProtocol.SendData.SendDate = Now
        ''' resets the property IsSending to false in SendDoWork
        ''' </remarks>
        Function DoSend(ByVal vProtocol As String) As String

        ''' <summary>
        ''' searches for similar protocol in protocolcollection and sends his data, return the protocol
        ''' </summary>
        ''' <param name="vProtocol">Protocol to find</param>
        ''' <returns>Protocol to send</returns>
        ''' <remarks>
        ''' not thread safe, use sendasync
        ''' </remarks>
        Function Send(ByVal vProtocol As String) As Classes.DALDATORProtocolClass

        ''' <summary>
        ''' searches for similar protocol in protocolcollection and sends his data, return the protocol
        ''' </summary>
        ''' <param name="vProtocol">Protocol to find</param>
        ''' <returns>Protocol to send</returns>
        ''' <remarks>
        ''' not thread safe, use sendasync
        ''' </remarks>
        Function Send(ByVal vProtocol As IProtocol) As Classes.DALDATORProtocolClass

        ''' <summary>Sends all protocols in the collection</summary>
        ''' <param name="vProtocolCollection">protocols to send</param>
        ''' <remarks>not thread safe, use sendasync</remarks>
        Sub Send(ByVal vProtocolCollection As IProtocolCollection)

        ''' <summary>
        ''' Cancels sending
        ''' </summary>
        ''' <remarks></remarks>
        Sub Cancel()

        ReadOnly Property IsSending As Boolean

        ''' <summary>
        ''' the protocolImpl which has been sent as last
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property LastSendProtocol As Classes.DALDATORProtocolClass

        ReadOnly Property Answer As String

        ReadOnly Property AnswerRecievedArray() As String()


        ReadOnly Property ProtocolCollection As IProtocolCollection

        ReadOnly Property Protocols As IProtocol()

        ReadOnly Property PORTCollection As IPORTCollection

        Sub SelectPORTByType(ByVal vType As Obsolete.Enums.PORTtype)

        Sub Open()

        ''' <summary>
        ''' Open by serial port name and baud rate.
        ''' </summary>
        Sub Open(ByVal vPortName As String, ByVal vBaudrate As Integer)

        ''' <summary>
        ''' Open by port number and IP address.
        ''' </summary>
        Sub Open(ByVal vPortNumber As Integer, ByVal vIP As String)

        ''' <summary>
        ''' loads the selected port into terminal, selected port must be changed, until then it remains open, if you want to close all ports use close-methode
        ''' </summary>
        ''' <remarks>
        ''' it creates a new port for terminal and force clearing old one, during this print-method are still working
        ''' </remarks>
        Sub CleanUp()

        ''' <summary>
        ''' Closes all selected ports, set state to not registered, fires OnPortClosed()
        ''' </summary>
        ''' <remarks>
        ''' if PORT data is sending, first cancel sendig, then close it, do not use this method
        ''' and calls port_CleanUp()
        ''' </remarks>
        Sub Close()

        ReadOnly Property SelectedPORT As IPORT

        ReadOnly Property PORTCOM As IPORTCOM
        ReadOnly Property IsCOM As Boolean

        ReadOnly Property PORTEthernet As IPORTEthernet
        ReadOnly Property IsEthernet As Boolean

        ReadOnly Property IsOpen As Boolean

        Function ToCOM() As IPORTCOM

        Function ToEthernet() As IPORTEthernet

        ''' <summary>
        ''' Get or sets how long to wait in ms until last character has been send
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property ReadWaittime As Integer

    End Interface

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface ITerminalControl
        Inherits ITerminal

        ''' <summary>
        ''' Again re-declares IsDisposed. An implementation must cover this member as well as the
        ''' ones from ITerminal and IBaseClassEx.
        ''' </summary>
        Overloads Sub SetTerminalControl(ByVal vTerminalControl As ITerminalControl)

        Overloads ReadOnly Property TerminalControl As ITerminalControl

        Overloads ReadOnly Property IsDisposed As Boolean

    End Interface

    Public Interface ITerminalEvent
        Inherits IPORTCollectionEvent
        Inherits IPORTEvents

#Region " Events ( # OnSendBegin, # OnSendEnd)  "
        ''' <summary>
        ''' Same signature as OnSendBegin, so that method can be passed wherever a delegate is
        ''' needed.
        ''' </summary>
        Delegate Sub OnSendBeginDelegate(ByVal e As ProtocolEventArgs)
        Shadows Event _ESendBegin(ByVal sender As Object, ByVal e As Obsolete.EventArgs.ProtocolEventArgs)
        Sub OnSendBegin(ByVal e As Obsolete.EventArgs.ProtocolEventArgs)

        ''' <summary>
        ''' Same signature as OnSendEnd, so that method can be passed wherever a delegate is needed.
        ''' </summary>
        Delegate Sub OnSendEndDelegate(ByVal e As ProtocolEventArgs)
        Shadows Event _ESendEnd(ByVal sender As Object, ByVal e As Obsolete.EventArgs.ProtocolEventArgs)
        Sub OnSendEnd(ByVal e As Obsolete.EventArgs.ProtocolEventArgs)

#End Region

    End Interface

End Namespace
