Imports DALDATOR.Core.Classes

Namespace INTERFACEs
    ''' <summary>
    ''' IComparable lets packages be sorted.
    ''' </summary>
    Public Interface IDriverPackage : Inherits IT, IComparable

#Region "DataGridView Support"
#End Region

        Function PIDsupported(ByVal pID As String) As Boolean

#Region "Support Exewrapper"

        ''' <summary>
        ''' Both methods run DPInst and return its response.
        ''' </summary>
        Function DPInstInstallDriverPackage() As DALDATOR.Core.Structures.ExeResponse
        Function DPInstRemoveDriverPackage() As DALDATOR.Core.Structures.ExeResponse

#End Region

#Region "DriverPackage Properties"


        ''' <summary>
        ''' A Version can be compared part by part, so newer packages can be chosen by this value.
        ''' </summary>
        ReadOnly Property DriverVersion As Version

#End Region

#Region "Comparesupport and Sort"


#End Region

    End Interface
End Namespace
