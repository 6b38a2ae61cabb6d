Imports DALDATOR.Core.Classes
Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' Combines class info, the error record and class events with the class's parent, tag and the control it stands for.
    ''' </summary>
    <Description("BaseClass")> _
    Public Interface IBaseClass : Inherits IClassInfo, IError, IBaseClassEvent, IDisposableEx
        ReadOnly Property BaseClass As IBaseClass
        Sub SetBaseClass(ByVal value As IBaseClass)
        ReadOnly Property ClassParent As Object
        Sub SetClassParent(ByVal value As Object)
        ReadOnly Property ClassTag As Object
        ReadOnly Property ToControl As Control
        ReadOnly Property ToUserControl As UserControl
        ReadOnly Property ToForm As Form
        ReadOnly Property ClassChilds As DALDATORChildColloction
        ReadOnly Property ClassTopForm As IBaseForm
        ReadOnly Property ClassThreadExCollection As IThreadExCollection
        ReadOnly Property BaseSettings As DALDATORBaseSettings
        ReadOnly Property StopwatchID As IStopwatchID
    End Interface

End Namespace
