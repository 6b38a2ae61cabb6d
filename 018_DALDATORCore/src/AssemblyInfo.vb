#Region " Imports "
Imports System.Reflection
Imports System.Runtime.InteropServices
#End Region

' AssemblyVersion setzt sich zusammen aus:
'		Hauptversionsnummer
'		Nebenversionsnummer 
'		Build-Nummer
'		Revision
'
' AssemblyConfiguration: wird bei "New Project" hinzugefügt


<Assembly: AssemblyTitle("DeviceManager Library")>
<Assembly: AssemblyDescription("Library of DALDATOR.Core.Device[Namespace]")> 

<Assembly: CLSCompliant(True)>

<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("3.5.0.28")> 

#If DEBUG Then
<Assembly: AssemblyConfiguration("D")> 
#Else
<Assembly: AssemblyConfiguration("R")> 
#End If
