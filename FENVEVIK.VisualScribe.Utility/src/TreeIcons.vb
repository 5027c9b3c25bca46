Imports System.Windows.Forms

''' <summary>
''' Holds the icons of the library tree. The designer image stream is not shipped, so the list is
''' filled here with one plain 16x16 glyph per index (12 in all, as the forms index up to 11).
''' </summary>
Public Class TreeIcons
    Inherits UserControl

    Public Enum ImageIndex
        Project
        Libraries
        LibrariesSelected
        Library
        LibrarySelected
        Templates
        TemplatesSelected
        ProjectProperties
        PropertyDef
        PredefProperties
        Template
    End Enum

    Private mimlIcons As New ImageList

    Public Sub New()
        MyBase.New()
        Dim oColor As Color
        For Each oColor In New Color() {Color.SteelBlue, Color.Goldenrod, Color.Gold, Color.SaddleBrown, Color.Peru, _
                                        Color.SeaGreen, Color.MediumSeaGreen, Color.SlateBlue, Color.MediumPurple, _
                                        Color.Teal, Color.RoyalBlue, Color.Orange}
            Dim oBmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(oBmp)
                g.FillRectangle(New SolidBrush(oColor), 2, 2, 12, 12)
                g.DrawRectangle(Pens.Black, 2, 2, 11, 11)
            End Using
            mimlIcons.Images.Add(oBmp)
        Next
    End Sub

    Public ReadOnly Property ImageList() As ImageList
        Get
            Return mimlIcons
        End Get
    End Property
End Class

''' <summary>
''' Images added to a shared ImageList under a key, so plug-ins can find the index of an image
''' they added before.
''' </summary>
Public Class ImageReference
    Private moImageList As ImageList

    Public Sub New(ByVal voImageList As ImageList)
        moImageList = voImageList
    End Sub

    Public ReadOnly Property ImageList() As ImageList
        Get
            Return moImageList
        End Get
    End Property

    Public Function Contains(ByVal vsKey As String) As Boolean
        Return moImageList.Images.ContainsKey(vsKey)
    End Function

    Public Sub Add(ByVal voImage As Image, ByVal vsKey As String)
        moImageList.Images.Add(vsKey, voImage)
    End Sub

    ''' <summary>-1 (no image) for a key never added.</summary>
    Public Function ImageIndex(ByVal vsKey As String) As Integer
        Return moImageList.Images.IndexOfKey(vsKey)
    End Function
End Class
