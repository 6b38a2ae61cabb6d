Imports System.Drawing
Imports System.Windows.Forms
Namespace INTERFACEs
''' <summary>
''' The online viewer adds bar drawing; barWidth defaults to 10 in both DrawBars overloads.
''' </summary>
Public Interface IPointStreamViewerOnline
    Inherits IPointStreamViewerOffline

#Region "Functions"

#Region "ShowBars"
    '''<summary>Draws Bars.</summary>
    Overloads Sub DrawBars(Optional ByVal barWidth As Integer = 10)
    '''<summary>Draws Bars by <paramref name="unique"/>.</summary>
    Overloads Sub DrawBars(ByVal unique As Enums.UniqueState, Optional ByVal barWidth As Integer = 10)
    ''' setter for the Interface
    Function SetShowBars(ByVal value As Boolean) As Boolean
#End Region

#End Region

#Region "Properties"


#Region "ShowBars"
    ''gets the show bars flag
    ''Setter Function for the Interface: see <see cref="SetShowBars">SetShowBars</see>
    Shadows Property ShowBars() As Boolean
#End Region

#End Region

End Interface
End Namespace
