' Four fixed palettes that implement IElementColors, each giving a light, a medium and a dark
' color plus a shade pair built from those. ElementColorsSelected and ElementColors map the shade
' pair to their dark and light colors. The two "256" classes map both shade colors to their medium
' color, so their shade pair is one flat color. DarkColor is not an interface member, so code that
' only holds an IElementColors can reach it only through ShadeDarkColor, and only in the first two
' classes.
Imports System.Drawing

Public Class ElementColorsSelected
    Implements IElementColors

    ''' <summary>
    ''' Declared without Implements, so this is visible only through an ElementColorsSelected
    ''' reference.
    ''' </summary>
    Public ReadOnly Property DarkColor() As System.Drawing.Color
        Get
            Return Color.FromArgb(220, 220, 0)
        End Get
    End Property

    Public ReadOnly Property LightColor() As System.Drawing.Color Implements IElementColors.LightColor
        Get
            Return Color.FromArgb(255, 255, 180)
        End Get
    End Property

    Public ReadOnly Property MedColor() As System.Drawing.Color Implements IElementColors.MedColor
        Get
            Return Color.FromArgb(240, 240, 90)
        End Get
    End Property

    ''' <summary>
    ''' Forwards to DarkColor, so changing the value returned there also changes the dark shade.
    ''' ShadeLightColor likewise follows LightColor.
    ''' </summary>
    Public ReadOnly Property ShadeDarkColor() As Color Implements IElementColors.ShadeDarkColor
        Get
            Return Me.DarkColor
        End Get
    End Property

    Public ReadOnly Property ShadeLightColor() As Color Implements IElementColors.ShadeLightColor
        Get
            Return Me.LightColor
        End Get
    End Property
End Class
''' <summary>
''' The same structure as ElementColorsSelected, with red and green equal and blue at 255 in every
''' value, so all three colors are pale blue tones.
''' </summary>
Public Class ElementColors

    Implements IElementColors

    Public ReadOnly Property LightColor() As System.Drawing.Color Implements IElementColors.LightColor
        Get
            Return Color.FromArgb(245, 245, 255)
        End Get
    End Property
    Public ReadOnly Property MedColor() As System.Drawing.Color Implements IElementColors.MedColor
        Get
            Return Color.FromArgb(216, 216, 255)
        End Get
    End Property
    Public ReadOnly Property DarkColor() As System.Drawing.Color
        Get
            Return Color.FromArgb(190, 190, 255)
        End Get
    End Property
    Public ReadOnly Property ShadeDarkColor() As Color Implements IElementColors.ShadeDarkColor
        Get
            Return Me.DarkColor
        End Get
    End Property
    Public ReadOnly Property ShadeLightColor() As Color Implements IElementColors.ShadeLightColor
        Get
            Return Me.LightColor
        End Get
    End Property
End Class
''' <summary>
''' Both shade properties return MedColor (Yellow), so the shade pair is a single color. LightColor
''' and DarkColor are not used by the shade pair.
''' </summary>
Public Class ElementColorsSelected256

    Implements IElementColors

    Public ReadOnly Property LightColor() As System.Drawing.Color Implements IElementColors.LightColor
        Get
            ' Taken from the system ControlLight color, so it follows the current Windows color
            ' scheme rather than a fixed RGB value.
            Return System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLight)

        End Get
    End Property
    Public ReadOnly Property MedColor() As System.Drawing.Color Implements IElementColors.MedColor
        Get
            Return Color.Yellow
        End Get
    End Property
    Public ReadOnly Property DarkColor() As System.Drawing.Color
        Get
            Return Color.Olive
        End Get
    End Property
    Public ReadOnly Property ShadeDarkColor() As Color Implements IElementColors.ShadeDarkColor
        Get
            Return Me.MedColor
        End Get
    End Property
    Public ReadOnly Property ShadeLightColor() As Color Implements IElementColors.ShadeLightColor
        Get
            Return Me.MedColor
        End Get
    End Property
End Class
''' <summary>
''' Light and medium are both the system ControlLight color, and both shade properties return
''' MedColor. Only DarkColor (Olive) is fixed, and it is not reachable through the interface.
''' </summary>
Public Class ElementColors256

    Implements IElementColors


    Public ReadOnly Property LightColor() As System.Drawing.Color Implements IElementColors.LightColor
        Get
            Return System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLight)
        End Get
    End Property
    Public ReadOnly Property MedColor() As System.Drawing.Color Implements IElementColors.MedColor
        Get
            Return System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLight)
        End Get
    End Property
    Public ReadOnly Property DarkColor() As System.Drawing.Color
        Get
            Return Color.Olive
        End Get
    End Property
    Public ReadOnly Property ShadeDarkColor() As Color Implements IElementColors.ShadeDarkColor
        Get
            Return Me.MedColor
        End Get
    End Property
    Public ReadOnly Property ShadeLightColor() As Color Implements IElementColors.ShadeLightColor
        Get
            Return Me.MedColor
        End Get
    End Property
End Class
