' Builds detached snapshot lists of device-manager items. TCacheCollection(Of T) is a List(Of T)
' whose IList constructor walks a source list of IT items and asks the subclass's createCache to
' wrap each one. UsbCacheCollection and DriverPackageCacheCollection supply that factory, turning
' IUSB into UsbCache and IDriverPackage into DriverPackageCache. UsbCache copies every value it
' reports from a live IUSB at construction and afterwards answers only from those fields.
' Disposing a collection disposes and removes its items through the shadowed Clear, and list
' equality is handed to DeviceManger.ListEqual.
Namespace Classes
  ''' <summary>
  ''' T is the cached item type. The collection is itself the List(Of T), so callers can add and
  ''' index items directly, but only the shadowed Clear below disposes them.
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  Public MustInherit Class TCacheCollection(Of T) : Inherits System.Collections.Generic.List(Of T) : Implements DALDATOR.Core.INTERFACEs.ITCacheCollection(Of T)

#Region " Public Overrides Function ToString() As String "

    Public Overrides Function ToString() As String
      Return String.Format("Count={0}", Me.Count)
    End Function
#End Region


    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Every element of items must be an IT, or the For Each cast throws. If any source item is
    ''' already disposed, the whole snapshot is abandoned: the shadowed Clear disposes and removes
    ''' the caches made so far, and the constructor returns with an empty list. Example: three items
    ''' where the second is disposed leave Count = 0, not 1.
    ''' </summary>
    Public Sub New(ByVal items As System.Collections.IList)
      MyBase.New()
      For Each Item As DALDATOR.Core.INTERFACEs.IT In items
        If Item.IsDisposed Then Me.Clear( ): Exit Sub
        MyBase.Add(createCache(Item))
      Next
    End Sub

    ''' <summary>
    ''' Set by Dispose(Boolean) and never reset; read through IsDisposed.
    ''' </summary>
    Private _isDisposed As Boolean
    ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IClientBase.IsDisposed
      Get

        Return _isDisposed
      End Get
    End Property

#Region " Destructor "

    ''' <summary>
    ''' Items are cleared only on the first call with disposing True. A call with False only marks
    ''' the collection disposed, because other managed objects may already be finalized then. The
    ''' flag is set in both cases, so every later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

      If Not _isDisposed Then
        If disposing Then

          'DISPOSE MANAGED OBJECTS
          If disposing Then Me.Clear( )
        End If

        'free shared unmanaged resources

      End If

      _isDisposed = True
    End Sub

#Region " IDisposable and Finalize "

    ' Clean up any resources being used.
    Public Sub Dispose() Implements IDisposable.Dispose

      Dispose(True)
      ' Tells the runtime not to finalize this instance, since the disposing path has already done
      ' the cleanup.
      GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region

#Region " Public Shadows Sub Clear( ) "

    ''' <summary>
    ''' Shadows rather than overrides, because List(Of T).Clear is not overridable: a call through a
    ''' List(Of T) or IList reference reaches the base Clear and disposes nothing. Each IDisposable
    ''' item is disposed, then removed. Removing invalidates the running enumerator, so after every
    ''' successful Remove the loop restarts from the first remaining item.
    ''' </summary>
    Public Shadows Sub Clear( )
StartOver:
      For Each Item As T In Me
        If TypeOf Item Is IDisposable Then
          CType ( Item , IDisposable).Dispose ( )
        End If
        If MyBase.Remove ( Item ) Then
          GoTo StartOver
        End If
      Next
      ' Drops anything Remove did not take out; such items were still disposed in the loop above.
      MyBase.Clear( )

    End Sub
#End Region

#Region " abstract Item create "

    ''' <summary>
    ''' Called once per source item by the IList constructor. Implementations cast Item to their own
    ''' interface, so a mismatched source list throws InvalidCastException there.
    ''' </summary>
    Protected MustOverride Function createCache(ByVal Item As DALDATOR.Core.INTERFACEs.IT) As T
#End Region

#Region " Overrides Function equal ( obj ) "

    ''' <summary>
    ''' Any IList argument, whether or not it is a cache collection, goes to DeviceManger.ListEqual.
    ''' Other objects fall back to Object's reference equality, since List(Of T) does not override
    ''' Equals.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If TypeOf obj Is System.Collections.IList Then
        Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ListEqual(Me, CType ( obj , System.Collections.IList))
      Else
        Return MyBase.Equals(obj)
      End If
    End Function
#End Region

#Region " operator equals "

    ''' <summary>
    ''' Only this type on the left and an IList on the right are covered. Both operators go through
    ''' ListEqual, and &lt;&gt; is the negation of =, so the two cannot disagree.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As TCacheCollection(Of T), ByVal obj2 As System.Collections.IList) As Boolean
      Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ListEqual(obj1, obj2)
    End Operator
    Public Shared Operator <>(ByVal obj1 As TCacheCollection(Of T), ByVal obj2 As System.Collections.IList) As Boolean
      Return Not (obj1 = obj2)
    End Operator

#End Region

  End Class
  ''' <summary>
  ''' Frozen copy of an IUSB: every overridden property returns the value read in the constructor
  ''' instead of querying the device or registry again. IsCache reports True, so callers can tell it
  ''' from a live device.
  ''' </summary>
  Public Class UsbCache : Inherits USB
#Region " public Overrides Function ToString() As String "

    Public Overrides Function ToString() As String
      Return String.Format("UsbCache: {0}", MyBase.ToString)
    End Function
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Throws for a null or already disposed source, so a cache always starts from a live object.
    ''' Each getter on usb runs once here, and later changes on the device are not seen.
    ''' </summary>
    Public Sub New(ByVal usb As DALDATOR.Core.INTERFACEs.IUSB)
      If usb Is Nothing Then Throw New ExNullParamException("usb")
      If usb.IsDisposed Then Throw New ObjectDisposedException("usb")
      _deviceDesc = usb.DeviceDesc
      _exists = usb.Exists
      _statusImage = usb.StatusImage
      _statusMessage = usb.StatusMessage
      _driverFileArray = usb.InstalledDriverFileArray
      _driverRegistryArray = usb.InstalledDriverRegistryArray
      _installed = usb.Installed
      _pID = usb.PID
      _presented = usb.Presented
      _registries = usb.Registries
      _sNo = usb.SNo
      _tag = usb.Tag
      _vID = usb.VID
      _activated = usb.Activated
      _devconErrorCode = usb.DevconErrorCode

      CopyNotifications(usb)
      ' Keeps the source's hash code, so a cache and the object it was made from hash alike;
      ' GetHashCode below returns this value.
      _hashCode = usb.GetHashCode
    End Sub

#End Region

#Region " IT "

    ''' <summary>
    ''' Base disposal runs first, then every snapshot field is released. Afterwards the getters
    ''' return Nothing, False or 0.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)


      _deviceDesc = Nothing
      _exists = Nothing
      _statusImage = Nothing
      _statusMessage = Nothing
      _driverFileArray = Nothing
      _driverRegistryArray = Nothing
      _installed = Nothing
      _pID = Nothing
      _presented = Nothing
      _registries = Nothing
      _sNo = Nothing
      _tag = Nothing
      _vID = Nothing
      _activated = Nothing
      _devconErrorCode = Nothing
    End Sub
    Public Overrides ReadOnly Property DeviceDesc() As String
      Get
        Return Me._deviceDesc
      End Get
    End Property
    Public Overrides ReadOnly Property Exists() As Boolean
      Get
        Return Me._exists
      End Get
    End Property
    ''' <summary>
    ''' StatusImage and StatusMessage both ignore considerInfos and return what was captured at
    ''' construction.
    ''' </summary>
    Public Overrides ReadOnly Property StatusImage(Optional ByVal considerInfos As Boolean = False) As System.Drawing.Bitmap
      Get
        Return Me._statusImage
      End Get
    End Property
    Public Overrides ReadOnly Property StatusMessage(Optional ByVal considerInfos As Boolean = False) As String
      Get
        Return Me._statusMessage
      End Get
    End Property
#End Region

#Region " ISupervisedErrorUsb "

    Public Overrides ReadOnly Property InstalledDriverFileArray() As DALDATOR.Core.Classes.DriverFile()
      Get
        Return Me._driverFileArray
      End Get
    End Property
    Public Overrides ReadOnly Property InstalledDriverRegistryArray() As DALDATOR.Core.Classes.DriverRegistry()
      Get
        Return Me._driverRegistryArray
      End Get
    End Property
    Public Overrides ReadOnly Property Installed() As Boolean
      Get
        Return Me._installed
      End Get
    End Property
    Public Overrides ReadOnly Property PID() As String
      Get
        Return Me._pID
      End Get
    End Property
    Public Overrides ReadOnly Property Presented() As Boolean
      Get
        Return Me._presented
      End Get
    End Property
    Public Overrides ReadOnly Property Registries() As UsbRegistries
      Get
        Return Me._registries
      End Get
    End Property
    Public Overrides ReadOnly Property SNo() As String
      Get
        Return Me._sNo
      End Get
    End Property
    ''' <summary>
    ''' The only writable member. A value set here stays on the cache and is not passed to the
    ''' source IUSB.
    ''' </summary>
    Public Overrides Property Tag() As Object
      Get
        Return Me._tag
      End Get
      Set(ByVal value As Object)
        Me._tag = value
      End Set
    End Property
    Public Overrides ReadOnly Property VID() As String
      Get
        Return Me._vID
      End Get
    End Property
#End Region

#Region " ISupervisedErrorUsb "

    Public Overrides ReadOnly Property Activated() As Boolean
      Get
        Return Me._activated
      End Get
    End Property
#End Region

#Region " IsCache readonly = true "

    Public Overrides ReadOnly Property IsCache() As Boolean
      Get
        Return True
      End Get
    End Property
#End Region

#Region " DevConErrorCode "

    Public Overrides ReadOnly Property DevconErrorCode() As Integer
      Get
        Return Me._devconErrorCode
      End Get
    End Property
#End Region

    Public Overrides Function GetHashCode() As Integer

      Return Me._hashCode
    End Function

#Region " Mitglieder "

    Private _deviceDesc As String
    Private _exists As Boolean
    Private _statusImage As System.Drawing.Bitmap
    Private _statusMessage As String
    Private _driverFileArray() As DALDATOR.Core.Classes.DriverFile
    Private _driverRegistryArray() As DALDATOR.Core.Classes.DriverRegistry
    Private _installed As Boolean
    Private _pID As String
    Private _presented As Boolean
    Private _registries As UsbRegistries
    Private _sNo As String
    Private _tag As Object
    Private _vID As String
    Private _activated As Boolean
    Private _hashCode As Integer
    Private _devconErrorCode As Integer
#End Region

  End Class
  Public Class UsbCacheCollection : Inherits TCacheCollection(Of UsbCache)

#Region " public Overrides Function ToString() As String "

    Public Overrides Function ToString() As String
      Return String.Format("UsbCaches: {0}", MyBase.ToString)
    End Function
#End Region

#Region " Constructor "

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' The IUSBCollection is handed to the base constructor as its IList of source items.
    ''' </summary>
    Public Sub New(ByVal usbs As DALDATOR.Core.INTERFACEs.IUSBCollection)
      MyBase.New(usbs)
    End Sub

#End Region

#Region " abstract createCache "

    ''' <summary>
    ''' Each IT from the source collection must be an IUSB; otherwise the cast throws and building
    ''' the collection fails.
    ''' </summary>
    Protected Overrides Function createCache(ByVal Item As DALDATOR.Core.INTERFACEs.IT) As UsbCache
      Return New UsbCache(CType(Item, DALDATOR.Core.INTERFACEs.IUSB))
    End Function

#End Region
  End Class
  Public Class DriverPackageCacheCollection : Inherits TCacheCollection(Of DriverPackageCache)

#Region " public Overrides Function ToString() As String "

    Public Overrides Function ToString() As String
      Return String.Format("DriverCaches: {0}", MyBase.ToString)
    End Function
#End Region

#Region " Constructor "

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal driverPackages As DALDATOR.Core.INTERFACEs.IDriverPackageCollection)
      MyBase.New(driverPackages)
    End Sub

#End Region

#Region " abstract createCache "

    ''' <summary>
    ''' Each source item must be an IDriverPackage, or the cast throws during construction.
    ''' </summary>
    Protected Overrides Function createCache(ByVal Item As DALDATOR.Core.INTERFACEs.IT) As DriverPackageCache
      Return New DriverPackageCache(CType(Item, DALDATOR.Core.INTERFACEs.IDriverPackage))
    End Function

#End Region

  End Class

End Namespace
