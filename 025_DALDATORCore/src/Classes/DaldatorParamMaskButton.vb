' A Button whose caption shows a parameter's display value and unit, and which writes that value
' back through a ParamMaskCommon helper when clicked. Each constructor builds one helper, passing
' this button as host, a new ErrorProvider, SetState as the refresh callback and the click handler
' as the element-upload delegate. Param reads and writes go straight to that helper, so the button
' keeps no parameter of its own.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class DaldatorParamMaskButton
    Inherits Button

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetParam(Nothing)
    End Sub

    Public Sub New(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
        InitializeComponent()
        SetParam(param)
    End Sub

    Private _common As ParamMaskCommon
    Private Sub SetParam(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
        ' SetState fits WaitCallback because its single parameter receives the object the helper
        ' passes back; the unused slot is passed as Nothing.
        Me._common = New ParamMaskCommon(param, Me, New ErrorProvider,
                                         New System.Threading.WaitCallback(AddressOf Me.SetState),
                                         Nothing,
                                         New ParamMaskCommon.ElementUploadEvent(AddressOf Me.ParamMaskButton_Click))
    End Sub
    Private Sub ParamMaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Reads the value the helper already holds and assigns it back through
        ' ParamValueWithMsgBoxOnErr, so a click resubmits the current value rather than entering a
        ' new one.
        Me._common.ParamValueWithMsgBoxOnErr = Me._common.ParamValue
    End Sub

    ''' <summary>
    ''' The caption is value text plus unit: "12.5" with unit "mm" gives "12.5 mm", empty value text
    ''' shows "&lt;empty&gt;", and no unit leaves the value alone.
    ''' </summary>
    Public Overridable Sub SetState(ByVal param As DALDATOR.Core.INTERFACEs.IPARAM)
        If Me.Param Is Nothing Then
            MyBase.Text = "<param=null>"
        Else
            Dim Value As String = param.ParamValueToDisplayText
            If String.IsNullOrEmpty(Value) Then Value = "<empty>"

            If String.IsNullOrEmpty(Me.Param.ParamUnit) Then
                MyBase.Text = String.Format("{0}", Value)
            Else
                MyBase.Text = String.Format("{0} {1}", Value, Me.Param.ParamUnit)
            End If
        End If
    End Sub

#Region "properties"

    Public Property Common() As ParamMaskCommon
        Get
            Return Me._common
        End Get
        Set(ByVal value As ParamMaskCommon)
            If Me._common Is value Then Exit Property
            If value Is Nothing Then Throw New System.ArgumentNullException
            Me._common = value
            ' After the swap, both sides of this assignment read the new helper, so it re-applies
            ' that helper's own parameter through its Param setter.
            Me.Param = Me.Param
        End Set
    End Property

    Public Property Param() As DALDATOR.Core.INTERFACEs.IPARAM
        Get
            If Me._common Is Nothing Then Return Nothing
            Return Me._common.Param
        End Get
        Set(ByVal value As DALDATOR.Core.INTERFACEs.IPARAM)
            ' Without a helper there is nowhere to store the parameter, so the setter throws
            ' instead of ignoring the value.
            If Me._common Is Nothing Then Throw New ExNullParamException("DaldatorParamMaskLabel._common")
            Me._common.Param = value
        End Set
    End Property
#End Region

End Class
End Namespace
