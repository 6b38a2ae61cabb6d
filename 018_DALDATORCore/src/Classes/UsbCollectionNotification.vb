' Notification object for a USB collection: a USB subclass that wraps the collection. It answers
' FindSolution through a TCollectionNotification helper after its own base logic, and forwards
' find-solution begin and end events to the wrapped UsbCollection. IsCache and IsTemplate take
' their value from the first item. Dispose drops both the collection and the helper.
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
  Public Class UsbCollectionNotification
    Inherits USB
    Implements IUSBCollectionNotification

#Region "Strings"
#End Region

#Region "Overrides - Create"

    Public Overrides Function ToString() As String
      If USBs Is Nothing Then
        Return ToStringBase()
      Else
        ' Reuses the collection's text, retagging "USBs".
        Return USBs.ToString.Replace("USBs", "USBs__Notification")
      End If
    End Function

    Public Sub New(usbs As IUSBCollection)
      MyBase.New(usbs.DeviceManager)
      _usbs = usbs
      _helper = New TCollectionNotification
    End Sub

#End Region

#Region "Overrides - Control"

    Protected Overrides Sub Dispose(disposing As Boolean)
      MyBase.Dispose(disposing)
      _usbs = Nothing
      _helper = Nothing
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Supplies no user notifications of its own.
    ''' </summary>
    Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
      Dim lst As New List(Of IUserNotify)
      Return lst.ToArray
    End Function

    Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
      Return New ToolContextMenuDeviceManager__USBs(DeviceManager)
    End Function

    ''' <summary>
    ''' When the base cancels, e is returned without reaching the collection. Otherwise the begin
    ''' event is forwarded, which requires USBs to be a UsbCollection.
    ''' </summary>
    Protected Overrides Function OnFindSolutionBegin(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs) As CancelEventArgs
      If MyBase.OnFindSolutionBegin(sender, e).Cancel Then Return e

      If Me.IsDisposed Then Return e
      CType(Me.USBs, UsbCollection).OnFindSolutionBegin(Me.USBs, e)
      Return e
    End Function

    Protected Overrides Sub OnFindSolutionEnd(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)
      MyBase.OnFindSolutionEnd(sender, e)

      If Me.IsDisposed Then Return
      If Me.USBs IsNot Nothing Then
        CType(Me.USBs, UsbCollection).OnFindSolutionEnd(Me.USBs, e)
      End If
    End Sub


    Protected Overrides Sub invoke(method As System.Threading.ThreadStart)
      ' Without an InvokableControl the method is not run at all.
      If Me.InvokableControl Is Nothing Then Return
      MyBase.invoke(method)
    End Sub

    Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
      MyBase.RefreshNotifies(previousNotifyFound)
    End Sub


#End Region

#Region "FindSolution"
    Private _helper As TCollectionNotification
    ''' <summary>
    ''' Raises the begin event, then runs base FindSolution, where Cancel stops the process, then
    ''' runs the helper over USBs. Finally raises the end event even on cancel or exception.
    ''' </summary>
    Public Overrides Function FindSolution() As Enums.FindSolutionResult
      Dim e As New EventArgs.TFindSolutionEventArgs(Me, String.Format(Common.DeviceManager.Strings.DeviceManger.FindSolution__0__1, TypeName(Me), GetHashCode))
      Try
        If OnFindSolutionBegin(Me, e).Cancel Then Return Enums.FindSolutionResult.Cancel

        Select Case MyBase.FindSolution()
          Case Enums.FindSolutionResult.Cancel
            Return Enums.FindSolutionResult.Cancel
        End Select

        Return Me._helper.FindSolution(Me.USBs)
      Finally
        OnFindSolutionEnd(Me, e)
      End Try
    End Function

#End Region

#Region "USBs-Property"

    Private _usbs As IUSBCollection
    Public ReadOnly Property USBs As IUSBCollection Implements IUSBCollectionNotification.USBs
      Get
        Return _usbs
      End Get
    End Property
    Public ReadOnly Property Collection As ITCollection Implements IUSBCollectionNotification.Collection
      Get
        Return _usbs
      End Get
    End Property

#End Region

#Region "FindSolutionRequired - Property"

    Public Overrides ReadOnly Property FindSolutionRequired As Boolean
      Get
        ' After Dispose the helper is Nothing, so the property reports False.
        If Me._helper Is Nothing Then Return False
        If MyBase.FindSolutionRequired Then Return True
        If Me._helper(USBs) Then Return True
        Return False
      End Get
    End Property

#End Region

    Public Overrides ReadOnly Property IsCache As Boolean
      Get
        If USBs Is Nothing Then Return MyBase.IsCache

        For Each itm In CType(USBs, IEnumerable)
          ' Returns the first item's value; an empty collection returns Nothing, which is False
          ' for a Boolean.
          Return CType(itm, IUSB).IsCache
        Next
        Return Nothing
      End Get
    End Property

    Public Overrides ReadOnly Property IsTemplate As Boolean
      Get
        If USBs Is Nothing Then Return MyBase.IsTemplate

        For Each itm In CType(USBs, IEnumerable)
          Return CType(itm, IUSB).IsTemplate
        Next
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' The widening conversion yields the wrapped collection.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As UsbCollectionNotification) As UsbCollection
      Return obj.USBs
    End Operator
  End Class
End Namespace
