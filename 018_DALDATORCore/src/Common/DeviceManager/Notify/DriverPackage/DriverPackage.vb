' Defines three abstract driver-package notices, each derived from the one before. Their
' NotifyEnabled tests decide whether a package is missing, has incomplete driver files, or has a
' mismatched provider, version or date. Each override first runs the base chain. A base level
' whose condition held leaves _bGenericNotifyEnabled True, and each deeper level then returns
' False, so a derived level reports only when no base condition held. The constructor flags choose
' whether the notice covers OEM packages, setup packages or neither, and IsOtherKind repeats that
' filter for the derived levels.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports System.IO

Namespace Common.DeviceManager.Notify.DriverPackage

    Public Module DriverPackage

        Public MustInherit Class DriverPackageNotFound : Inherits Classes.TNotifyData

            ''' <summary>
            ''' Set once by the constructor. OEM takes precedence: when both flags are True, only
            ''' the OEM test applies.
            ''' </summary>
            Dim _isSetupPackage As Boolean
            Dim _isOemPackage As Boolean

            Sub New(isSetupPackage As Boolean, isOemPackage As Boolean, type As TNotifyType, owner As TNotifyOwner, notify As TNotify, influencedNodeArray As TNotifyOwner(), canFindSolution As Boolean)
                MyBase.New(type, owner, notify, influencedNodeArray, canFindSolution)
                _isOemPackage = isOemPackage
                _isSetupPackage = isSetupPackage
            End Sub

            ''' <summary>
            ''' True when the package is not of this notice's kind: not OEM for an OEM notice, else not
            ''' a setup package for a setup notice.
            ''' </summary>
            Protected Function IsOtherKind(drv As IDriverPackage) As Boolean
                Return (_isOemPackage AndAlso drv.IsOemPackage = False) OrElse (_isOemPackage = False AndAlso _isSetupPackage AndAlso drv.IsSetupPackage = False)
            End Function

            ''' <summary>
            ''' Reports a package as not found. For OEM or setup notices, packages of another kind
            ''' are ignored. A setup package whose file is absent on disk counts as not found even
            ''' when the package object is not empty.
            ''' </summary>
            Overrides Function NotifyEnabled(sender As Object) As Boolean

                ' The returned value is ignored here. Only the base call's effect on
                ' _bGenericNotifyEnabled is used.
                MyBase.NotifyEnabled(sender)

                ' This return sits outside the Try, so the Finally does not run and the flag stays
                ' True for the next level up.
                If _bGenericNotifyEnabled Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    If _isOemPackage Then
                        If drv.IsOemPackage = False Then
                            Return False
                        End If
                    ElseIf _isSetupPackage Then
                        If drv.IsSetupPackage = False Then
                            Return False
                        End If
                        ' Example: a setup notice and a setup package whose
                        ' SetupPackageFullFilename does not exist on disk return True before
                        ' IsEmpty is checked.
                        If File.Exists(drv.SetupPackageFullFilename) = False Then
                            Return True
                        End If
                    End If
                    ' For a notice that is neither OEM nor setup, this is the only test applied.
                    If drv.IsEmpty Then
                        Return True
                    End If
                    Return False
                Finally
                    ' Runs on each exit from the Try and copies the function-name result variable
                    ' into the shared flag, which the next override reads after its MyBase call.
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function

        End Class

        ''' <summary>
        ''' Reports missing driver-file parts, but only for packages of this notice's kind that the
        ''' not-found level did not already claim.
        ''' </summary>
        Public MustInherit Class DriverPackageMissingInfFilePart : Inherits DriverPackageNotFound

            Sub New(isSetupPackage As Boolean, isOemPackage As Boolean, type As TNotifyType, owner As TNotifyOwner, notify As TNotify, influencedNodeArray As TNotifyOwner(), canFindSolution As Boolean)
                MyBase.New(isSetupPackage, isOemPackage, type, owner, notify, influencedNodeArray, canFindSolution)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean

                MyBase.NotifyEnabled(sender)

                If _bGenericNotifyEnabled Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    If IsOtherKind(drv) Then
                        Return False
                    End If
                    ' Example: a package expecting 3 driver files but listing 2 is reported at
                    ' once, before any file's existence is checked.
                    If drv.DriverFiles.Count <> drv.ExpectedDriverFileCount Then
                        Return True
                    End If
                    ' When the counts match, a single missing file is enough to report. An empty
                    ' list with an expected count of 0 yields False.
                    For Each f As IDriverFile In drv.DriverFiles
                        If f.Exists = False Then
                            Return True
                        End If
                    Next
                    Return False
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function

        End Class

        ''' <summary>
        ''' The last generic level. It reports a provider, version or date mismatch only when the
        ''' package was neither missing nor incomplete.
        ''' </summary>
        Public MustInherit Class DriverPackageUsingDifferentInfFiles : Inherits DriverPackageMissingInfFilePart

            Sub New(isSetupPackage As Boolean, isOemPackage As Boolean, type As TNotifyType, owner As TNotifyOwner, notify As TNotify, influencedNodeArray As TNotifyOwner(), canFindSolution As Boolean)
                MyBase.New(isSetupPackage, isOemPackage, type, owner, notify, influencedNodeArray, canFindSolution)
            End Sub

            Overrides Function NotifyEnabled(sender As Object) As Boolean

                MyBase.NotifyEnabled(sender)

                If _bGenericNotifyEnabled Then
                    Return False
                End If

                Try
                    If TypeOf sender Is IDriverPackage = False Then
                        Return False
                    End If
                    Dim drv As IDriverPackage = sender
                    If IsOtherKind(drv) Then
                        Return False
                    End If
                    ' Casts the same sender again, so this is the same object as drv.
                    If DirectCast(sender, IDriverPackage).ProviderOrVersionOrDateMismatched Then
                        Return True
                    End If
                    Return False
                Finally
                    _bGenericNotifyEnabled = NotifyEnabled
                End Try
            End Function

        End Class

    End Module

End Namespace
