Imports DALDATOR.Framework.Core.Structures

Namespace Classes
'nom choisi pour dire qu'il a 2 controls : Min et Max

Public MustInherit Class ToolTextBoxInputRangeItemBase
    Inherits ToolTextBoxInputBase

    ''' <summary>
    ''' Shared by every range pair. While it is True, Accept goes straight to the base accept, so
    ''' the nested Accept calls in HandleRangeAccept do not re-enter it.
    ''' </summary>
    Friend Shared _ForceRangeAccept As Boolean

    Public Overrides Sub Accept()
        If _ForceRangeAccept Then MyBase.Accept() : Exit Sub '--> pour eviter recursivite logique
        HandleRangeAccept(Me.Get_Min, Me.Get_Max)
    End Sub

    ''' <summary>
    ''' MUST BE THE LAST METHOD TO BE CALLED SO THAT .VALUE HAS CHANGE 
    ''' </summary>
    Friend Shared Sub HandleRangeAccept(vMin As ToolTextBoxInputRangeItemBase, vMax As ToolTextBoxInputRangeItemBase)
        _ForceRangeAccept = True

        Try
            ' A min above the max cancels both edits. Equal values are allowed.
            If vMin.BackgroundValue > vMax.BackgroundValue Then  '---------pas egal pour forcer range... donc -----------------------

                vMin.Cancel()
                vMax.Cancel()

                Exit Sub
            End If

            ' With no edit pending on either box there is nothing to do.
            If (vMin.AcceptRequired = False) AndAlso (vMax.AcceptRequired = False) Then Exit Sub

            '---pas pu mettre -min et max-  car quand changement de valeur puis cancel, la next value est = realvalue, ce qui a comme impact de croire que c'est related et donc d'accepter alors qu'il est censé cancel

            '---un a la fois  -----------
            If vMin.AcceptRequired = False Then
                ' Only max was edited: accept it, then min takes its new range from its control.
                vMax.Accept()
                vMin.SetState_Range()
                Exit Sub
            End If

            If vMax.AcceptRequired = False Then
                vMin.Accept()
                vMax.SetState_Range()
                Exit Sub
            End If

            '---les 2  -----------
            If vMin.BackgroundValue < vMax.Range.Min Then
                ' The new min lies below the floor of max's range. Min is accepted first so max's
                ' range is refreshed before max is accepted.
                vMin.Accept()
                vMax.SetState_Range()
                vMax.Accept()
                vMin.SetState_Range()
                Exit Sub
            ElseIf vMax.BackgroundValue > vMin.Range.Max Then
                ' Mirror case: max goes above the ceiling of min's range, so max is accepted
                ' first.
                vMax.Accept()
                vMin.SetState_Range()
                vMin.Accept()
                vMax.SetState_Range()
                Exit Sub
            Else
                ' Both fit the current ranges, so both are accepted and then both ranges are
                ' refreshed.
                vMin.Accept()
                vMax.Accept()
                vMin.SetState_Range()
                vMax.SetState_Range()
                Exit Sub
            End If

        Catch ex As Exception
            Throw ex

        Finally
            ' Cleared on every exit path, including the early Exit Sub statements and errors.
            _ForceRangeAccept = False
        End Try
    End Sub


    Protected MustOverride Overrides Function Get_Range_FromControl() As RangeF
    Protected MustOverride Overrides Function Get_value_FromControl() As Double
    Protected MustOverride Overrides Sub Set_value_ToControl(value As Double)
    Protected MustOverride Function Get_Max() As ToolTextBoxInputRangeItemBase 'nom choisi pour dire qu'il a 2 controls : Min et Max
    Protected MustOverride Function Get_Min() As ToolTextBoxInputRangeItemBase 'nom choisi pour dire qu'il a 2 controls : Min et Max

End Class

End Namespace
