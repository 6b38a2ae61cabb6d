Namespace Classes
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class ClosingSplashScreen

    Private _sender As Object
    Private _vInvoked As Boolean

    Public Sub New(ByVal sender As Object)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _sender = sender
    End Sub

    Public Sub UpdateGui()
        If Me.InvokeRequired Then
            ' Marks the marshalled pass so that it skips Application.DoEvents; the flag is reset
            ' at the end of every pass on the form's thread.
            _vInvoked = True
            Invoke(New System.Threading.ThreadStart(AddressOf UpdateGui))
        Else
            ' With three names this reads "Closing (3) ...".
            Label1.Text = "Closing (&x1) ...".Replace("&x1", DALDATORClassInfo.ListOfNames.Count)
            If DALDATORClassInfo.ListOfNames.Count > 1 Then
                If _vInvoked = False Then
                    If DALDATOR.Core.Classes.Basics.GetBaseClass(_sender) IsNot Nothing Then
                        If DALDATOR.Core.Classes.Basics.GetBaseClass(_sender).ClassParent IsNot Nothing Then
                            Application.DoEvents()
                        End If
                    End If
                End If
            End If
            _vInvoked = False
        End If
    End Sub

End Class
End Namespace
