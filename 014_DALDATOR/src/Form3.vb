' Declares the class Form3, which defines no members in this file.
Imports DALDATOR.Devices

Public Class Form3

End Class
