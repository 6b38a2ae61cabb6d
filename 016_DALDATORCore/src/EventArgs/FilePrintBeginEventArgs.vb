' Cancelable event data raised before printing. It carries the print dialog, the document, the
' fast and previewed flags and the PrintAction, all fixed at construction. A handler can cancel
' through the inherited Cancel, or hand back the bitmaps to print by calling SetPrintImageArray.
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports System.Drawing.Printing

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FilePrintBeginEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Friend _PrintDialog As PrintDialog
    Friend _PrintDocument As PrintDocument
    Friend _PrintImageArray() As System.Drawing.Bitmap
    Friend _PrintFast As Boolean
    Friend _PrintPreviewed As Boolean
    Friend _PrintAction As PrintAction

    Public Sub New(ByVal printDialog As PrintDialog, ByVal printDocument As PrintDocument, ByVal printFast As Boolean, ByVal printPreviewed As Boolean, ByVal printAction As PrintAction)
        _PrintDialog = printDialog
        _PrintDocument = printDocument
        _PrintFast = printFast
        _PrintPreviewed = printPreviewed
        _PrintAction = printAction
    End Sub

    ''' <summary>
    ''' The array reference is stored as given, so changes to the caller's array after this call are
    ''' visible through PrintImageArray.
    ''' </summary>
    Public Sub SetPrintImageArray(ByVal printImageArray() As System.Drawing.Bitmap)
        _PrintImageArray = printImageArray
    End Sub
    Public ReadOnly Property PrintImageArray() As System.Drawing.Bitmap()
        Get
            Return _PrintImageArray
        End Get
    End Property
    Public ReadOnly Property PrintDialog() As PrintDialog
        Get
            Return _PrintDialog
        End Get
    End Property
    Public ReadOnly Property PrintDocument() As PrintDocument
        Get
            Return _PrintDocument
        End Get
    End Property
    Public ReadOnly Property PrintFast() As Boolean
        Get
            Return _PrintFast
        End Get
    End Property
    Public ReadOnly Property PrintPreviewed() As Boolean
        Get
            Return _PrintPreviewed
        End Get
    End Property
    Public ReadOnly Property PrintAction() As PrintAction
        Get
            Return _PrintAction
        End Get
    End Property
    ''' <summary>
    ''' Returns the document's DefaultPageSettings, or Nothing when no PrintDocument was supplied,
    ''' instead of throwing.
    ''' </summary>
    Public ReadOnly Property PageSettings() As PageSettings
        Get
            If (_PrintDocument Is Nothing) Then
                Return Nothing
            Else
                Return _PrintDocument.DefaultPageSettings
            End If
        End Get
    End Property
End Class
End Namespace
