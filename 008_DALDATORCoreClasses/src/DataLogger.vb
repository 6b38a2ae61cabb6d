' Exposes PointStreamViewerDataLogger under the name DataLogger, adding no members of its own.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.INTERFACEs

Public Class DataLogger
    Inherits PointStreamViewerDataLogger
End Class
