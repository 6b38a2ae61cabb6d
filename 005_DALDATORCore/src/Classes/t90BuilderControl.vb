' Offers a drop-down list of t90 constants in milliseconds and smooths samples with a t90Builder
' using the selected constant. Changing the selection resets the builder's state.
Imports System.Windows.Forms
Imports DALDATOR.Core.Structures

Namespace Classes
Public Class t90BuilderControl
    Inherits ComboBox

    Private _t90Builder As New t90Builder
    Private _selectedItem As t90Item

    Sub New()
        Items.Add(New t90Item(0, "min."))
        Items.Add(New t90Item(1000, "1 s"))
        Items.Add(New t90Item(5000, "5 s"))
        Items.Add(New t90Item(10000, "10 s"))
        Items.Add(New t90Item(60000, "1 min"))
        Items.Add(New t90Item(600000, "10 min"))
        Items.Add(New t90Item(1800000, "30 min"))
        Items.Add(New t90Item(3600000, "1 h"))

        ' Setting the index raises OnSelectedIndexChanged, so _selectedItem is filled before
        ' GetAvg can run.
        Me.SelectedIndex = 0
        DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        _t90Builder.Reset()
        _selectedItem = Me.SelectedItem
    End Sub

    ''' <summary>
    ''' With T = 1000 and fps = 25, the weight is 4*1000 / (10*40) = 10. With T = 0, the sample is
    ''' returned unchanged.
    ''' </summary>
    Public Function GetAvg(ByVal sample As Double, ByVal fps As Int32) As Double
        Return _t90Builder.GetAvg(sample, _selectedItem.T, fps)
    End Function

    Public Sub Reset()
        _t90Builder.Reset()
    End Sub
End Class
End Namespace
