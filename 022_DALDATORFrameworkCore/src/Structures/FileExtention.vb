' Describes a file type for open and save dialogs as a FileExtention enum member, a description,
' and the filter and display strings built from them. Each constructor maps its input to the enum
' through FileEx. When that gives Unknown or All, the first two constructors build the filter and
' display text from the raw extension and cache them. Filter and DisplayText return a cached
' string first and otherwise build one from the enum member's name.
Imports System.IO
Imports DALDATOR.Framework.Core.Classes

Namespace Structures
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure FileExtention

    Public Sub New(ByVal file As String)
        Me._Extention = FileEx.GetFileExtention(file)
        ' The description is the file name without its extension. For example, data\log.xyz gives
        ' log, and if it maps to Unknown the filter is log (*.xyz)|*.xyz.
        Me._Description = Path.GetFileNameWithoutExtension(file)

        Select Case Me._Extention
            Case DALDATOR.Framework.Core.Enums.FileExtention.Unknown, DALDATOR.Framework.Core.Enums.FileExtention.All
                Dim ext = Path.GetExtension(file)
                If String.IsNullOrEmpty(ext) Then
                    ' Without an extension nothing is cached, so Filter falls back to an empty
                    ' string for Unknown or to All|*.* for All.
                    Exit Sub
                Else
                    ext = ext.Replace(".", Nothing)
                End If
                Me._FileFilter_ctr = String.Format("{0} (*.{1})|*.{1}", Me.Description, ext)
                Me._DisplayText_ctr = String.Format("{0} (*.{1})", Me.Description, ext)
            Case Else

        End Select

    End Sub

    Public Sub New(ByVal extention As String, ByVal description As String)
        Dim vExtention As DALDATOR.Framework.Core.Enums.FileExtention = FileEx.GetFileExtention(extention)
        Dim vDescription As String = description

        Me._Extention = vExtention
        Me._Description = vDescription

        Select Case vExtention
            Case DALDATOR.Framework.Core.Enums.FileExtention.Unknown, DALDATOR.Framework.Core.Enums.FileExtention.All
                Dim ext As String = extention
                ' Input starting with a dot is taken as the extension itself. Anything else is
                ' read as a file name, so a bare xyz yields no extension and the constructor
                ' exits.
                If extention.StartsWith(".") Then
                    ext = ext
                Else
                    ext = Path.GetExtension(extention)
                End If
                If String.IsNullOrEmpty(ext) Then Exit Sub
                ' Mid$ is one-based, so this drops only the leading dot: .xyz becomes xyz.
                If ext.StartsWith(".") Then ext = Mid$(ext, 2, ext.Length - 1)
                Me._FileFilter_ctr = String.Format("{0} (*.{1})|*.{1}", Me.Description, ext)
                Me._DisplayText_ctr = String.Format("{0} (*.{1})", Me.Description, ext)
            Case Else

        End Select

    End Sub

    Public Sub New(ByVal vExtention As DALDATOR.Framework.Core.Enums.FileExtention, ByVal vDescription As String)
        Me._Extention = vExtention
        Me._Description = vDescription
    End Sub

    Public Function ReplaceFileExtension(ByVal file As String) As String
        ' The enum member's name is passed as the new extension text.
        Return FileEx.ReplaceExtension(file, Me.Extention.ToString)
    End Function

    ''' <summary>
    ''' ReadOnly fields can be set only in the constructors, so an instance never changes after
    ''' creation.
    ''' </summary>
    Friend ReadOnly _Extention As DALDATOR.Framework.Core.Enums.FileExtention
    Friend ReadOnly _Description As String

    Friend ReadOnly _FileFilter_ctr As String
    Friend ReadOnly _DisplayText_ctr As String
    Public ReadOnly Property Description() As String
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return Me._Description
        End Get
    End Property
    Public ReadOnly Property Extention() As DALDATOR.Framework.Core.Enums.FileExtention
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return Me._Extention
        End Get
    End Property
    Public ReadOnly Property Filter() As String
        Get
            If Not String.IsNullOrEmpty(_FileFilter_ctr) Then
                Return _FileFilter_ctr
            ElseIf Extention = DALDATOR.Framework.Core.Enums.FileExtention.Unknown Then
                Return String.Empty
            ElseIf Extention = DALDATOR.Framework.Core.Enums.FileExtention.All Then
                Return "All|*.*"
            Else
                Return String.Format("{0} (*.{1})|*.{1}", Description, Extention)
            End If
        End Get
    End Property
    Public ReadOnly Property DisplayText() As String
        Get
            If Not String.IsNullOrEmpty(_DisplayText_ctr) Then
                Return _DisplayText_ctr
            ElseIf Extention = DALDATOR.Framework.Core.Enums.FileExtention.Unknown Then
                Return String.Empty
            ElseIf Extention = DALDATOR.Framework.Core.Enums.FileExtention.All Then
                ' Unlike Filter, the All member has no display text of its own.
                Return String.Empty
            Else
                Return String.Format("{0} (*.{1})", Description, Extention.ToString)
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayText
    End Function

End Structure
End Namespace
