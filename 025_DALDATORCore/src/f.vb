''' <summary>
''' Generic delegate that takes no arguments and returns TResult, with a fixed label for the
''' debugger display.
''' </summary>
<System.Diagnostics.DebuggerDisplay("<generated method>", Type:="<generated method>")>
Friend Delegate Function f(Of TResult)() As TResult
