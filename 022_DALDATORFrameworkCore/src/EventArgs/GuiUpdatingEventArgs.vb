Option Explicit On
Option Strict On
Option Infer On

Imports DALDATOR.Framework.Core.Classes

Namespace EventArgs

  ''' <summary>
  ''' EventArgs for all gui updating events
  ''' </summary>
  <DebuggerNonUserCode(), DebuggerDisplay("{ToString}")> _
  Public Class GuiUpdatingEventArgs
    Inherits System.EventArgs

    Private _vUpdatingElement As Object
    Private _vCauser As Object, _ve As Object
    Private _vAsync As Boolean

    ''' <summary>
    ''' The updating element is not a constructor argument. It stays Nothing until
    ''' SetUpdatingElement is called.
    ''' </summary>
    Public Sub New(ByVal vCauser As Object, ByVal e As Object, ByVal vAsync As Boolean)
      _vCauser = vCauser
      _ve = e
      _vAsync = vAsync
    End Sub

    ''' <summary>
    ''' Set updating Element
    ''' </summary>
    Public Sub SetUpdatingElement(ByVal value As Object)
      _vUpdatingElement = value
    End Sub


    ''' <summary>
    ''' The element needs to be updated
    ''' </summary>
    Public ReadOnly Property Element() As Object
      Get
        Return _vUpdatingElement
      End Get
    End Property
    ''' <summary>
    ''' Update element is empty or nothing
    ''' </summary>
    Public ReadOnly Property IsNullOrEmpty() As Boolean
      Get
        ' Emptiness is whatever Basics.IsNullOrEmptyObject decides for the element.
        Return Basics.IsNullOrEmptyObject(_vUpdatingElement)
      End Get
    End Property

    Public ReadOnly Property IsNotNullOrEmpty() As Boolean
      Get
        Return Basics.IsNotNullOrEmptyObject(_vUpdatingElement)
      End Get
    End Property

    ''' <summary>
    ''' Causer of the GuiUpdatingMessage
    ''' </summary>
    Public ReadOnly Property Causer() As Object
      Get
        Return _vCauser
      End Get
    End Property

    ''' <summary>
    ''' Additional parameter
    ''' </summary>
    Public ReadOnly Property e() As Object
      Get
        Return _ve
      End Get
    End Property

    ''' <summary>
    ''' Async Gui Update
    ''' </summary>
    Friend ReadOnly Property Async() As Boolean
      Get
        ' Friend, so visible only inside this assembly; ToString shows it.
        Return _vAsync
      End Get
    End Property

    Public Overrides Function ToString() As String
      Dim strCausername = "null"
      ' Any Causer is shown through its own ToString; the debugger display uses this method.
      If (Causer IsNot Nothing) Then strCausername = Causer.ToString

      Dim strE = "null"
      If (e IsNot Nothing) Then strE = e.ToString

      Dim ssAsyncString As String = "Sync"
      If Async Then ssAsyncString = "Async"

      ' For a sync update with Causer and e both Nothing this gives Sync {Causer="null"; e=null}.
      Return ssAsyncString & " {" & String.Format("Causer=""{0}""; e={1}", strCausername, strE) & "}"
    End Function

  End Class

End Namespace
