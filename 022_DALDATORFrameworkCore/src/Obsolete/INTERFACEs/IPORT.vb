' Obsolete port contract that combines function, property and event parts with IBaseClassEx and
' can convert itself to the COM or Ethernet interface.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Obsolete.INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IPORT : Inherits IPORTFunction, IPORTProperty, IPORTEvents, IBaseClassEx

        Function ToCOM() As IPORTCOM
        Function ToEthernet() As IPORTEthernet

    End Interface

End Namespace
