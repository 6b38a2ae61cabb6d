' Wraps an existing driver package as a cache entry that reports IsCache as True and keeps the
' hash code of the package it was built from. EqualsT compares the cache with another package in
' stages, and any failed stage returns False at once. The stages are file count, per-index
' metadata, a matching null pattern of files, the frozen hash code, the INF paths, and finally
' notifyCollectionEqual.
Option Explicit On
Option Strict On


Namespace Classes
    Public Class DriverPackageCache
        Inherits DriverPackage


        Private _hashCode As Integer


        Public Overrides Function ToString() As String
            Return String.Format("DriverPackageCache: {0}", MyBase.ToString)
        End Function
        Public Sub New(ByVal driverPackage As INTERFACEs.IDriverPackage)
            MyBase.New(driverPackage)
            ' The hash is taken once, here, and GetHashCode only ever returns it, so the cache
            ' hashes like its source package even if this object's own state changes later.
            _hashCode = driverPackage.GetHashCode
        End Sub


        Public Overrides Function EqualsT(ByVal Obj As Object) As Boolean
            Dim varDriverPackage As INTERFACEs.IDriverPackage = Nothing
            If TypeOf Obj Is INTERFACEs.IDriverPackage Then
                varDriverPackage = CType(Obj, INTERFACEs.IDriverPackage)
            Else
                If varDriverPackage Is Nothing Then
                    Return False
                Else
                    Throw New ArgumentException
                End If
            End If
            If varDriverPackage.DriverFiles Is Nothing Then Return False
            If DriverFiles Is Nothing Then Return False
            ' Files are compared by position in the loops below, so the counts must match first;
            ' two empty lists skip every loop and go straight to the hash check.
            If varDriverPackage.DriverFiles.Count <> DriverFiles.Count Then Return False

            'Metadata
            For IX As Integer = 0 To DriverFiles.Count - 1
                ' Each source file is checked against the cached file at the same index, so
                ' Provider, DriverDate and DriverVersion must match pairwise.
                Dim varDriverFileSource As Classes.DriverFile = CType(DriverFiles.Item(IX), Classes.DriverFile)
                Dim varDriverFileCache As Classes.DriverFile = CType(varDriverPackage.DriverFiles.Item(IX), Classes.DriverFile)
                    If varDriverFileSource.Provider <> varDriverFileCache.Provider Then Return False
                    If varDriverFileSource.DriverDate <> varDriverFileCache.DriverDate Then Return False
                    If varDriverFileSource.DriverVersion <> varDriverFileCache.DriverVersion Then Return False
            Next


            'Files
            For IX As Integer = 0 To DriverFiles.Count - 1
                Dim varObjA As INTERFACEs.IDriverFile = DriverFiles.Item(IX)
                Dim varObjB As INTERFACEs.IDriverFile = varDriverPackage.DriverFiles.Item(IX)
                If varObjA Is Nothing AndAlso varObjB Is Nothing Then
                ElseIf varObjA Is Nothing AndAlso varObjB IsNot Nothing Then
                    Return False
                ElseIf varObjA IsNot Nothing AndAlso varObjB Is Nothing Then
                    Return False
                End If
            Next

            ' A cache built from this very package carries the same stored hash and passes this
            ' check; any other package must produce an equal GetHashCode to get past it.
            If Me.GetHashCode <> CType(varDriverPackage, INTERFACEs.IDriverPackage).GetHashCode Then
                Return False
            End If

            'Paths
            For IX As Integer = 0 To DriverFiles.Count - 1
                Dim varObjA As INTERFACEs.IDriverFile = DriverFiles.Item(IX)
                Dim varObjB As INTERFACEs.IDriverFile = varDriverPackage.DriverFiles.Item(IX)
                ' Each INF path must match the other package's path at the same index, so the same
                ' files in a different order count as unequal.
                If varObjA.infFilefullname <> varObjB.infFilefullname Then
                    Return False
                End If
            Next
            ' The last check hands Obj, viewed as INTERFACEs.IT, to notifyCollectionEqual; only if
            ' that also agrees is the package equal.
            If notifyCollectionEqual(CType(Obj, INTERFACEs.IT)) = False Then Return False
            Return True
        End Function
        Public Overrides ReadOnly Property IsCache As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function GetHashCode() As Integer
            Return _hashCode
        End Function

    End Class


End Namespace
