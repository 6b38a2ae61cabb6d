' Driver-package version of the split window. Each item is cast to IDriverPackage, and its
' ToString serves as both the node text and the key for restoring the selection.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Friend Class DeviceManagerSplittedWindow__DRVs

#Region "New"

        Public Sub New()
            ' Dieser Aufruf ist für den Windows.Forms-Formular-Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie jegliche Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        End Sub

#End Region

#Region "functions"
        ''' <summary>
        ''' If several packages share the same ToString, the rebuild loop assigns SelectedNode at
        ''' each match, so the last one ends up selected.
        ''' </summary>
        Protected Overrides Function GetItemComparingString(ByVal selectedItem As IT) As String
            If selectedItem Is Nothing Then Return Nothing
            Dim T As IDriverPackage = CType(selectedItem, IDriverPackage)
            Return String.Format("{0}", T.ToString)
        End Function
        Protected Overrides Function GetItemText(ByVal item As IT) As String
            If item Is Nothing Then Return Nothing

            ' An item that does not implement IDriverPackage makes CType throw
            ' InvalidCastException.
            Dim T As IDriverPackage = CType(item, IDriverPackage)
            Return T.ToString
        End Function
#End Region

    End Class
End Namespace
