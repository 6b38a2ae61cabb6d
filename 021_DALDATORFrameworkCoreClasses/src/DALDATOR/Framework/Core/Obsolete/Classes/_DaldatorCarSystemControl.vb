' Ties the control to the older car-system class: CreateCarSystem supplies a _CarSystemClass, and
' each Paint copies that object's off-screen bitmap onto the control. Changing the background
' through BackColor or AutoSize clears the current drawing surface with ClipBackColor.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Obsolete.Classes

    <System.Drawing.ToolboxBitmap(GetType(PictureBox))>
    Public Class _DaldatorCarSystemControl
        Inherits DaldatorCarSystemControl

#Region "CONSTRUCTOR"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "PROPERTIES"
        ''' <summary>
        ''' Creates essential objects like the CarSystemInstance and initializes .....
        ''' </summary>
        Public Overrides Function CreateCarSystem() As ICarSystem
            Return New _CarSystemClass
        End Function

        Private Sub DaldatorCarSystemImageControl_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            ' DirectCast throws InvalidCastException unless CarSystemImpl holds a _CarSystemClass;
            ' the bitmap is read straight from its Friend field.
            Dim bmp = DirectCast(CarSystemImpl, _CarSystemClass)._BitmapToDraw

            ' Nothing is drawn when the bitmap is missing, for instance after a clip rectangle
            ' under one pixel wide or high. Otherwise it is drawn at its native size, so a 100x50
            ' clip gives a 101x51 image.
            If Not BitmapEx.IsEmptyOrNull(bmp) Then
                e.Graphics.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
            End If
        End Sub

        Public Overrides Sub SetAutoSize(value As Boolean)
            SetState_g_BackColor()    'Depend of autosize (imgColtrol)
            MyBase.SetAutoSize(value)
        End Sub
        ''' <summary>
        ''' The effective BackColor is clear in CarSystem
        ''' If backColor is changed here ....
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
                SetState_g_BackColor()
            End Set
        End Property

        ''' <summary>
        ''' SPECIFIC IMAGECONTROL
        ''' </summary>
        Friend Sub SetState_g_BackColor()
            ' Nothing happens while g returns Nothing.
            Dim gr As Graphics = g
            If gr IsNot Nothing Then gr.Clear(ClipBackColor)
        End Sub
#End Region

#Region "CONSTRUCTOR"

#End Region

#Region "PROPERTIES"

#End Region

#Region "METHODS"

#End Region

#Region "HELPERS"

#End Region

#Region "HANDLES"

#End Region

    End Class

End Namespace
