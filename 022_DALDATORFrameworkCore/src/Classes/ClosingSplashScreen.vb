' Splash form that shows the current DALDATORClassInfo.ListOfNames count while closing; UpdateGui
' can be called from any thread and re-invokes itself on the form's UI thread.
Imports DALDATOR.Framework.Core.Helper
Namespace Classes
 
Public Class ClosingSplashScreen
    Dim _sender As Object

    Public Sub New(Sender As Object)
        InitializeComponent() 
        _sender = Sender
    End Sub
    Private _vInvoked As Boolean
    Public Sub UpdateGui()
        If Me.InvokeRequired Then
            ' The flag marks a marshalled call, so DoEvents runs only on direct UI-thread calls;
            ' it is reset afterwards.
            _vInvoked = True
            Me.Invoke(New Threading.ThreadStart(AddressOf UpdateGui))
        Else
            Me.Label1.Text = "Closing (&x1) ...".Replace("&x1", DALDATORClassInfo.ListOfNames.Count)
            If DALDATORClassInfo.ListOfNames.Count > 1 Then
                If Not _vInvoked Then
                    If Basics.GetBaseClass(_sender) IsNot Nothing AndAlso Basics.GetBaseClass(_sender).ClassParent IsNot Nothing Then
                        Application.DoEvents()
                    End If
                End If
            End If
            _vInvoked = False
        End If
    End Sub
End Class
End Namespace
