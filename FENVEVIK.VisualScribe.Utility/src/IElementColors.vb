' Supplies four read-only colors: one medium, one light and two shade tones.
Imports System.Drawing

Public Interface IElementColors
    ReadOnly Property ShadeLightColor() As Color
    ReadOnly Property MedColor() As Color
    ReadOnly Property LightColor() As Color
    ReadOnly Property ShadeDarkColor() As Color
End Interface
