Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Classes.EventArg
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.ToolKit
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Design
Imports Microsoft.VisualBasic
Imports System.Threading.Thread
Imports DALDATOR.Framework.ToolKit.ExtensionMethods

Namespace DALDATOR.Framework.Core.Classes

    <TypeConverter(GetType(ExpandableObjectConverter))>
    <ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")>
    <DebuggerDisplay("{ToString}")>
    Partial Public Class DaldatorOsiControl
        Inherits DaldatorZoomControl
        Implements IOsiControl
        Implements ICsharpOsiControl
        Implements IFotGraphControl

    End Class

End Namespace
