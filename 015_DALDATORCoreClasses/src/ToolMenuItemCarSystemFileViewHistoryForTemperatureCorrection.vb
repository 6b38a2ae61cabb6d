' Asks the user for an effective wavelength and then an emissivity, passes both to the explorer's
' selected viewer as temperature-correction data, and then runs the inherited history reload. The
' accepted values are kept in Static locals, so each later run offers the last accepted pair as
' its defaults. Cancelling either prompt ends the run before anything reaches the viewer.
Imports DALDATOR.Core.INTERFACEs

Public Class ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection
    Inherits ToolMenuItemCarSystemFileViewHistory


    Sub New()
        MyBase.New()
    End Sub

    Sub New(fileManager As IFileManager, explorer As IPointStreamViewerExplorer)
        MyBase.New(fileManager, explorer)
    End Sub

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' The setter ignores the assigned value and always stores ItemText, so the history
            ' captions that the base SetState assigns never replace this item's own caption.
            MyBase.Text = ItemText
        End Set
    End Property


    Public Overrides Sub FunctionMethod()
        ' Static locals in an instance method last as long as this instance. They start from these
        ' values on the first run and change only after an entry is accepted.
        Static defaultLambda As Single = 2.3525562
        Static defaultEmissivity As Single = 100.0

        Dim value As Single
        ' Repeats until the entry parses as a number above 0. Cancel returns an empty string,
        ' which ends the operation without changes.
        Dim entry As String
        Do
            entry = InputBox("Effective wavelength (>0):", Me.Text, defaultLambda.ToString)
            If entry = "" Then Return
        Loop While Not _
            Single.TryParse(entry, value) _
                OrElse (value <= 0)
        defaultLambda = value


        ' The range check is inclusive: 1 and 100 pass, while 0.5 or 101 prompt again. A cancel
        ' here leaves the new wavelength stored for next time but sends nothing to the viewer.
        Do
            entry = InputBox("New emissivity (1..100):", Me.Text, defaultEmissivity.ToString)
            If entry = "" Then Return
        Loop While Not _
            Single.TryParse(entry, value) _
                OrElse (value < 1) OrElse (value > 100)
        defaultEmissivity = value

        ' This call runs before the inherited reload and SetState in MyBase.FunctionMethod.
        Explorer.SelectedViewer.SetTemperatureCorrectionData(defaultLambda, defaultEmissivity)

        MyBase.FunctionMethod()
    End Sub

    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            ' This item has no shortcut key, where the base history item uses F5.
            Return Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Tempretaure Correction (λ, emissivity)"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.ScaleDiff_16
        End Get
    End Property


End Class
