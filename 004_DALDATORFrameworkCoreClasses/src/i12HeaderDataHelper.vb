' Wraps an i12HeaderData for display, and CategoryAttribute groups its properties into a general
' section and one section per device, "#1" to "#3". The general properties pass the header's
' values through and return their type's default when there is no header. Each device property
' first asks IsNull, which is True without a header or when the device number exceeds DevicesNrs,
' and then shows "<null>". Otherwise the property reads that device's entry from the header and
' returns it as text, with Maximum and Minimum formatted to two decimals. The widening operator
' lets the helper stand wherever an i12HeaderData is expected.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports System.ComponentModel

Public Class i12HeaderDataHelper

    ''' <summary>
    ''' This can be Nothing. IsNull guards the per-device properties. The general properties
    ''' return the default value of their type without a header.
    ''' </summary>
    Friend _i12HeaderData As i12HeaderData

    ''' <summary>
    ''' Nothing is accepted here, since every property checks for it.
    ''' </summary>
    Sub New(i12HeaderData As i12HeaderData)
        _i12HeaderData = i12HeaderData
    End Sub

    ''' <summary>
    ''' The blank category name keeps these header-wide values apart from the per-device sections.
    ''' </summary>
    <CategoryAttribute(" ")>
    Public ReadOnly Property DevicesNrs As Integer
        Get
            ' Return Nothing in an Integer property yields 0. In the same way, Count gives 0, the
            ' dates give Date's default value and the enum properties give their zero value.
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.DevicesNrs
        End Get
    End Property

    <CategoryAttribute(" ")>
    Public ReadOnly Property Count As Long
        Get
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.Count
        End Get
    End Property
    <CategoryAttribute(" ")>
    Public ReadOnly Property StartDate As Date
        Get
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.StartDate
        End Get
    End Property
    <CategoryAttribute(" ")>
    Public ReadOnly Property EndDate As Date
        Get
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.EndDate
        End Get
    End Property
    <CategoryAttribute(" ")>
    Public ReadOnly Property Channel2Flag As i12Channel2Flag
        Get
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.Channel2Flag
        End Get
    End Property

    <CategoryAttribute(" ")>
    Public ReadOnly Property i12Format As FileFormat
        Get
            If _i12HeaderData Is Nothing Then Return Nothing
            Return _i12HeaderData.i12Format
        End Get
    End Property

    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Name As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.Name(1))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_SerialNr As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.SerialNr(1))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Maximum As String
        Get
            ' Formats to two decimals using the current culture's separator, e.g. 1.5 becomes
            ' "1.50" and 12 becomes "12.00".
            Return If(IsNull(1), "<null>", _i12HeaderData.Maximum(1).ToString("0.00"))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Minimum As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.Minimum(1).ToString("0.00"))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Address As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.Address(1))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Unit As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.Unit(1))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_T90 As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.T90(1))
        End Get
    End Property
    <CategoryAttribute("#1")>
    Public ReadOnly Property dvc1_Tcl As String
        Get
            Return If(IsNull(1), "<null>", _i12HeaderData.Tcl(1))
        End Get
    End Property

    ''' <summary>
    ''' Device 2 follows the pattern of device 1, so with DevicesNrs = 1 every property in this
    ''' section shows "&lt;null&gt;".
    ''' </summary>
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Name As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Name(2))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_SerialNr As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.SerialNr(2))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Maximum As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Maximum(2).ToString("0.00"))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Minimum As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Minimum(2).ToString("0.00"))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Address As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Address(2))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Unit As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Unit(2))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_T90 As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.T90(2))
        End Get
    End Property
    <CategoryAttribute("#2")>
    Public ReadOnly Property dvc2_Tcl As String
        Get
            Return If(IsNull(2), "<null>", _i12HeaderData.Tcl(2))
        End Get
    End Property

    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Name As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.Name(3))
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_SerialNr As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.SerialNr(3))
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Maximum As String
        Get
            If IsNull(3) Then Return "<null>"
            ' Unlike devices 1 and 2, device 3 returns Nothing when the stored value is exactly
            ' 10000, rather than "10000.00".
            If _i12HeaderData.Maximum(3) = 10000 Then Return Nothing
            Return _i12HeaderData.Maximum(3).ToString("0.00")
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Minimum As String
        Get
            If IsNull(3) Then Return "<null>"
            ' Applies the same 10000 check as dvc3_Maximum, here to Minimum.
            If _i12HeaderData.Minimum(3) = 10000 Then Return Nothing
            Return _i12HeaderData.Minimum(3).ToString("0.00")
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Address As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.Address(3))
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Unit As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.Unit(3))
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_T90 As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.T90(3))
        End Get
    End Property
    <CategoryAttribute("#3")>
    Public ReadOnly Property dvc3_Tcl As String
        Get
            Return If(IsNull(3), "<null>", _i12HeaderData.Tcl(3))
        End Get
    End Property

    ''' <summary>
    ''' Only the upper bound is compared, e.g. DevicesNrs = 2 makes IsNull(3) True and IsNull(2)
    ''' False.
    ''' </summary>
    Private ReadOnly Property IsNull(dNrs As Integer) As Boolean
        Get
            If _i12HeaderData Is Nothing Then Return True
            If dNrs > _i12HeaderData.DevicesNrs Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Widening makes the conversion implicit, even under Option Strict. It returns the wrapped
    ''' header itself, which can be Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(obj As i12HeaderDataHelper) As i12HeaderData
        Return obj._i12HeaderData
    End Operator

End Class
