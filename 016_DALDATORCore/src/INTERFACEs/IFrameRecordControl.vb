' Describes a UI-side recorder that is an IFrameRecord itself and also holds one, which
' CreateFrameRecord creates and SetFrameRecord attaches. Its video menu item follows the same
' create, set and read pattern. Because of ExpandableObjectConverter, property grids can expand
' instances.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IFrameRecordControl
        Inherits IBaseUIFunction, IFrameRecordControlFunction, IFrameRecord

        ' Erstellt das FrameRecordInterface
        Function CreateFrameRecord() As IFrameRecord

        ' FrameRecord
        ReadOnly Property FrameRecord() As IFrameRecord

        ' Setzt das FrameRecord Interface
        Sub SetFrameRecord(ByVal value As IFrameRecord)

        ''' <summary>
        ''' IsDisposed repeats a member already inherited from IFrameRecord, so an implementing
        ''' class must map both.
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean

#Region "ToolFrameRecordMenuItemVideo"

        ' Setzt das ToolFrameRecordMenuItemVideo
        Sub SetToolFrameRecordMenuItemVideo(ByVal value As ToolStripMenuItem)

        ' Gibt das ToolFrameRecordMenuItemVideo zurück
        ReadOnly Property ToolFrameRecordMenuItemVideo() As ToolStripMenuItem

        ' Erstellt das ToolFrameRecordMenuItemVideo
        Function CreateToolFrameRecordMenuItemVideo() As ToolStripMenuItem

#End Region

    End Interface

End Namespace
