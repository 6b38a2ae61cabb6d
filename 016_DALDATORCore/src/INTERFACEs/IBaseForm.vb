' Declares a form contract that joins IBaseClassEx's wrapped base class, error, settings and
' disposal members with IBaseUI, and links one form to another IBaseForm.
Imports System.ComponentModel

Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.DataBinding

Namespace INTERFACEs

    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Interface IBaseForm : Inherits IBaseClassEx, IBaseUI

#Region "Properties"

        ReadOnly Property IsDisposed() As Boolean
        ''' <summary>
        ''' SetBaseForm pairs with the read-only BaseForm below, the same setter-plus-getter pattern
        ''' IBaseClassEx uses for BaseClass.
        ''' </summary>
        Sub SetBaseForm(ByVal value As IBaseForm)
        ReadOnly Property BaseForm() As IBaseForm
        ReadOnly Property BaseUI() As IBaseUI

#End Region

#Region "Functions"

        ''' <summary>
        ''' Unlike NewDaldatorControl in IBaseUserControl, this takes no derived class and no
        ''' delegate.
        ''' </summary>
        Sub NewDaldatorForm()

#End Region 'Functions

    End Interface


End Namespace
