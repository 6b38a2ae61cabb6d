' Single read-only System.Drawing Bitmap that serves as a tool's image.
Imports System.Drawing

Namespace INTERFACEs

    Public Interface IToolImageProperty

        ReadOnly Property Image() As Bitmap

    End Interface

End Namespace
