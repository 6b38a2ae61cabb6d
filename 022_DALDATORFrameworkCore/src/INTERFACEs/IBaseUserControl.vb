' Declares the user-control counterpart of IBaseForm, joining IBaseClassEx and IBaseUI and linking
' to another IBaseUserControl through a setter and read-only property pair.
Imports System
Imports System.ComponentModel

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.DataBinding

Namespace INTERFACEs
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Interface IBaseUserControl : Inherits IBaseClassEx, IBaseUI

#Region "Properties"
        ''' <summary>
        ''' Declared next to the IsDisposing flag inherited from IBaseClassEx, so an implementation
        ''' must expose both.
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean
        ''' <summary>
        ''' SetBaseUserControl is the write side of the read-only BaseUserControl below.
        ''' </summary>
        Sub SetBaseUserControl(ByVal value As IBaseUserControl)
        ReadOnly Property BaseUserControl() As IBaseUserControl

#End Region 'Property

#Region "Functions"

        ''' <summary>
        ''' vSetDerivedClassDelegate must have the shape of IDerivedClass.SetDerivedClassDelegate,
        ''' taking an IBaseClassEx.
        ''' </summary>
        Sub NewDaldatorControl(ByVal vDerivedClass As IBaseClassEx, ByVal vSetDerivedClassDelegate As IDerivedClass.SetDerivedClassDelegate)

#End Region 'Functions

    End Interface
End Namespace
