' Menu entry that selects the default flag display of the flag-info feature. The constructors only
' forward the explorer or offline viewer to the flag-info base, and everything apart from the text
' and the FlagParam value comes from that base. Its translation key is -1 cast to the enum, the
' same value the other flag-info entries return.
Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemFlagInfo_All
        Inherits ToolMenuItemCarSystemFlagInfo_core

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer)
        End Sub
        Public Sub New(ByVal viewer As INTERFACEs.IPointStreamViewerOffline)
            MyBase.New(viewer)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "All"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return CType(-1, Enums.Translate)
            End Get
        End Property
        Public Overrides ReadOnly Property FlagParam() As Enums.OsiFlagParam
            Get
                Return Enums.OsiFlagParam.[Default]
            End Get
        End Property

#End Region

#End Region

    End Class

End Namespace
