' Joins IBaseClassEx and IBaseUI for user controls, adding a self-reference setter and
' NewDaldatorControl.
Imports System.ComponentModel

Namespace INTERFACEs
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IBaseUserControl
        Inherits IBaseClassEx, IBaseUI

        ReadOnly Property IsDisposed() As Boolean


#Region "Object Handling"

#Region "Reference BaseClass"

        Sub SetBaseUserControl(ByVal value As IBaseUserControl)
        ReadOnly Property BaseUserControl() As IBaseUserControl

#End Region


#End Region

#Region "EasyControl"


        ''' <summary>
        ''' The delegate type is IDerivedClass.SetDerivedClassDelegate, whose single parameter is an
        ''' IBaseClassEx, the same type as vDerivedClass.
        ''' </summary>
        Sub NewDaldatorControl(ByVal vDerivedClass As IBaseClassEx, _
                            ByVal vSetDerivedClassDelegate As IDerivedClass.SetDerivedClassDelegate)

#End Region


    End Interface
End Namespace
