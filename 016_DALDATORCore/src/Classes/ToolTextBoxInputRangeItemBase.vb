Imports DALDATOR.Core.Classes

Namespace Classes
''' <summary>
''' A box in a min/max pair. Accepting either box goes through HandleRangeAccept, so both boxes are
''' committed in an order their ranges allow.
''' </summary>
Public MustInherit Class ToolTextBoxInputRangeItemBase
    Inherits ToolTextBoxInputBase

#Region "PROPERTIES"
    ''' <summary>
    ''' Shared by all instances. While it is True, Accept on any range item goes straight to the
    ''' base, so HandleRangeAccept is not re-entered.
    ''' </summary>
    Friend Shared _ForceRangeAccept As Boolean
#End Region 'PROPERTIES

#Region "PROTECTED.MUST-OVERRIDE"
    Protected MustOverride Overrides Function Get_Range_FromControl() As Core.Structures.RangeF
    Protected MustOverride Overrides Function Get_value_FromControl() As Double
    Protected MustOverride Overrides Sub Set_value_ToControl(ByVal value As Double)
    Protected MustOverride Function Get_Max() As ToolTextBoxInputRangeItemBase
    Protected MustOverride Function Get_Min() As ToolTextBoxInputRangeItemBase
#End Region 'PROTECTED.MUST-OVERRIDE


#Region "CONSTRUCTOR"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region 'CONSTRUCTOR

#Region "FUNCTIONEs"

    Public Overrides Function Accept() As Boolean
        If ToolTextBoxInputRangeItemBase._ForceRangeAccept Then Return MyBase.Accept
        Return ToolTextBoxInputRangeItemBase.HandleRangeAccept(Me.Get_Min(), Me.Get_Max())
    End Function
    ''' <summary>
    ''' As the base Accept, True only when a pending edit is taken; a min above the max cancels both.
    ''' </summary>
    Friend Shared Function HandleRangeAccept(ByVal vMin As ToolTextBoxInputRangeItemBase, ByVal vMax As ToolTextBoxInputRangeItemBase) As Boolean
        ToolTextBoxInputRangeItemBase._ForceRangeAccept = True
        Try
            ' A pending min above the pending max cancels both edits.
            If vMin.BackgroundValue > vMax.BackgroundValue Then
                vMin.Cancel()
                vMax.Cancel()
                Return False
            End If

            If vMin.AcceptRequired = False AndAlso vMax.AcceptRequired = False Then Return False

            'only one is changed

            If vMin.AcceptRequired = False Then
                ' Only max changed: it is accepted, then min's range is refreshed, because that
                ' range depends on max.
                vMax.Accept()
                vMin.SetState_Range()
                Return True
            End If

            If vMax.AcceptRequired = False Then
                vMin.Accept()
                vMax.SetState_Range()
                Return True
            End If

            'both are changed

            'MAX is between MIN.RANGE
            If vMin.BackgroundValue < vMax.Range.Min Then
                ' The new min lies below max's current lower limit, so min is committed first and
                ' max's range is refreshed before max is accepted.
                vMin.Accept() 'refresh min  with new x.max
                vMax.SetState_Range() 'set x.min minor equally x.max
                vMax.Accept() 'accept  x.max with uncheck-able x.min
                vMin.SetState_Range() 'set x.max greater equally x.min
                Return True
            End If

            'MIN is between MAX.RANGE
            If vMax.BackgroundValue > vMin.Range.Max Then
                ' This is the mirror case: max goes first, so min's refreshed range admits the new
                ' min.
                vMax.Accept() 'refresh max  with new x.min
                vMin.SetState_Range() 'set x.max greater equally x.min
                vMin.Accept() 'accept  x.min with uncheck-able x.max
                vMax.SetState_Range() 'set x.min minor equally x.max
                Return True
            End If
            'none is 
            vMin.Accept()
            vMax.Accept()
            vMin.SetState_Range()
            vMax.SetState_Range()
            Return True
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even when an Accept throws, so later Accept calls use the pair logic again.
            ToolTextBoxInputRangeItemBase._ForceRangeAccept = False
        End Try

    End Function
#End Region 'FUNCTIONEs

End Class 'ToolTextBoxInputRangeItemBase

End Namespace 'DALDATOR.Core.Classes
