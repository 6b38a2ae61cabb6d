' USB version of the split window. Node text is the device's ToString, and the selection key joins
' VID, PID and SNo.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Friend Class DeviceManagerSplittedWindow__USBs

#Region "New"

        Public Sub New()
            ' Dieser Aufruf ist für den Windows.Forms-Formular-Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie jegliche Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        End Sub

#End Region

#Region "functions"
        Protected Overrides Function GetItemComparingString(ByVal selectedItem As IT) As String
            If selectedItem Is Nothing Then Return Nothing

            Dim T As IUSB = CType(selectedItem, IUSB)
            ' The three values are concatenated with no separator. For example, VID 1234, PID 5678
            ' and SNo A1 give the key 12345678A1.
            Return String.Format("{0}{1}{2}", T.VID, T.PID, T.SNo)
        End Function
        Protected Overrides Function GetItemText(ByVal item As IT) As String
            If item Is Nothing Then Return Nothing

            ' An item that does not implement IUSB makes CType throw InvalidCastException.
            Dim T As IUSB = CType(item, IUSB)
            Return T.ToString
        End Function
#End Region

    End Class
End Namespace
