' A composite control that shows a language's name in a child label and its image in a child
' picture box. Shadowed Text and Image properties read and write those children directly. Mouse
' presses on either child are raised as the control's own Click. Until a language is set, it shows
' its type name and a new-file icon.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Partial Public Class LanguageLabel

#Region "Component"
    Friend WithEvents _Language As INTERFACEs.ILanguage
#End Region

#Region "Base Method"

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Call Me.createInstance()
    End Sub

    Public Sub New(ByVal lng As INTERFACEs.ILanguage)
        MyBase.New()
        Me.InitializeComponent()
        Call Me.createInstance()
        Call Me.SetLanguage(lng)
    End Sub

    Private Sub createInstance()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        ' These are placeholder text and icon, kept until SetLanguage supplies a language.
        Me.Text = Me.GetType.Name
        Me.Image = My.Resources.NewFile_16

        ' The children would otherwise take the press themselves. Forwarding MouseDown raises
        ' Click as soon as the button goes down, not when it is released.
        AddHandler Me._Label.MouseDown, AddressOf Control_MouseDown
        AddHandler Me._PictureBox.MouseDown, AddressOf Control_MouseDown

    End Sub

#End Region

#Region "Internal Method"

    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Me.OnClick(e)
    End Sub

#End Region

#Region "Set/Get Method"

    Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage)
        ' The same non-null instance is a no-op. Nothing clears both the text and the flag.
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

#Region "Get"

    ''' <summary>
    ''' Shadows means that calls made through a base-type reference do not reach the picture box.
    ''' </summary>
    Public Shadows Property Image() As Bitmap
        Get
            Return Me._PictureBox.Image
        End Get
        Set(ByVal value As Bitmap)
            Me._PictureBox.Image = value
        End Set
    End Property

    ''' <summary>
    ''' As with Image, code holding a base-type reference reads and writes the base Text, not the
    ''' label.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return Me._Label.Text
        End Get
        Set(ByVal value As String)
            Me._Label.Text = value
        End Set
    End Property

    Public ReadOnly Property Langauge() As INTERFACEs.ILanguage
        Get
            Return Me._Language
        End Get
    End Property

#End Region

#End Region

End Class
End Namespace
