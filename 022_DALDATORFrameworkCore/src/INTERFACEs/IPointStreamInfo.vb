' Declares how stream information is written into a DataGridView in three passes: columns, rows,
' and the cells of one channel row. Each call gets the calling IOsiControl, the grid and the
' special-column-name object. The column pass also gets an ILanguage, and the row and cell passes
' get OsiOpenData.
Namespace INTERFACEs

    Public Interface IPointStreamInfo

        'Info:
        Sub SetStateDataGridViewColumns(ByVal sender As INTERFACEs.IOsiControl, _
                                        ByVal dataGridView As Windows.Forms.DataGridView, _
                                        ByVal specialColumnName As Classes.PointStreamTrendDataGridViewSpecialColumnName, _
                                        ByVal language As INTERFACEs.ILanguage)

        ''' <summary>
        ''' The row pass works from the opened data rather than from a language, so rows follow
        ''' whatever OsiOpenData holds.
        ''' </summary>
        Sub SetStateDataGridViewRows(ByVal sender As INTERFACEs.IOsiControl, _
                                     ByVal dataGridView As Windows.Forms.DataGridView, _
                                     ByVal specialColumnName As Classes.PointStreamTrendDataGridViewSpecialColumnName, _
                                     ByVal openData As Classes.OsiOpenData)

        ''' <summary>
        ''' The cell pass targets a single channelRow and receives one PointStreamReaderSampleData
        ''' value together with the samplePresented flag.
        ''' </summary>
        Sub SetStateDataGridViewCells(ByVal sender As INTERFACEs.IOsiControl, _
                                      ByVal dataGridView As Windows.Forms.DataGridView, _
                                      ByVal channelRow As Windows.Forms.DataGridViewRow, _
                                      ByVal specialColumnName As Classes.PointStreamTrendDataGridViewSpecialColumnName, _
                                      ByVal openData As Classes.OsiOpenData, _
                                      ByVal samplePresented As Boolean, _
                                      ByVal sampleData As Structures.PointStreamReaderSampleData)

    End Interface

End Namespace
