' Exposes the discovery switch that AP3Binder's constructor reads and hands out the RedLab
' settings object through one property.
Imports DALDATOR.AP3.My
Imports DALDATOR.AP3.MySettings.Ap3dllSettings
Namespace MySettings
   
Public Module DllAp3Settings
    Friend __binder = DllApiSettings.Discover3partEnabled
  
    Public ReadOnly Property RedLab As DALDATOR.AP3.RedLab.MySettingsBase
        Get
            Return DALDATOR.AP3.RedLab.MySettings
        End Get
    End Property
  
End Module
End Namespace
