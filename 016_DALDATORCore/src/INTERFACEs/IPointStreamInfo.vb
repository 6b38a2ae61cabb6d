' Declares how stream information is laid into a DataGridView for an IOsiControl at three levels.
' The columns call takes an ILanguage, while the rows and cells calls both take OsiOpenData.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures

Namespace INTERFACEs
Public Interface IPointStreamInfo

    Sub SetStateDataGridViewColumns(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal language As ILanguage)
    Sub SetStateDataGridViewRows(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData)
    ''' <summary>
    ''' Works on one channelRow and receives a samplePresented flag together with a
    ''' PointStreamReaderSampleData for it.
    ''' </summary>
    Sub SetStateDataGridViewCells(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal channelRow As DataGridViewRow, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData, ByVal samplePresented As Boolean, ByVal sampleData As PointStreamReaderSampleData)

End Interface
End Namespace
