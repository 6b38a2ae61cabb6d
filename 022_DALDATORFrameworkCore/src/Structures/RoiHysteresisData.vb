' Stores a hysteresis setting as a value: a state flag, a RoiComparator and an integer hysteresis,
' all fixed by the constructor and exposed through read-only properties. An extra flag set by the
' constructor lets IsEmpty tell a constructed instance from a default one. ToString, used for the
' debugger display, renders either "<Empty>" or the state and hysteresis.
Namespace Structures
''' <summary>
''' Only the constructor sets _vFilled, so a default instance reports IsEmpty as True.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Structure RoiHysteresisData

    Public Sub New(ByVal vDoState As Boolean, ByVal vComparator As DALDATOR.Framework.Core.Enums.RoiComparator, ByVal vHysteresis As Integer)
        _vDoState = vDoState
        _vHysteresis = vHysteresis
        _vComparator = vComparator
        ' This flag is set even when every argument is a default value. So New
        ' RoiHysteresisData(False, comparator, 0) still reports IsEmpty as False, while a default
        ' instance reports True.
        _vFilled = True
    End Sub

#Region " Members "

    Private _vDoState As Boolean
    Private _vHysteresis As Integer
    Private _vFilled As Boolean
    Private _vComparator As DALDATOR.Framework.Core.Enums.RoiComparator

#End Region

#Region " Properties "

    Public ReadOnly Property DoState() As Boolean
        Get
            Return _vDoState
        End Get
    End Property
    Public ReadOnly Property Comparator() As DALDATOR.Framework.Core.Enums.RoiComparator
        Get
            Return _vComparator
        End Get
    End Property
    Public ReadOnly Property Hysteresis() As Integer
        Get
            Return _vHysteresis
        End Get
    End Property
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Not _vFilled
        End Get
    End Property


    Public Overrides Function ToString() As String
        If IsEmpty Then
            Return "<Empty>"
        Else
            ' Comparator is not included in the text.
            Return String.Format("DoState({0}); Hyst={1}", DoState, Hysteresis)
        End If
    End Function

#End Region


End Structure
End Namespace
