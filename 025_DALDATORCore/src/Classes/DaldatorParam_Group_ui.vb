Namespace Classes
  Public Class DaldatorParam_Group_ui

    Public Sub New()
      ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
      InitializeComponent()
      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Hides the control's own Text and routes it to the group box caption.
    ''' </summary>
    Public Overloads Property Text() As String
      Get
        Return GroupBox1.Text
      End Get
      Set(ByVal value As String)
        GroupBox1.Text = value
      End Set
    End Property
  End Class
End Namespace
