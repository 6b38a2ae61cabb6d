' Presents a drop-down list of t90 response times whose selection drives one t90Builder. Changing
' the selection resets the builder and stores the chosen item, and GetAvg passes that item's time
' along with the caller's frame rate.
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
Public Class t90BuilderControl
    Inherits ComboBox

    Dim _t90Builder As New t90Builder
    Dim _selectedItem As t90Item

    Public Sub New()
        ' beim User anzeigen
        Me.Items.Add(New t90Item(0, "min."))
        Me.Items.Add(New t90Item(1 * 1000, "1 s"))
        Me.Items.Add(New t90Item(5 * 1000, "5 s"))
        Me.Items.Add(New t90Item(10 * 1000, "10 s"))
        Me.Items.Add(New t90Item(60 * 1000, "1 min"))
        Me.Items.Add(New t90Item(10 * 60 * 1000, "10 min"))
        Me.Items.Add(New t90Item(30 * 60 * 1000, "30 min"))
        Me.Items.Add(New t90Item(60 * 60 * 1000, "1 h"))
        ' Index 0 is "min." with T 0, for which t90Builder returns each sample unchanged.
        ' _selectedItem also defaults to T 0.
        Me.SelectedIndex = 0
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' The builder is reset so the next sample seeds the filter with the new factor.
        _t90Builder.Reset()
        _selectedItem = CType(Me.SelectedItem, t90Item)
    End Sub


    Function GetAvg(ByVal sample As Double, ByVal fps As Integer) As Double
        ' fps is an Integer, so this uses the fps overload. An fps of 0 or less throws
        ' ArgumentException unless T is 0.
        Return _t90Builder.GetAvg(sample, _selectedItem.T, fps)
    End Function

    Public Sub Reset()
        _t90Builder.Reset()
    End Sub


End Class
End Namespace
