' Sets the parent's text from the presented source object, driven by events from the label's
' DevicePresentation. The constructor builds the presentation around the label. The handlers
' answer the presentation's visibility query and, on file and source-object events, clear or
' refill the parent text depending on the event and on whether the presented object is a Py.
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.API.Parameter
Imports DALDATOR.API.PeripheralDevice
Imports DALDATOR.Devices
Namespace DALDATOR.Devices.Forms


    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Label))> _
    Public Class DeviceNameLabel
        Inherits DeviceLabelBase


        Public Overrides Function ToString() As String
            Return String.Format("{0}", Me.Name)
        End Function

        Public Sub New()
            ' Chains to the Py overload with Nothing, so a designer-built label still gets a
            ' presentation, just with no Py bound.
            Me.New(Nothing)
        End Sub


        ''' <summary>
        ''' Must use this overload to create new instance of object
        ''' </summary>
        ''' <param name="py"></param>
        ''' <remarks>
        ''' must use this for create new object
        ''' </remarks>
        Public Sub New(ByVal py As Py)
            MyBase.New()
            Me.Presentation = New DevicePresentation(Me, py, Nothing)
            Me.AutoSize = True
        End Sub


        ''' <summary>
        ''' Answers the presentation's visibility query through the ByRef argument, with IsVisible
        ''' converted to a string.
        ''' </summary>
        Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
            value = Presentation.IsVisible
        End Sub


        Private Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            ' While the label is hidden, every event is ignored, including file loads and saves.
            If Not Me.Presentation.IsVisible Then Return

            Dim _perip As String = ""

            Select Case e.EventName

                Case Enums.EventName.CustomerEnum

                Case Enums.EventName.FileLoadCompleted
                    Me.Presentation.Helper_SetParentText("")

                Case Enums.EventName.FileSaveBegin
                    ' Only a save with reason Following_FStorageEnum clears the text; any other
                    ' save reason leaves it as it is.
                    If CType(e.e, FileSaveBeginEventArgs).Reason <> FileSaveReason.Following_FStorageEnum Then Return
                    Me.Presentation.Helper_SetParentText("")

                Case Enums.EventName.Control_Created

                Case Enums.EventName.Control_Removed

                Case Enums.EventName.SourceObject_MeasurementBegin

                Case Enums.EventName.SourceObject_MeasurementDataSaved

                Case Enums.EventName.SourceObject_MeasurementDataChanged

                Case Enums.EventName.SourceObject_PropertyChanged, Enums.EventName.SourceObject_Add_PyEnd

                Case Else

            End Select


            ' For a Py, property changes, Py additions, and the start or end of a file load all
            ' refill the text from the source object's ToString. On FileLoadCompleted this runs
            ' after the clear above. An empty result leaves the text untouched.
            If Me.Presentation.PresentedObjectIsPy AndAlso (e.EventName = Enums.EventName.SourceObject_PropertyChanged OrElse e.EventName = Enums.EventName.SourceObject_Add_PyEnd) Then _perip = Me.Presentation.PresentedSourceObject.ToString
            If Me.Presentation.PresentedObjectIsPy AndAlso e.EventName = Enums.EventName.FileLoadCompleted Then _perip = Me.Presentation.PresentedSourceObject.ToString
            If Me.Presentation.PresentedObjectIsPy AndAlso e.EventName = Enums.EventName.FileLoadBegin Then _perip = Me.Presentation.PresentedSourceObject.ToString
            If _perip <> "" Then Me.Presentation.Helper_SetParentText(_perip)

        End Sub

    End Class


End Namespace
