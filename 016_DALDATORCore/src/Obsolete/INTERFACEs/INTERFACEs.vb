' Declares the contracts for a port, protocol and terminal layer. A port exposes read state and
' open, close, read and write operations, and raises lifecycle events. A protocol record carries
' the fields it sends, the answer it receives and timing. A terminal sends protocol strings
' through a selected COM or Ethernet port and reports when sending begins and ends. Properties are
' read-only and are written through separate Set* methods, so each record is split into a property
' interface and a function interface, joined by a combining interface. Blocks wrapped in #If False
' are excluded from compilation, so ISendData and IRecievedData are the only interfaces compiled
' here.
#Disable Warning BC42376 ' Aufgrund einer fehlenden XML-Kommentar zu einem Element, das öffentlich sichtbar ist oder sein kann, können die aufgerufenen XML-Kommentare möglicherweise nicht gefunden werden.

Imports DALDATOR.Core.Obsolete.EventArgs
Imports System.IO.Ports
Imports DALDATOR.Core.Obsolete.Enums
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel
Imports System.Xml
Imports DALDATOR.Core.Enums
Namespace Obsolete.INTERFACEs

#Region "- PORT -"

#If False Then ' IPORTProperty is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORTProperty.vb
    ''' <summary>
    ''' Holds the read-only state of a port. ReadWaittime is its only writable property;
    ''' ReadTimeOut, ClassDevice and PORTImpl are written through the matching Set* methods of
    ''' IPORTFunction.
    ''' </summary>
    Public Interface IPORTProperty

        ''' <summary>
        ''' Typed as Object, so callers must cast whatever was stored through SetClassDevice.
        ''' </summary>
        ReadOnly Property ClassDevice As Object


        ''' <summary>
        ''' Reports how many bytes are waiting. Together with ReadExisting, this lets a caller check
        ''' for input before draining it.
        ''' </summary>
        ReadOnly Property BytesToRead() As Integer
        Property ReadWaittime() As Integer
        ReadOnly Property ReadTimeOut() As Integer

        ''' <summary>
        ''' Uses System.IO.Ports.SerialError, so an error is reported in serial-port terms even on
        ''' the Ethernet variant, which inherits IPORT.
        ''' </summary>
        ReadOnly Property ReadError() As SerialError
        ReadOnly Property Line() As String

        ''' <summary>
        ''' Browsable(False) hides this reference from property grids. Without it, the grid would
        ''' walk into the implementing object.
        ''' </summary>
        <Browsable(False)> ReadOnly Property PORTImpl() As IPORT

        ReadOnly Property Type As PORTtype

    End Interface
#End If

#If False Then ' IPORTFunction is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORTFunction.vb
    ''' <summary>
    ''' Holds the operations of a port. SetReadTimeOut, SetPORTImpl and SetClassDevice are the
    ''' setters that pair with the read-only members of IPORTProperty.
    ''' </summary>
    Public Interface IPORTFunction


        Sub SetPORTImpl(ByVal value As IPORT)


        Sub Open()
        Sub Close()

        ''' <summary>
        ''' Declared beside Open and Close as a separate step, so an implementation can release
        ''' resources without going through Close.
        ''' </summary>
        Sub CleanUp()


        Sub SetReadTimeOut(ByVal value As Integer)


        Sub WriteLine(ByVal vText As String)
        Function ReadExisting() As String
        Sub SetClassDevice(ByVal value As Object)

    End Interface
#End If

#Region " _IPORTEthernet "

#If False Then ' IPORTEthernet is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORT.vb
    ''' <summary>
    ''' ExpandableObjectConverter lets a property grid unfold the port's properties in place instead
    ''' of showing one text value.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IPORTEthernet
        Inherits IPORT
        Inherits IPORTEthernetProperty


#Region " Functions "

        Overloads Sub Open()
        ''' <summary>
        ''' Takes the port number first and the IP text second. This order is what tells it apart
        ''' from ITerminal's COM overload Open(String, Integer).
        ''' </summary>
        Overloads Sub Open(
         ByVal vPortNumber As Int32,
         ByVal vIP As String)


#End Region
        ''' <summary>
        ''' SetSettings takes both values at once, while SetIP and SetPortNumber change only one.
        ''' These are the setters behind the read-only IP and PortNumber.
        ''' </summary>
        Sub SetSettings(ByVal vPortNumber As Int32, ByVal vIP As String)
        Sub SetIP(ByVal value As String)
        Sub SetPortNumber(ByVal value As Int32)

    End Interface
#End If

#End Region

#Region " _IPORTEthernetProperty "

#If False Then ' IPORTEthernetProperty is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORT.vb
    ''' <summary>
    ''' Exposes the Ethernet endpoint. Both members are read-only and are written through
    ''' IPORTEthernet's setters.
    ''' </summary>
    Public Interface IPORTEthernetProperty

#Region " Properties "


        ReadOnly Property IP As String
        ReadOnly Property PortNumber As Int32

#End Region


    End Interface
#End If

#End Region

#Region " _IPORTEvents "

#If False Then ' IPORTEvents is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORTEvents.vb
    ''' <summary>
    ''' Lifecycle events of a port on top of IErrorEvents. Every region pairs an event with an On*
    ''' method and a delegate of that method's shape.
    ''' </summary>
    Public Interface IPORTEvents
        Inherits IErrorEvents

#Region " Events "

#Region " _EPORTOpening / OnPORTOpening "

        ''' <summary>
        ''' The underscore-prefixed event is what a listener subscribes to. The On* method raises
        ''' it, and the delegate has the On* signature so the call can be held or passed as a value.
        ''' </summary>
        Event _EPORTOpening(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTOpening(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTOpeningDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTOpened / OnPORTOpened "


        ''' <summary>
        ''' Opening, Opened, Closing, Closed, Disposing and Disposed come as before/after pairs, so
        ''' a listener can react at either side of each transition.
        ''' </summary>
        Event _EPORTOpened(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTOpened(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTOpenedDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTClosing / OnPORTClosing "


        Event _EPORTClosing(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTClosing(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTClosingDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTClosed / OnPORTClosed "


        Event _EPORTClosed(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTClosed(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTClosedDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTDisposing / OnPORTDisposing "


        Event _EPORTDisposing(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTDisposing(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTDisposingDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTDisposed / OnPORTDisposed "


        Event _EPORTDisposed(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTDisposed(ByVal e As System.EventArgs)
        Delegate Sub OnPORTDisposedDelegate(ByVal e As PORTEventArgs)


#End Region
#Region " _EPORTLost / OnPORTLost "


        ''' <summary>
        ''' Lost is separate from Closed, so a listener can tell an unrequested loss of the port
        ''' from a deliberate close.
        ''' </summary>
        Event _EPORTLost(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTLost(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTLostDelegate(ByVal e As PORTEventArgs)

#End Region
#Region " _EErrorRecievied / OnErrorRecievied "


        ''' <summary>
        ''' The error event carries PORTEventArgs like the other port events, not a dedicated error
        ''' argument.
        ''' </summary>
        Event _EErrorRecievied(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnErrorRecievied(ByVal e As PORTEventArgs)
        Delegate Sub OnErrorRecieviedDelegate(ByVal e As PORTEventArgs)


#End Region


#End Region
    End Interface
#End If

#End Region

#End Region

#Region "- PORTCOLLECTION -"

#If False Then ' IPORTCollectionEvent is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IPORTCollectionEvent.vb
    ''' <summary>
    ''' Events of a port collection: the selected port changed, a port was added, a port was
    ''' removed. Each is paired with an On* raiser and a delegate.
    ''' </summary>
    Public Interface IPORTCollectionEvent
#Region " _ESelectedPORTChanged / OnSelectedPORTChanged "

        Event _ESelectedPORTChanged(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnSelectedPORTChanged(ByVal e As PORTEventArgs)
        Delegate Sub OnSelectedPORTChangedDelegate(ByVal e As PORTEventArgs)

#End Region
#Region " _EPORTAdded / OnPORTAdded "

        Event _EPORTAdded(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTAdded(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTAddedDelegate(ByVal e As PORTEventArgs)

#End Region
#Region " _EPORTRemoved / OnPORTRemoved "

        Event _EPORTRemoved(ByVal sender As Object, ByVal e As PORTEventArgs)
        Sub OnPORTRemoved(ByVal e As PORTEventArgs)
        Delegate Sub OnPORTRemovedDelegate(ByVal e As PORTEventArgs)

#End Region
    End Interface
#End If


#End Region

#Region "- Protocol -"

#If False Then ' IProtocolProperty is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IProtocolProperty.vb
    ''' <summary>
    ''' Duration is an Int64 and has no setter here; SetDuration is declared in
    ''' IRecievedDataFunction.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IProtocolProperty
        ReadOnly Property Duration() As Int64

    End Interface
#End If

#If False Then ' IProtocolFunction is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IProtocolFunction.vb
    ''' <summary>
    ''' Holds the protocol-level operations: resetting, taking dates from a stopwatch or from
    ''' another protocol, and copying.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IProtocolFunction
        Sub Reset()

        ''' <summary>
        ''' Two overloads fill the date fields from different sources. Overload resolution picks one
        ''' by the static type of the argument.
        ''' </summary>
        Sub SetDate(ByVal obj As IStopwatchEx)
        Sub SetDate(ByVal obj As IProtocol)

        ''' <summary>
        ''' Kept apart from SetDate so that copying another protocol's dates and setting dates are
        ''' separate entry points for an implementer.
        ''' </summary>
        Sub CopyDate(ByVal obj As IProtocol)

        Sub ResetDate()

        Sub CopyProtocol(ByVal obj As IProtocol)


    End Interface
#End If

#Region " _IProtocol "

#If False Then ' IProtocol is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IProtocol.vb
    ''' <summary>
    ''' A complete protocol record. It joins the base-class contract, protocol functions and
    ''' properties, and the send and received halves, so one object carries a full request/answer
    ''' exchange.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IProtocol
        Inherits IBaseClassEx
        Inherits IProtocolFunction
        Inherits IProtocolProperty

        Inherits ISendData
        Inherits IRecievedData

        ''' <summary>
        ''' ProtocolImpl is read-only and is written only through this method. It is hidden from
        ''' property grids by Browsable(False).
        ''' </summary>
        Sub SetProtocolImpl(ByVal vProtocolImpl As IProtocol)

        <Browsable(False)> ReadOnly Property ProtocolImpl() As IProtocol

    End Interface
#End If

#End Region

#Region " _ISendData "

#If False Then ' ISendDataProperty is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/ISendDataProperty.vb
    ''' <summary>
    ''' The fields of an outgoing message, each read-only and written through the matching setter of
    ''' ISendDataFunction.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ISendDataProperty

#Region " Properties "

        ReadOnly Property Protocol As String
        ReadOnly Property Address As String
        ReadOnly Property Command As String
        ReadOnly Property AddINF As String
        ''' <summary>
        ''' Qualified as Core.Enums.SendActivity because both the Obsolete and the Core Enums
        ''' namespaces are imported, which pins the type to the Core namespace.
        ''' </summary>
        ReadOnly Property Activity As Core.Enums.SendActivity
        ReadOnly Property SendDate() As Date

#End Region

    End Interface
#End If

#If False Then ' ISendDataFunction is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/ISendDataFunction.vb
    ''' <summary>
    ''' Resets, fills or copies the send half of a protocol, or sets one field at a time.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ISendDataFunction

#Region " Functions "

        Sub ResetSendData()
        ''' <summary>
        ''' Taking an IProtocol, this reads the send fields from another record; the String
        ''' overloads take the raw protocol text.
        ''' </summary>
        Sub SetSendData(ByVal vProtocol As IProtocol)
        Sub CopySendData(ByVal vProtocol As IProtocol)

        Sub SetSendData(ByVal vProtocol As String)

        ''' <summary>
        ''' The second argument's type picks the overload. An Integer selects the position overload,
        ''' and a String selects the one that takes the AddINF text directly.
        ''' </summary>
        Sub SetSendData(ByVal vProtocol As String, ByVal vAddINFPosition As Integer)

        Sub SetSendData(ByVal vProtocol As String, ByVal vAddINF As String)

        Sub SetSendDate(ByVal value As DateTime)
        Sub SetProtocol(ByVal value As String)
        Sub SetAddress(ByVal value As String)
        Sub SetCommand(ByVal value As String)
        Sub SetAddINF(ByVal value As String)
        Sub SetActivity(ByVal value As Core.Enums.SendActivity)

#End Region

    End Interface
#End If

    ''' <summary>
    ''' Compiled here. It has no members of its own and only combines the send property and function
    ''' halves, so an implementer must supply both.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ISendData
        Inherits ISendDataProperty
        Inherits ISendDataFunction

    End Interface

#End Region

#Region " _IRecievedData "

#If False Then ' IRecievedDataProperty is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IRecievedDataProperty.vb
    ''' <summary>
    ''' The fields of a received answer: the raw text, the answer split into an array, a CHECKRESULT
    ''' verdict and the receive date.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IRecievedDataProperty


#Region " Properties "

        ReadOnly Property Answer() As String
        ''' <summary>
        ''' Returns the answer as an array of strings, written through SetAnswerRecievedArray or the
        ''' two-argument SetRecievedData.
        ''' </summary>
        ReadOnly Property AnswerRecievedArray() As String()


        ReadOnly Property Result() As CHECKRESULT

        ReadOnly Property RecievedDate() As Date


#End Region

    End Interface
#End If

#If False Then ' IRecievedDataFunction is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IRecievedDataFunction.vb
    ''' <summary>
    ''' Resets, fills or copies the received half of a protocol, or sets one field at a time.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IRecievedDataFunction


#Region " Functions "

        Sub ResetRecievedData()

        Sub SetRecievedData(ByVal vProtocol As IProtocol)
        Sub CopyRecievedData(ByVal vProtocol As IProtocol)


        Sub SetRecievedData(ByVal vAnswer As String)
        ''' <summary>
        ''' Sets the raw answer and its array in one call, so the two stay consistent.
        ''' </summary>
        Sub SetRecievedData(ByVal vAnswer As String, ByVal vAnswerRecievedArray As String())

        Sub SetRecievedDate(ByVal value As DateTime)
        ''' <summary>
        ''' The setter for IProtocolProperty.Duration is declared here, in the received half, even
        ''' though the property is declared elsewhere.
        ''' </summary>
        Sub SetDuration(ByVal value As Int64)
        Sub SetAnswer(ByVal value As String)
        Sub SetAnswerRecievedArray(ByVal array As String())
        Sub SetResult(ByVal value As CHECKRESULT)

#End Region

    End Interface
#End If

    ''' <summary>
    ''' Compiled here. Like ISendData, it only combines its property and function halves.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IRecievedData
        Inherits IRecievedDataProperty
        Inherits IRecievedDataFunction


    End Interface

#End Region

#End Region

#Region "- PROTOCOLCOLLECTION -"

#If False Then ' IProtocolCollection is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/IProtocolCollection.vb
    ''' <summary>
    ''' A collection of protocol records on top of IBaseCollectionClass, with add, remove, search
    ''' and copy operations, plus a current entry.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IProtocolCollection
        Inherits IBaseCollectionClass

        Sub Add(ByVal obj As IProtocol)
        Sub Remove(obj As IProtocol)
        Function Contains(obj As IProtocol) As Boolean
        Function IndexOf(obj As IProtocol) As Integer
        ''' <summary>
        ''' Takes a single IProtocol. Which entry it affects is left to the implementation.
        ''' </summary>
        Sub Copy(obj As IProtocol)

        ''' <summary>
        ''' Item returns the concrete DALDATORProtocolClass while Add accepts any IProtocol. An
        ''' implementation must therefore yield that class for every stored entry.
        ''' </summary>
        Default ReadOnly Property Item(ByVal index As Integer) As Obsolete.Classes.DALDATORProtocolClass
        ''' <summary>
        ''' Exposes the current entry separately from indexed access through Item.
        ''' </summary>
        ReadOnly Property CurProtocol() As IProtocol


    End Interface
#End If

#End Region

#Region "- Terminal -"

#If False Then ' ITerminalEvent is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/ITerminal.SendAndPorts.vb
    ''' <summary>
    ''' The terminal's events: everything from the port collection and from the port itself, plus
    ''' send begin and send end.
    ''' </summary>
    Public Interface ITerminalEvent
        Inherits IPORTCollectionEvent
        Inherits IPORTEvents


#Region " Events "

#Region " _ESendBegin / OnSendBegin "
        ''' <summary>
        ''' Begin and end carry ProtocolEventArgs, not PORTEventArgs, so listeners get protocol data
        ''' instead of port data.
        ''' </summary>
        Event _ESendBegin(ByVal sender As Object, ByVal e As ProtocolEventArgs)
        Sub OnSendBegin(ByVal e As ProtocolEventArgs)
        Delegate Sub OnSendBeginDelegate(ByVal e As ProtocolEventArgs)


#End Region

#Region " _ESendEnd / OnSendEnd "
        Event _ESendEnd(ByVal sender As Object, ByVal e As ProtocolEventArgs)
        Sub OnSendEnd(ByVal e As ProtocolEventArgs)
        Delegate Sub OnSendEndDelegate(ByVal e As ProtocolEventArgs)


#End Region

#End Region

    End Interface
#End If


#Region " _ITerminal "


#If False Then ' ITerminal is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/ITerminal.SendAndPorts.vb
    ''' <summary>
    ''' The terminal contract: sending, cancelling and port selection in one object, with access to
    ''' the last protocol and to the protocol and port collections.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ITerminal
        Inherits IBaseClassEx
        Inherits ITerminalEvent

        Sub SetTerminalImpl(ByVal value As ITerminal)
        ReadOnly Property TerminalImpl As ITerminal

        ReadOnly Property IsDisposed() As Boolean

        ''' <summary>
        ''' To Port
        ''' </summary>
        Function DoSend(ByVal vProtocol As String) As String

        ''' <summary>
        ''' The single-protocol Send overloads return a DALDATORProtocolClass, DoSend returns a
        ''' String, and the collection overload returns nothing.
        ''' </summary>
        Overloads Function Send(ByVal vProtocol As String) As Classes.DALDATORProtocolClass
        ''' <summary>
        ''' Sending an IProtocol returns a DALDATORProtocolClass, the same type as the String
        ''' overload.
        ''' </summary>
        Overloads Function Send(ByVal vProtocol As IProtocol) As Classes.DALDATORProtocolClass
        ''' <summary>
        ''' Declared as a Sub, so sending a whole collection gives the caller no protocol back.
        ''' </summary>
        Overloads Sub Send(ByVal vProtocolCollection As IProtocolCollection)
        Sub Cancel()
        ''' <summary>
        ''' Lets a caller test for a send in progress before starting another or calling Cancel.
        ''' </summary>
        ReadOnly Property IsSending() As Boolean
        ReadOnly Property LastSendProtocol() As Classes.DALDATORProtocolClass


        ReadOnly Property Answer() As String
        ReadOnly Property AnswerRecievedArray() As String()

        ReadOnly Property ProtocolCollection As IProtocolCollection
        ReadOnly Property Protocols As IProtocol()


        ReadOnly Property PORTCollection As IPORTCollection


        ''' <summary>
        ''' Selects a port by PORTtype instead of by name or instance.
        ''' </summary>
        Sub SelectPORTByType(vType As PORTtype)

        Overloads Sub Open()
        ''' <summary>
        ''' The COM overload takes the port name and then the baud rate. A String followed by an
        ''' Integer resolves here, and an Integer followed by a String resolves to the Ethernet
        ''' overload.
        ''' </summary>
        Overloads Sub Open(vPortName As String, vBaudrate As Integer)

        Overloads Sub Open(vPortNumber As Int32, vIP As String)

        Sub CleanUp()

        Sub Close()



        ''' <summary>
        ''' The currently selected port as the general IPORT. PORTCOM and PORTEthernet give typed
        ''' views of it, and IsCOM and IsEthernet tell which view applies.
        ''' </summary>
        ReadOnly Property SelectedPORT() As IPORT

        ReadOnly Property PORTCOM() As IPORTCOM

        ReadOnly Property IsCOM() As Boolean
        ReadOnly Property PORTEthernet() As IPORTEthernet
        ReadOnly Property IsEthernet() As Boolean
        ReadOnly Property IsOpen() As Boolean


        ''' <summary>
        ''' ToCOM and ToEthernet return the typed views as methods, alongside the PORTCOM and
        ''' PORTEthernet properties.
        ''' </summary>
        Function ToCOM() As IPORTCOM
        Function ToEthernet() As IPORTEthernet


        ''' <summary>
        ''' The only writable property of the terminal. It mirrors IPORTProperty.ReadWaittime.
        ''' </summary>
        Property ReadWaittime() As Integer

    End Interface
#End If


#End Region
#Region " _ITerminalControl "

#If False Then ' ITerminalControl is built from 016_DALDATORCore/src/Obsolete/INTERFACEs/ITerminal.SendAndPorts.vb
    ''' <summary>
    ''' Extends ITerminal with a link to a controlling terminal, which is set through
    ''' SetTerminalControl and read through TerminalControl.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ITerminalControl
        Inherits ITerminal

        Sub SetTerminalControl(ByVal vTerminalControl As ITerminalControl)
        ReadOnly Property TerminalControl As ITerminalControl

        ''' <summary>
        ''' Declared again on top of the IsDisposed inherited from ITerminal.
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean

    End Interface
#End If

#End Region


#End Region

End Namespace
