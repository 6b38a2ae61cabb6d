' TextBoxInt is a TextBoxNum whose constructor passes TextBoxInputType.Int to the base, selecting
' the Int input type. It adds nothing else.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums

Namespace Classes
<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\InputField16x16.png")> _
<System.ComponentModel.TypeConverter(GetType(ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class TextBoxInt
    Inherits TextBoxNum


    Public Sub New()
        MyBase.New(TextBoxInputType.Int)

    End Sub
End Class
End Namespace
