' Merges the recording function, property and event interfaces with IBaseClassEx into one type and
' adds IsDisposed.
Imports System
Imports System.ComponentModel

Namespace INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IFrameRecord
        Inherits IFrameRecordFunction, IFrameRecordProperty, IFrameRecordEvent, IBaseClassEx

        ReadOnly Property IsDisposed() As Boolean

    End Interface

End Namespace
