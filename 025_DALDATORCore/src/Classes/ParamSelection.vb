' Tracks which parameters are selected for which sensor, and wraps parameters for loading from and
' uploading to a device. ParamSelection keeps ParamSelect pairs of sensor number and parameter,
' renumbers every ParamIndex after each add or remove, then raises its event. ParamLoadData
' forwards loading and uploading to the parameter's own device and records the loaded value and
' the LoadRequired flag; ParamUploadData adds a value to it.
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class ParamLoadData
        Private Param As INTERFACEs.IPARAM
        Public Sensornumber as Integer
        ''' <summary>
        ''' Sensornumber is copied once here, so later changes on the parameter are not seen by this
        ''' object.
        ''' </summary>
        Public Sub New(param As Core.Classes.Param)
            Me.Param = param
            Sensornumber = param.Sensornumber
        End Sub

        ''' <summary>
        ''' Both calls hand the parameter to its own Device and return that device's response
        ''' unchanged.
        ''' </summary>
        Public Function LoadParam() As Structures.PortResponse
            Return Param.Device.LoadParam(Param)
        End Function
        Public Function UploadParam() As Structures.PortResponse
            Return Param.Device.UploadParam(Param)
        End Function
        ''' <summary>
        ''' The cached loaded value is reset only when the stored object is a Param, but
        ''' LoadRequired is set to True in every case; SetLoadedParam below is the counterpart.
        ''' </summary>
        Public Sub SetParamNotLoaded()
            If (TypeOf Param Is DALDATOR.Core.Classes.Param) Then 'that is a strange ordering of heritance
                DirectCast(Param, DALDATOR.Core.Classes.Param).paramValue_loaded = Nothing
            End If
            Param.LoadRequired = True
        End Sub

        Public Sub SetLoadedParam(value As Object)
            If (TypeOf Param Is DALDATOR.Core.Classes.Param) Then 'that is a strange ordering of heritance
                DirectCast(Param, DALDATOR.Core.Classes.Param).paramValue_loaded = value
            End If
            Param.LoadRequired = false
        End Sub


    End Class


    ''' <summary>
    ''' Parameterselector
    ''' </summary>
    Public Class ParamSelect
        Public ReadOnly Param As INTERFACEs.IPARAM 'holds the parameter
        Public ReadOnly Sensornumber As Integer    'holds also the sensornumber, because selection also means: the parameter 
        'applied for the sensor
        Public ParamIndex As Integer 'Holds the index position in the list of selected parameters (for backward compatibility to the old sdk)
        Public Sub New(sensornumber as Integer, param As INTERFACEs.IPARAM)
            Me.Sensornumber = sensornumber
            Me.Param = Param
            ParamIndex = 0
        End Sub
    End Class

    ''' <summary>
    ''' Sammlung von ausgewählten Parametern
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class ParamSelection
        Inherits List(Of ParamSelect)
        Public Overrides Function ToString() As String
            Return String.Format("Count={0}", Count)
        End Function
        Public Event ParamSelected(sender As Object, e As ParamSelectEventArgs)
        Public Event ParamDeselected(sender As Object, e As ParamSelectEventArgs)

        ''' <summary>
        ''' Renumbering runs before the event, so listeners already see the new entry at index Count
        ''' - 1.
        ''' </summary>
        Public Overloads Sub Add(paramSelect As ParamSelect)
            MyBase.Add(paramSelect)
            setStateIndex()
            RaiseEvent ParamSelected(Me, New ParamSelectEventArgs(paramSelect))
        End Sub

        ''' <summary>
        ''' Matches on the same parameter object and an equal sensor number, not on the ParamSelect
        ''' instance, so New ParamSelect(2, p) matches a stored entry for p on sensor 2.
        ''' </summary>
        Public Overloads Function Contains(paramSelect As ParamSelect) As Boolean
            For Each ps As ParamSelect In Me
                If ps.Param Is paramSelect.Param AndAlso _
                   ps.Sensornumber = paramSelect.Sensornumber Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Removes the first stored entry that matches as in Contains, resets its index and
        ''' renumbers the rest. The event carries the argument given, not the stored entry.
        ''' Returning right after removal leaves the loop before the changed list is enumerated
        ''' again.
        ''' </summary>
        Public Overloads Function Remove(paramSelect As ParamSelect) As Boolean
            For Each ps As ParamSelect In Me
                If ps.Param Is paramSelect.Param AndAlso _
                    ps.Sensornumber = paramSelect.Sensornumber Then
                    If (MyBase.Remove(ps)) Then
                        ps.ParamIndex = 0 'let the param "think" that it is deselected...
                        setStateIndex()
                        RaiseEvent ParamDeselected(Me, New ParamSelectEventArgs(paramSelect))
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Positions come from IndexOf, so after removing index 1 of three entries, the former
        ''' index 2 becomes 1.
        ''' </summary>
        Friend Sub setStateIndex()
            For Each ps As ParamSelect In Me
                ps.ParamIndex = IndexOf(ps)
            Next
        End Sub
    End Class

    Public Class ParamUploadData
        Inherits ParamLoadData
        Public Value As Object
        Public Sub New(param As Core.Classes.Param, value As Object)
            MyBase.New(param)
            Me.Value = value
        End Sub
    End Class

End Namespace
