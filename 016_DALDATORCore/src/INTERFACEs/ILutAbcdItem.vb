' Holds the calibrated data of one LUT entry: chip brightness, S-correction value and STpointF
' points. It can be filled directly or copied from another item. ILut.SetLutData uses such an item
' to build a table.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Namespace INTERFACEs
Public Interface ILutAbcdItem
    Inherits IBaseClassEx

#Region "Methods"
    ''' <summary>
    ''' Fills the item from its three parts in one call.
    ''' </summary>
    Sub SetLutAbcdItem(vChipBrightness As Integer, vSCorrectionValue As Integer, vSTpointArray As Structures.STpointF())
    ''' <summary>
    ''' Takes over the data of another item.
    ''' </summary>
    Sub CopyLutAbcdItem(vLutAbcdItem As Core.INTERFACEs.ILutAbcdItem)
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Auslesen der LUT-Daten.
    ''' </summary>
    ''' <param name="vIndex">Index in der Array als Integer.</param>
    ''' <value>Enthält die LUT-Daten an vIndex Position als Structures.STpoint.</value>
    Default ReadOnly Property CalibratedSTpoint(vIndex As Int32) As STpointF
    ''' <summary>
    ''' Indexing through the default property returns single points. This property returns the whole
    ''' array.
    ''' </summary>
    ReadOnly Property CalibratedShortSTpointArray() As Structures.STpointF()
    'Eigenschaften
    ReadOnly Property ChipBrightness() As Int32
    ReadOnly Property IsRefLut() As Boolean
    ReadOnly Property SCorrectionValue() As Int32
    ReadOnly Property SCorrectionDetected() As Boolean
    ReadOnly Property IsEmpty() As Boolean

    ReadOnly Property IsDisposed() As Boolean
    Sub Dispose()
    Function ToString() As String
#End Region

End Interface
End Namespace
