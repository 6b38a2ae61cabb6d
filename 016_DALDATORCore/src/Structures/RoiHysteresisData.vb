' Holds a region's hysteresis settings as an immutable value: a DoState flag, a comparator and an
' integer hysteresis amount, all set only by the constructor and read through properties. A
' private filled flag separates constructed values from the default structure value, which IsEmpty
' and ToString report as empty. The attributes let property grids expand the value and make the
' debugger show its ToString text.
Imports System.ComponentModel

Namespace Structures
<Diagnostics.DebuggerNonUserCode(),  _
  TypeConverter(GetType(ExpandableObjectConverter)), _
  Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure RoiHysteresisData

    Private _vDoState As Boolean
    Private _vHysteresis As Integer
    ''' <summary>
    ''' This is False only in the default value, because the constructor always sets it; IsEmpty
    ''' negates it so that the default reads as empty.
    ''' </summary>
    Private _vFilled As Boolean
    Private _vComparator As DALDATOR.Core.Enums.RoiComparator

    ''' <summary>
    ''' Any constructed instance counts as filled, even with default arguments. Only the default
    ''' structure value is empty.
    ''' </summary>
    Public Sub New(vDoState As Boolean, vComparator As DALDATOR.Core.Enums.RoiComparator, vHysteresis As Integer)
        _vDoState = vDoState
        _vHysteresis = vHysteresis
        _vComparator = vComparator
        _vFilled = True
    End Sub

    Public ReadOnly Property DoState As Boolean
        Get
            Return _vDoState
        End Get
    End Property

    Public ReadOnly Property Comparator As DALDATOR.Core.Enums.RoiComparator
        Get
            Return _vComparator
        End Get
    End Property

    Public ReadOnly Property Hysteresis As Integer
        Get
            Return _vHysteresis
        End Get
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Not _vFilled
        End Get
    End Property

    ''' <summary>
    ''' Comparator is not shown in this text.
    ''' </summary>
    Public Overrides Function ToString() As String
        If IsEmpty Then
            Return "<Empty>"
        Else
            ' For example, DoState True with Hysteresis 5 gives "DoState(True); Hyst=5".
            Return String.Format("DoState({0}); Hyst={1}", DoState, Hysteresis)
        End If
    End Function
End Structure
End Namespace
