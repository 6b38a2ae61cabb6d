' Empty class with no members.
Namespace Classes

Public Class Unzipper

End Class

End Namespace
