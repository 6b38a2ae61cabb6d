' Plain value-type records for the point-stream reader. One kind documents an item and its
' parameters; the other is a file header giving channel and sample counts, the time span, and
' per-channel scaling, units, names, pens, state and flag arrays.
Imports System.Drawing

Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums


Namespace Structures


#Region "DALDATORPointStreamReader-Files"

    Public Structure xmlItem
        Public Name As String
        Public Comment As String
        Public Remarks As String
        ''' <summary>
        ''' The List is a reference, so it is Nothing in a fresh xmlItem, and copies of the
        ''' structure share the same list.
        ''' </summary>
        Public Parameters As List(Of xmlParamInfo)

    End Structure
    Public Structure xmlParamInfo
        Public Name As String
        Public Comment As String
    End Structure

    Public Structure PointStreamReaderHeaderData
        Public OfflineFullFilename As String
        Public ChannelCount As Integer
        Public SampleCount As Integer
        Public StartDate As Date
        Public EndDate As Date
        ''' <summary>
        ''' Einstellung der ClassRuntimeValue-Skalierung
        ''' </summary>
        Public RangeYarray As RangeF()
        ''' <summary>
        ''' Einthaltene ClassRuntimeValue-Einheit
        ''' </summary>
        Public RangeYunitArray As String()
        Public RangeYnameArray As String()

        Public PenArray As Pen()
        Public UniqueArray As UniqueState()
        ''' <summary>
        ''' Jagged: each inner array is sized on its own. Like the other array fields, it is shared
        ''' between copies of the structure.
        ''' </summary>
        Public flagArray As OsiFlagData()()
    End Structure


#End Region
End Namespace
