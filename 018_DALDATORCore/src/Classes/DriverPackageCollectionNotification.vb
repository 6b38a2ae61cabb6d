' Adapts a driver package collection so that it can act as a notifying driver package, with one
' general class and two specialised ones for installed and setup collections. The general class
' stores the collection and a TCollectionNotification helper. Find-solution requests run through
' begin/end hooks that are forwarded to the wrapped collection, and the helper decides the result
' and whether a search is needed. The installed and setup classes also keep the collection under
' its specific interface and supply their own context menus. The setup class adds two notifies of
' its own. Dispose drops the stored references, so afterwards the properties return Nothing and
' FindSolutionRequired returns False.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Common.DeviceManager.Notify
Imports DALDATOR.Core.Common.DeviceManager.Notify.DriverPackages__setup.DriverPackages__setup
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Runtime.Extensions
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace Classes
    Public Class DriverPackageCollectionNotification__installed
        Inherits DriverPackageCollectionNotification
        Implements IDriverPackageCollectionNotification__installed



        ''' <summary>
        ''' Holds the same object that the base constructor receives, but typed as the installed
        ''' collection so that DriverPackages__installed can return it without a cast.
        ''' </summary>
        Private _driverPackages__installed As IDriverPackageCollection__installed


        Public Overrides Function ToString() As String
            Return "Installed " & MyBase.ToString
        End Function
        Public Sub New(ByVal driverPackages__installed As INTERFACEs.IDriverPackageCollection__installed)
            MyBase.New(driverPackages__installed)
            _driverPackages__installed = driverPackages__installed
        End Sub 'New

        ''' <summary>
        ''' The base is disposed first, and only then is the typed reference cleared; after this
        ''' DriverPackages__installed returns Nothing.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            _driverPackages__installed = Nothing
        End Sub

        Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
            Dim varList As New List(Of IUserNotify)
            Dim varNotifiesBase() As INTERFACEs.IUserNotify = MyBase.createSupportedNotifyArray
            ' ReDim to -1 turns a missing base array into an empty one, because AddRange would
            ' throw on Nothing.
            If varNotifiesBase Is Nothing Then ReDim varNotifiesBase(-1)
            varList.AddRange(varNotifiesBase)
            Return varList.ToArray
        End Function


        Protected Overrides Function createToolContextMenu() As Classes.ToolContextMenuBase
            Return New ToolContextMenuDeviceManager__DriverPackages__installed(DeviceManager)
        End Function

        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
        End Sub

        Public Overrides Function FindSolution() As Enums.FindSolutionResult
            Return MyBase.FindSolution()
        End Function
        Public ReadOnly Property DriverPackages__installed As INTERFACEs.IDriverPackageCollection__installed Implements IDriverPackageCollectionNotification__installed.DriverPackages__installed
            Get
                Return _driverPackages__installed
            End Get
        End Property
        Public Overrides ReadOnly Property FindSolutionRequired As Boolean
            Get
                Return MyBase.FindSolutionRequired
            End Get
        End Property
        ''' <summary>
        ''' Converts by casting the wrapped collection to the concrete Classes type; this throws
        ''' InvalidCastException for any other implementation and yields Nothing after Dispose.
        ''' </summary>
        Public Overloads Shared Widening Operator CType(ByVal obj As DriverPackageCollectionNotification__installed) As DriverPackageCollection__installed
            Return CType(obj.DriverPackages__installed, Classes.DriverPackageCollection__installed)
        End Operator
    End Class

    Public Class DriverPackageCollectionNotification__setup
        Inherits DriverPackageCollectionNotification
        Implements IDriverPackageCollectionNotification__setup

        ''' <summary>
        ''' Same object as the base's collection, kept under the setup interface for
        ''' DriverPackages__setup.
        ''' </summary>
        Private _driverPackages__setup As IDriverPackageCollection__setup


        Public Overrides Function ToString() As String
            Return "Setup " & MyBase.ToString
        End Function
        Public Sub New(ByVal driverPackages__setup As INTERFACEs.IDriverPackageCollection__setup)
            MyBase.New(driverPackages__setup)
            _driverPackages__setup = driverPackages__setup
        End Sub 'New

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            _driverPackages__setup = Nothing
        End Sub

        Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
            Dim varList As New List(Of IUserNotify)
            Dim varNotifiesBase() As INTERFACEs.IUserNotify = MyBase.createSupportedNotifyArray
            If varNotifiesBase Is Nothing Then ReDim varNotifiesBase(-1)
            varList.AddRange(varNotifiesBase)
            ' The two setup notifies go after whatever the base supplies, so the array lists the
            ' base notifies first, then NoneFound, then ReadyToInstall.
            varList.Add(New Core.Common.DeviceManager.Notify.DriverPackages__setup.DriverPackages__setup.DriverPackages_NoneFound)
            varList.Add(New Core.Common.DeviceManager.Notify.DriverPackages__setup.DriverPackages__setup.DriverPackages_ReadyToInstall)
            Return varList.ToArray
        End Function


        Protected Overrides Function createToolContextMenu() As Classes.ToolContextMenuBase
            Return New ToolContextMenuDeviceManager__DriverPackages__setup(DeviceManager)
        End Function

        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
        End Sub

        Public Overrides Function FindSolution() As Enums.FindSolutionResult
            Return MyBase.FindSolution()
        End Function
        Public ReadOnly Property DriverPackages__setup As INTERFACEs.IDriverPackageCollection__setup Implements IDriverPackageCollectionNotification__setup.DriverPackages__setup
            Get
                Return _driverPackages__setup
            End Get
        End Property
        Public Overrides ReadOnly Property FindSolutionRequired As Boolean
            Get
                Return MyBase.FindSolutionRequired
            End Get
        End Property
        ''' <summary>
        ''' Same conversion as in the installed class: it casts to the concrete setup collection
        ''' type and fails for other implementations.
        ''' </summary>
        Public Overloads Shared Widening Operator CType(ByVal obj As DriverPackageCollectionNotification__setup) As DriverPackageCollection__setup
            Return CType(obj.DriverPackages__setup, Classes.DriverPackageCollection__setup)
        End Operator

    End Class


    ''' <summary>
    ''' Base notification wrapper; it is itself a DriverPackage built on the collection's
    ''' DeviceManager, and it lets the helper judge the collection for FindSolution and
    ''' FindSolutionRequired.
    ''' </summary>
    Public Class DriverPackageCollectionNotification
        Inherits Classes.DriverPackage
        Implements IDriverPackageCollectionNotification


        Private _driverPackages As IDriverPackageCollection
        ''' <summary>
        ''' Created once per instance in the constructor and cleared in Dispose; the Nothing check
        ''' in FindSolutionRequired depends on that.
        ''' </summary>
        Private _helper As TCollectionNotification


        Public Overrides Function ToString() As String
            If DriverPackages Is Nothing Then
                Return ToStringBase()
            Else
                ' Reuses the collection's own text and only renames its marker: any "DRVs" in it
                ' becomes "DRVs__Notification", for example "DRVs 3" reads "DRVs__Notification 3".
                Return DriverPackages.ToString.Replace("DRVs", "DRVs__Notification")
            End If
        End Function
        Public Sub New(ByVal drivers As INTERFACEs.IDriverPackageCollection)
            ' The argument is dereferenced before it is stored, so a Nothing collection throws
            ' NullReferenceException here.
            MyBase.New(drivers.DeviceManager)
            _driverPackages = drivers

            _helper = New TCollectionNotification
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            _driverPackages = Nothing
            _helper = Nothing
        End Sub

        ''' <summary>
        ''' The base supports no notifies; subclasses build on this empty array.
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
            Dim NotifyList As New List(Of IUserNotify)
            Return NotifyList.ToArray
        End Function

        ''' <summary>
        ''' Every branch returns the same e, so a Cancel set by the collection's handler reaches
        ''' FindSolution; the collection is skipped when the base already cancelled or this object
        ''' is disposed.
        ''' </summary>
        Protected Overrides Function OnFindSolutionBegin(ByVal sender As Object, ByVal e As TFindSolutionEventArgs) As System.ComponentModel.CancelEventArgs
            If MyBase.OnFindSolutionBegin(sender, e).Cancel Then
                Return e
            ElseIf IsDisposed Then
                Return e
            Else
                CType(DriverPackages, DriverPackageCollection).OnFindSolutionBegin(DriverPackages, e)
                Return e
            End If
        End Function
        ''' <summary>
        ''' The base end hook always runs first; the collection hears about the end only while this
        ''' object is alive and still holds it.
        ''' </summary>
        Protected Overrides Sub OnFindSolutionEnd(ByVal sender As Object, ByVal e As TFindSolutionEventArgs)
            MyBase.OnFindSolutionEnd(sender, e)
            If IsDisposed Then
            ElseIf DriverPackages Is Nothing Then
            Else
                CType(DriverPackages, DriverPackageCollection).OnFindSolutionEnd(DriverPackages, e)
            End If
        End Sub
        ''' <summary>
        ''' Without an InvokableControl the call is dropped rather than run, so the method passed in
        ''' never executes.
        ''' </summary>
        Protected Overrides Sub invoke(ByVal method As System.Threading.ThreadStart)
            If InvokableControl Is Nothing Then
            Else
                MyBase.invoke(method)
            End If
        End Sub


        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
        End Sub

        ''' <summary>
        ''' The event args carry an id formatted from a resource pattern with the type name and hash
        ''' code. Begin runs first, and a cancel returns Cancel before anything else. Next the base
        ''' FindSolution runs, and an Unknown result also gives Cancel. Only then does the helper
        ''' decide the result for the collection.
        ''' </summary>
        Public Overrides Function FindSolution() As Enums.FindSolutionResult
            Dim varGuid As String = Common.DeviceManager.Strings.DeviceManger.FindSolution__0__1
            Dim varE As New TFindSolutionEventArgs(Me, String.Format(varGuid, TypeName(Me), GetHashCode))
            Try
                If OnFindSolutionBegin(Me, varE).Cancel Then
                    Return FindSolutionResult.Cancel
                ElseIf MyBase.FindSolution = Enums.FindSolutionResult.Unknown Then
                    Return Enums.FindSolutionResult.Cancel
                Else
                    Return _helper.FindSolution(DriverPackages)
                End If
            Finally
                ' Finally guarantees that the end hook pairs with the begin hook, even on cancel
                ' or an exception.
                OnFindSolutionEnd(Me, varE)
            End Try
        End Function
        Public ReadOnly Property DriverPackages As INTERFACEs.IDriverPackageCollection Implements INTERFACEs.IDriverPackageCollectionNotification.DriverPackages
            Get
                Return _driverPackages
            End Get
        End Property
        ''' <summary>
        ''' Exposes the same object as DriverPackages under ITCollectionNoitification.
        ''' </summary>
        Public ReadOnly Property Collection As INTERFACEs.ITCollection Implements INTERFACEs.ITCollectionNoitification.Collection
            Get
                ' Exposes the same object as DriverPackages, but through
                ' ITCollectionNoitification.
                Return _driverPackages
            End Get
        End Property
        Public Overrides ReadOnly Property FindSolutionRequired As Boolean
            Get
                ' Checked first so that a disposed instance answers False, instead of calling into
                ' a cleared helper.
                If _helper Is Nothing Then Return False
                If MyBase.FindSolutionRequired Then Return True
                ' The helper's default indexed property judges the collection; either the base or
                ' the helper can require a search.
                If _helper(DriverPackages) Then Return True
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Reports the first package's IsCache. An empty collection falls out of the loop and
        ''' yields the Boolean default, False, and a missing collection defers to the base.
        ''' </summary>
        Public Overrides ReadOnly Property IsCache As Boolean
            Get
                If DriverPackages Is Nothing Then Return MyBase.IsCache
                For Each varItem As INTERFACEs.IDriverPackage In DriverPackages
                    Return varItem.IsCache
                Next varItem
            End Get
        End Property
        ''' <summary>
        ''' Same rule as IsCache: the first package decides, an empty collection gives False, and a
        ''' missing collection defers to the base.
        ''' </summary>
        Public Overrides ReadOnly Property IsTemplate As Boolean
            Get
                If DriverPackages Is Nothing Then Return MyBase.IsTemplate
                For Each varItem As INTERFACEs.IDriverPackage In DriverPackages
                    Return varItem.IsTemplate
                Next varItem
            End Get
        End Property
        Public Overloads Shared Widening Operator CType(ByVal obj As DriverPackageCollectionNotification) As DriverPackageCollection
            Return CType(obj.DriverPackages, Classes.DriverPackageCollection)
        End Operator

    End Class

End Namespace
