' Exposes device identification values in the obsolete model, each as an IPARAM rather than a
' plain value. As a result each one carries its own Load, Send and events from that contract.
' LoadProperties is declared alongside them.
Namespace Obsolete.INTERFACEs
    Public Interface IDeviceProperties
        ReadOnly Property Name() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property SerialNumber() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property ArticleNumber() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property ID() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM

        ReadOnly Property St() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property Su() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property pa() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM

        ReadOnly Property FirmwareVersion() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property MeasurementRange() As DALDATOR.Core.Obsolete.INTERFACEs.IPARAM

        Sub LoadProperties()
    End Interface
End Namespace
