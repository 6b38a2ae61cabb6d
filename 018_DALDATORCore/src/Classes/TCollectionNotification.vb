' Runs FindSolution on each item of a collection and combines the results, and reports whether any
' item still needs a solution; both members read snapshots taken with Copy.
Namespace Classes
#Region "TC Assy - TCollectionNotification"
Public Class TCollectionNotification
    Public Function FindSolution(TCollection As INTERFACEs.ITCollection) As Enums.FindSolutionResult
        If TCollection Is Nothing OrElse TCollection.IsDisposed OrElse TCollection.Count = 0 OrElse TCollection.NotificationsObject Is Nothing OrElse Not TCollection.NotificationsObject.FindSolutionRequired Then
            Return 0
        End If
        Dim M_Result = Enums.FindSolutionResult.NextStep
        Dim i As Integer = 0
        Dim lTcount As Integer
        Do While i + 1 <= TCollection.Count
            Dim lCopy As List(Of INTERFACEs.IT) = TCollection.Copy
            For Each TI As INTERFACEs.IT In lCopy
                ' A disposed item anywhere in the snapshot ends the pass with 0.
                If TI.IsDisposed Then Return 0
            Next
            lTcount = lCopy.Count
            ' AndAlso short-circuits, so once the combined result is false, later items'
            ' FindSolution is never called.
            M_Result = CType(CBool(M_Result) AndAlso CBool(lCopy(i).FindSolution), Enums.FindSolutionResult)
            ' If the item changed the collection's size, i stays put and the same index is retried
            ' on a fresh copy.
            If lTcount <> TCollection.Count Then Continue Do
            i += 1
        Loop
        Return M_Result
    End Function
    Default Public ReadOnly Property FindSolutionRequired(TCollection As INTERFACEs.ITCollection) As Boolean
        Get
            If TCollection Is Nothing Then Return False
            For Each TI As INTERFACEs.IT In TCollection.Copy
                If TI.FindSolutionRequired Then Return True
            Next
            Return False
        End Get
    End Property
End Class
#End Region
End Namespace
