' Shared constants and default values for timing, device communication, display markers and
' temporary storage sit in the Constants module. Text builders sit in Strings, and replaceable
' message texts sit in Messages. The Constants module constructor runs once, before the first use
' of any member, and deletes the temporary-files folder with everything in it. The Strings
' builders copy a fixed template and replace marker words in it step by step. The device-message
' builders put a fixed explanation in front of the protocol/answer summary made by
' ProtocolAnswerStringBuilder.
Imports DALDATOR.Core.Classes.Basics
Imports DALDATOR.Core.Obsolete.INTERFACEs
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes.ByteEx
Imports DALDATOR.Core.Classes.IntegerEx
Imports DALDATOR.Core.Classes.PointEx
Imports DALDATOR.Core.Classes.RectangleEx
Imports DALDATOR.Core.Classes.RectangleFEx
Imports DALDATOR.Core.Classes.StringEx
Imports DALDATOR.Core.Classes.VersionEx
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Grabbers
Imports System.Reflection

Namespace Helper

    Public Module Constants

#Region "Through Code values "

        ''' <summary>
        ''' Each larger unit is built from the one below: 60000 = 60 × 1000, 3600000 = 60 × 60000,
        ''' 86400000 = 24 × 3600000 and 604800000 = 7 × 86400000, all still within Integer range.
        ''' </summary>
        Public Const MillisecondProSecond As Integer = 1000
        Public Const MillisecondProMinute As Integer = 60000
        Public Const MillisecondProHour As Integer = 3600000
        Public Const MillisecondProDay As Integer = 86400000
        Public Const MillisecondProWeek As Integer = 604800000
        ''' <summary>
        ''' Month counts 28 days (28 × 86400000 = 2419200000) and Year counts 365 days (365 ×
        ''' 86400000 = 31536000000); both exceed Integer.MaxValue of 2147483647, hence Long and the
        ''' L suffix.
        ''' </summary>
        Public Const MillisecondProMonth As Long = 2419200000L
        Public Const MillisecondProYear As Long = 31536000000L

        ''' <summary>
        ''' ReadOnly fields, unlike Const, are set when the module initializes, so they cannot be
        ''' used where a compile-time constant is required; DefaultInterval copies one second in
        ''' milliseconds.
        ''' </summary>
        Public ReadOnly DefaultInterval As Integer = MillisecondProSecond
        Public ReadOnly DefaultTimeOut As Integer = 5000 'ms

#End Region

#Region "Hardware, Device related "

        ''' <summary>
        ''' Both reply texts end with a carriage-return character, so a comparison with received
        ''' text only matches when that terminator is kept.
        ''' </summary>
        Public ReadOnly no As String = "no" & ControlChars.Cr
        Public ReadOnly ok As String = "ok" & ControlChars.Cr

        Public ReadOnly DefaultWaitTime As Integer = 700
        Public ReadOnly DefaultAddress As String = "99"

        Public ReadOnly DefaultBaudRate As Integer = 19200

        ''' <summary>
        ''' The § marker is turned into vbNewLine after concatenation, so each listed cause starts
        ''' on its own line; Strings.NoCommunicationPossibleString builds the same text again.
        ''' </summary>
        Public ReadOnly NoCommunicationPossibleMsg As String = ("No device exists or no communication possible: §-  " _
                                                                  & "COM: -Wrong number or §-  Wrong baud rate or §-  " _
                                                                  & "Incorrectly address or §-  No voltage or §-  Wrong cable").Replace("§", vbNewLine)

        ''' <summary>
        ''' Default Range = 0 .. 255
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly DefaultBrightnessRange As New Range(0, 255)


        ''' <summary>
        ''' These are not ReadOnly, so any code may replace these shared instances, and every reader
        ''' of the module then sees the replacement.
        ''' </summary>
        Public RgbDivision As New RGBDivision
        Public RgbAddition As New RGBAddition

#End Region

#Region "Settings, Viedo related "

        Public ReadOnly DefaultFrameRate As Integer = 25

        Public ReadOnly OutOfRange As Integer = -32768
        Public ReadOnly MeasuredDistanceEmpty As Integer = -1
        ''' <summary>
        ''' Assigning Nothing to a Date gives its default value, midnight of 1 January 0001, equal
        ''' to Date.MinValue.
        ''' </summary>
        Public ReadOnly EmptyDate As Date = Nothing

#End Region

#Region "Date & Time "

        Public Const TvChipReactionTime As Short = 150 'ms

#End Region

#Region "Structures "

        ''' <summary>
        ''' EmptyPoint gets explicit coordinates, while EmptyPoint2, EmptyRectangle and EmptySize
        ''' are never assigned and keep their all-zero default values.
        ''' </summary>
        Public ReadOnly EmptyPoint As New Point(10000, 10000)
        Public ReadOnly EmptyPoint2 As Point
        Public ReadOnly EmptyRectangle As Rectangle
        Public ReadOnly EmptySize As Size

#End Region

#Region "Dialogs "

        ''' <summary>
        ''' Filter für Dialogs als "*.i12" übergeben oder String.format("{0} (*.{1})|*.{1}", "Text", "fileExtension")
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly FilterParse As String = "{0} (*.{1})|*.{1}"
#End Region

#Region "Default Strings "

        Public ReadOnly NoAnswer As String = "N.A."

        ''' <summary>
        ''' Shared, writable flag that starts as False until some code sets it.
        ''' </summary>
        Public SpotBrightnessSortable As Boolean

        ''' <summary>
        ''' Maximum time for a temperature measurement in [ms],(randValue SpotTemperature, " ..°C)
        ''' </summary>
        ''' <remarks></remarks>
        Public MaxMeasurementTimeOut As Integer = 5000 'ms

        Public Const TimerInterval As Integer = 100


        Public ReadOnly Symbol_C As String = "°C"
        Public ReadOnly Symbol_F As String = "°F"

        ''' <summary>
        ''' Unknown is declared further down, which works because a Const is resolved at compile
        ''' time rather than in field order.
        ''' </summary>
        Public ReadOnly MsgUnknown As String = Unknown

#Region "TFactory MessageBoxs"

        ''' <summary>
        ''' The result is two backslash characters, nineteen # characters, " x1 " and nineteen #
        ''' characters again.
        ''' </summary>
        Public ReadOnly MsgProzessBegin As String = "\\" & StrDup(19, "#") _
                                                           & " x1 " _
                                                           & StrDup(19, "#")

        Public ReadOnly MsgProzessEnd As String = "\\" & StrDup(19, "#") _
                                                         & " x1 " _
                                                         & StrDup(19, "#")

#End Region


#End Region

#Region "Path and Strings "


        ''' <summary>
        ''' Contains a Range used for Roi Value calculations or total difference
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly RangeTtolerance As New Range(-10, 10)

        ''' <summary>
        ''' Contains the range in seconds used by validValueTime validation 
        ''' </summary>
        ''' <remarks></remarks>
        Public RangeValidTimeout As Integer = MillisecondProSecond

#End Region

#Region " TempPath "

        ''' <summary>
        ''' Field initializers in the module run in textual order, so TempFilesPart must stay above
        ''' TempFilesDirecotry; if it were moved below, it would still be Nothing when the path is
        ''' concatenated.
        ''' </summary>
        Private ReadOnly TempFilesPart As String = "DALDATOR" & "\" & "TempFiles" & "\"
        ''' <summary>
        ''' The part is appended to the CcDir result for the user's temp folder and ends with a
        ''' backslash, so file names can be appended directly.
        ''' </summary>
        Public ReadOnly TempFilesDirecotry As String = DirectoryEx.CcDir(My.Computer.FileSystem.SpecialDirectories.Temp) + TempFilesPart

        ''' <summary>
        ''' A module Sub New is a shared constructor: it runs once, after the field initializers
        ''' above and before any member of Constants is first used.
        ''' </summary>
        Sub New()
            Try
                If My.Computer.FileSystem.DirectoryExists(TempFilesDirecotry) Then
                    ' DeleteAllContents removes subfolders and files as well; the folder itself is
                    ' deleted and is not recreated here.
                    My.Computer.FileSystem.DeleteDirectory(TempFilesDirecotry, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            Catch ex As Exception
                ' An exception escaping a shared constructor would leave the whole module unusable
                ' through a TypeInitializationException, so errors such as locked files go to
                ' HandleException instead.
                HandleException(Nothing, New ExConsoleException(ex.Message))
            End Try
        End Sub

#End Region

#Region "Validation "

#End Region

        ''' <summary>
        ''' These are Const marker texts; Messages repeats the same texts as writable shared fields.
        ''' </summary>
        Public Const Empty As String = "Empty"
        Public Const OVER As String = "OVER"
        Public Const LOW As String = "LOW"
        Public Const Pause As String = "Pause"
        Public Const UPPER As String = "↑"
        Public Const UNDER As String = "↓"
        Public Const Err1 As String = "Err1"
        Public Const Err2 As String = "Err2"
        Public Const PILT As String = "PILT"
        Public Const ErrRng As String = "Err Range"

        Public Const WAIT As String = "WAIT..."
        Public Const FF As String = "FF"
        Public Const RT As String = "RT"
        Public Const GT As String = "GT"

        Public Const Tint As String = "Internal temperature"
        Public Const SignalIntensity As String = "Intensity of signal"
        Public Const ReflectoMeter As String = "Reflectometer"
        Public Const PI6000_Wanted As String = "W"
        Public Const PI6000_Result As String = "R"
        Public Const PI6000_Y As String = "Y"
        Public Const Unknown As String = "Unknown"



    End Module

    ''' <summary>
    ''' Represents the <see cref="String"/> in a propper format for all Framework Classes as property and .ToString() functions
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter)), DebuggerDisplay("{ToString}")>
    Public Class Strings

#Region "Class String Members "

        ''' <summary>
        ''' This is the template for ProtocolAnswerStringBuilder, which finds the words Protocol and
        ''' Answer and the markers x1 and x2 by exact text, so editing this string means changing
        ''' those Replace calls too.
        ''' </summary>
        Public Shared ReadOnly ProtocolAnswerString As String = "- Protocol (x1). - Answer (x2)."
        ''' <summary>
        ''' Items used to create the PyromOffline-String
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly PyromOfflineString As String = "Parameter cannot be changed remotely (offline mode) or lies out of " &
                                                                "the allowed range."

        Public Shared ReadOnly NoCommunicationPossibleString As String = ("No device exists or no communication possible: §-  " _
                                                                       & "COM: -Wrong number or §-  Wrong baud rate or §-  " _
                                                                       & "Incorrectly address or §-  No voltage or §-  Wrong cable").Replace("§", vbNewLine)

        Public Shared ReadOnly NullParamString As String = "'Parameter' not set or not initialized"

        ''' <summary>
        ''' When AddRemoveHandler Constructs a Handling Method for an Object Event 
        ''' </summary>
        ''' <remarks></remarks>
        Friend Shared DebugHandlingMethodString As String = "%AddRemoveHandler %ObjName.%ObjEvent, AddressOf %MethodOwner.%Method"

        Friend Shared BelriLorTechnologiesGmbHString As String = "BelriLor Technologies GmbH"

#End Region


#Region "GENERAL-Function "

        ''' <summary>
        ''' Checks the protocol object with CheckIfNullOrEmpty, then passes its Protocol and Answer
        ''' texts to the string overload.
        ''' </summary>
        Public Shared Function ProtocolAnswerStringBuilder(ByVal vProtocol As IProtocol) As String
            CheckIfNullOrEmpty(vProtocol)
            Return ProtocolAnswerStringBuilder(vProtocol.Protocol, vProtocol.Answer)
        End Function

        ''' <summary>
        ''' Builds a two-line summary of a sent protocol and its answer. For example, protocol "em"
        ''' and answer "12" give "- Protocol=em (Length 2)." and, on the next line, "- Answer=12
        ''' (Length 2).".
        ''' </summary>
        Public Shared Function ProtocolAnswerStringBuilder(ByVal vProtocol As String, ByVal vAnswer As String) As String

            Dim temp As String = vProtocol

            ProtocolAnswerStringBuilder = ProtocolAnswerString

            ' With no protocol the answer is ignored: the protocol part becomes the null-parameter
            ' text and the answer part is cut, leaving "- 'sProtocol' not set or not
            ' initialized.".
            If String.IsNullOrEmpty(vProtocol) Then

                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("Protocol (x1)", NullParamStringBuilder("sProtocol"))
                ' Replace with Nothing as the new value removes the matched text, including its
                ' leading space.
                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace(" - Answer (x2).", Nothing)

            Else

                ' Placeholders go into the template first, and the caller's texts enter only as
                ' String.Format arguments, so braces inside the protocol or answer are printed
                ' literally rather than parsed.
                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("Protocol", "Protocol={0}")
                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("x1", "Length {1}")

                If String.IsNullOrEmpty(vAnswer) Then
                    ' For an empty answer no {2} or {3} placeholder is created, so those Format
                    ' arguments go unused; Len is used below because it returns 0 for Nothing,
                    ' where .Length would throw.
                    ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("Answer (x2)", "Answer= (Length 0)")
                Else
                    ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("Answer", "Answer={2}")
                    ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace("x2", "Length {3}")
                End If

                ProtocolAnswerStringBuilder = String.Format(ProtocolAnswerStringBuilder, vProtocol, vProtocol.Length, vAnswer, Len(vAnswer))

                ' Carriage returns are replaced only after formatting, so they count in the
                ' lengths and print as ■; protocol "em" plus a carriage return shows as em■ with
                ' Length 3.
                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace(ControlChars.Cr, "■")
                ' Each ". -" becomes a period, a line break and a dash, which puts the protocol
                ' and answer parts on separate lines.
                ProtocolAnswerStringBuilder = ProtocolAnswerStringBuilder.Replace(". -", ". -".Replace(" ", vbNewLine))

            End If

            Return ProtocolAnswerStringBuilder

        End Function


#End Region

#Region "Device-Functions - Pyrom "

        ''' <summary>
        ''' Puts the fixed offline explanation and a blank line in front of the protocol/answer
        ''' summary.
        ''' </summary>
        Public Shared Function PyromOfflineStringBuilder(ByVal vProtocol As IProtocol) As String
            CheckIfNullOrEmpty(vProtocol)
            Return PyromOfflineString & vbNewLine & vbNewLine _
                                & ProtocolAnswerStringBuilder(vProtocol)
        End Function

        Public Shared Function NoCommunicationPossibleStringBuilder(ByVal vProtocol As IProtocol) As String
            CheckIfNullOrEmpty(vProtocol)
            Return NoCommunicationPossibleString & vbNewLine & vbNewLine _
                                                & ProtocolAnswerStringBuilder(vProtocol)
        End Function

        ''' <summary>
        ''' Unlike the IProtocol overload, this one makes no null check; an empty protocol is
        ''' handled inside ProtocolAnswerStringBuilder.
        ''' </summary>
        Public Shared Function NoCommunicationPossibleStringBuilder(ByVal vProtocol As String, ByVal vAnswer As String) As String
            Return NoCommunicationPossibleString & vbNewLine & vbNewLine _
                                & ProtocolAnswerStringBuilder(vProtocol, vAnswer)
        End Function


#End Region

#Region "Debug Info - Building Strings "

        ''' <summary>
        ''' Swaps the word Parameter for the given name, so "vValue" gives "'vValue' not set or not
        ''' initialized"; an empty or Nothing name returns the template unchanged.
        ''' </summary>
        Public Shared Function NullParamStringBuilder(ByVal vParamName As String) As String
            If String.IsNullOrEmpty(vParamName) Then
                Return NullParamString
            Else
                Return NullParamString.Replace("Parameter", vParamName)
            End If
        End Function

        Public Shared Function DebugHandlingMethodStringBuilder(ByVal vAddRemoveHandler As String,
                                                                ByVal vObjName As String, ByVal vObjEvent As String,
                                                                ByVal vMethodOwner As String, ByVal vMethod As String) As String
            ' Each marker is replaced by its argument, and a Nothing argument removes the marker.
            DebugHandlingMethodStringBuilder = DebugHandlingMethodString

            DebugHandlingMethodStringBuilder = DebugHandlingMethodStringBuilder.Replace("%AddRemoveHandler", vAddRemoveHandler)
            DebugHandlingMethodStringBuilder = DebugHandlingMethodStringBuilder.Replace("%ObjName", vObjName)
            DebugHandlingMethodStringBuilder = DebugHandlingMethodStringBuilder.Replace("%ObjEvent", vObjEvent)
            ' %MethodOwner must be replaced before %Method because %Method is its prefix; swapping
            ' these lines would turn %MethodOwner into the method name followed by Owner.
            DebugHandlingMethodStringBuilder = DebugHandlingMethodStringBuilder.Replace("%MethodOwner", vMethodOwner)
            DebugHandlingMethodStringBuilder = DebugHandlingMethodStringBuilder.Replace("%Method", vMethod)

        End Function

        ''' <summary>
        ''' Erweitert inhalt von <see cref="BelriLorTechnologiesGmbHStringBuilder"/> um <paramref name="vControlName"/>
        ''' </summary>
        ''' <param name="vControlName">Inhalt von <paramref name="vControlName"/></param>
        ''' <returns>Formatierten String des BelriLorTechnologiesGmbHStringBuilder</returns>
        ''' <remarks></remarks>
        Public Shared Function BelriLorTechnologiesGmbHStringBuilder(ByVal vControlName As String) As String

            ' Joins the fixed name text and the control name with three spaces.
            Return String.Format("{0}   {1}", BelriLorTechnologiesGmbHString, vControlName)

        End Function


#End Region

    End Class

#Region "Message Handling "

    ''' <summary>
    ''' These are shared fields rather than constants, so the texts can be reassigned at runtime and
    ''' every later reader gets the new value.
    ''' </summary>
    Public Class Messages

        Public Shared Reason As String = "Reason"

        Public Shared FileEmpty As String = "File is Empty"
        Public Shared BadFormat As String = "Bad Format"
        Public Shared BadExtention As String = "Bad Extention"

        Public Shared Canceled As String = "Canceled"
        Public Shared GrabberNotFound As String = "No Grabber found"

        Public Shared AccessDenied As String = "Access Denied"
        Public Shared DiscoverAbort As String = "Discover aborted"

        Public Shared Untitled As String = "Untitled"
        Public Shared SaveChanges As String = "Save changes"

        Public Shared RoiNotSelected As String = "No Roi selected"

        Public Shared ThermoRecord As String = "Thermo record"
        Public Shared ThermoDemo As String = "Thermo demo"

        Public Shared ThermoProtected As String = "Thermo record"

        ''' <summary>
        ''' Takes the message of a newly created OutOfMemoryException, so the text is the
        ''' framework's default message for the current culture.
        ''' </summary>
        Public Shared OutOfMemory As String = New System.OutOfMemoryException().Message

        Public Shared WAIT As String = "WAIT..."
        Public Shared FF As String = "FF"
        Public Shared RT As String = "RT"
        Public Shared GT As String = "GT"

        Public Shared Tint As String = "Internal temperature"
        Public Shared SignalIntensity As String = "Intensity of signal"
        Public Shared ReflectoMeter As String = "Reflectometer"
        Public Shared PI6000_Wanted As String = "W"
        Public Shared PI6000_Result As String = "R"
        Public Shared PI6000_Y As String = "Y"
        Public Shared Unknown As String = "Unknown"
        Public Shared Empty As String = "Empty"
        Public Shared OVER As String = "OVER"
        Public Shared LOW As String = "LOW"

        Public Shared UPPER As String = "↑"
        Public Shared UNDER As String = "↓"

        Public Shared Err1 As String = "Err1"
        Public Shared Err2 As String = "Err2"
        Public Shared PILT As String = "PILT"

        Public Shared ErrRng As String = "Err Range"


    End Class


#End Region

End Namespace
