Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Drawing.Design
Imports System.ComponentModel

Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.Interfaces

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " IoFilter Members "

#End Region

#Region " Zoom "

#End Region

#Region " Container.Controls "

#End Region

#Region " DALDATOR.Framework.Core.Interfaces.IOsiControl "

#Region " Options "

#End Region

#End Region

End Class
End Namespace
