' Resolves an interface registry key from its parent USB key. The parent's ParentIdPrefix value
' selects the subkey of a fixed interface path whose name contains it. The base gets an empty key
' because HKey is overridden and recomputed, with fresh registry reads, on every access.
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
Public Class TisRegistryM0x
    Inherits UsbRegistry

    Public Sub New(ByVal hkey_usb As String, ByVal hkey_usb_M0X As String)
        MyBase.New("")
        _hkey_usb = hkey_usb
        _hkey_usb_M0X = hkey_usb_M0X
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _hkey_usb = Nothing
        _hkey_usb_M0X = Nothing
    End Sub

    Public Overrides ReadOnly Property HKey() As String
        Get
            Return getHKey_M0X(_hkey_usb_M0X, sNo_M0X)
        End Get
    End Property

    Public ReadOnly Property sNo_M0X() As String
        Get
            Return RegistryEx.GetValue(_hkey_usb, "ParentIdPrefix")
        End Get
    End Property

#Region " Private "

    Private _hkey_usb As String
    Private _hkey_usb_M0X As String

    Private Function getHKey_M0X(ByVal hkey_usb_M0X As String, ByVal sParentIdPrefix As String) As String
        ' Example: prefix 7&1a2b&0 and subkey 7&1a2b&0&0000 yield <interface path>\7&1a2b&0&0000.
        ' The first containing subkey in enumeration order wins, matched case-sensitively.
        If Not String.IsNullOrEmpty(sParentIdPrefix) Then
            For Each sub_reg_m0x As String In RegistryEx.GetSubRegNames(hkey_usb_M0X)
                If Not String.IsNullOrEmpty(sub_reg_m0x) Then
                    If sub_reg_m0x.Contains(sParentIdPrefix) Then
                        Return String.Format("{0}\{1}", hkey_usb_M0X, sub_reg_m0x)
                    End If
                End If
            Next
        End If
        ' Nothing when the prefix is empty or no subkey matches.
        Return Nothing
    End Function

#End Region

End Class
End Namespace
