' A user control that shows a language's image and name. MouseDown on the inner label or picture
' box is raised as a Click on the control itself, so a container's Click handler, such as the
' select dialog's, fires wherever the user presses. Text and Image pass through to the inner
' controls, and Langauge returns the language last set.
Namespace Classes
Public Class LanguageLabel
    Inherits UserControl

#Region "Declarations"

    Friend WithEvents _Language As INTERFACEs.ILanguage

#End Region 'Private Deklarations

#Region "New"

    Public Sub New()
        Me.InitializeComponent()
        Me.createInstance()
    End Sub

    Public Sub New(ByVal lng As INTERFACEs.ILanguage)
        Me.InitializeComponent()
        Me.createInstance()
        Me.SetLanguage(lng)
    End Sub

    Private Sub createInstance()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        ' The type name and a placeholder image are shown until SetLanguage supplies real values.
        Me.Text = Me.GetType.Name
        Me.Image = My.Resources.NewFile_16
        ' MouseDown is used instead of Click, so the control's Click fires as soon as the button
        ' is pressed.
        AddHandler Me._Label.MouseDown, AddressOf Me.Control_MouseDown
        AddHandler Me._PictureBox.MouseDown, AddressOf Me.Control_MouseDown
    End Sub

#End Region 'New

#Region "Lng"

    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnClick(e)
    End Sub

    Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage)
        ' Setting the same non-null language again does nothing; passing Nothing always clears
        ' both text and image.
        If value IsNot Nothing AndAlso Me._Language Is value Then Exit Sub
        Me._Language = value
        If value Is Nothing Then
            Me.Text = String.Empty
            Me.Image = Nothing
        Else
            Me.Text = value.Name
            Me.Image = value.Image
        End If
    End Sub

    Public Property Image() As Bitmap
        Get
            Return CType(Me._PictureBox.Image, Bitmap)
        End Get
        Set(ByVal value As Bitmap)
            Me._PictureBox.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides Control.Text, so code that holds this control through a Control reference
    ''' reads and writes the base Text, not the label.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return Me._Label.Text
        End Get
        Set(ByVal value As String)
            Me._Label.Text = value
        End Set
    End Property

#End Region 'Lng

#Region "Properties"

    Public ReadOnly Property Langauge() As INTERFACEs.ILanguage
        Get
            Return Me._Language
        End Get
    End Property

#End Region 'Properties

End Class
End Namespace
