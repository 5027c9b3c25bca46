' Exposes four configuration sub-items of a VarDefinition as typed label settings, converting the
' stored values to and from Boolean, Font and ContentAlignment. The constructor looks up the
' sub-items once, and each property reads or writes them directly on every access.
Option Explicit On

Imports System.Drawing
Imports FENVEVIK.VisualScribe.Engine

Friend Class LabelInfo

    Private moText As CustomProperty
    Private moFont As CustomProperty
    Private moUnderline As CustomProperty
    Private moAlign As CustomProperty


    Public Sub New(ByVal voVarDef As VarDefinition)
        moText = voVarDef.Configuration.SubItem("TEXT")
        moUnderline = voVarDef.Configuration.SubItem("UNDERLINE")
        moAlign = voVarDef.Configuration.SubItem("ALIGN")
        moFont = voVarDef.Configuration.SubItem("FONT")
    End Sub

    Public Property Underline() As Boolean
        Get
            ' Val reads only a leading number, so an empty or non-numeric value gives 0 and reads
            ' as False.
            Return (Val(moUnderline.Value("Value")) <> 0)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                moUnderline.Value("Value") = 1
            Else
                moUnderline.Value("Value") = 0
            End If
        End Set
    End Property

    Public Property Font() As System.Drawing.Font
        Get
            Try
                ' Family, Size and Style are stored separately and combined here; any failure,
                ' such as an unknown family name, yields Nothing instead of an exception.
                Return New Font(New FontFamily(moFont.Value("Family")), CSng(Val(moFont.Value("Size"))), CType(Val(moFont.Value("Style")), FontStyle))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Font)
            moFont.Value("Family") = value.FontFamily.Name
            moFont.Value("Size") = value.Size
            moFont.Value("Style") = CInt(value.Style)
        End Set
    End Property

    Public Property Alignment() As ContentAlignment
        Get
            Dim lnAlign As Integer = CInt(Val(moAlign.Value("Value")))
            ' A stored 0, which also covers empty or non-numeric text, falls back to TopLeft; any
            ' other number is returned unchanged as the alignment.
            If lnAlign = 0 Then
                Return ContentAlignment.TopLeft
            Else
                Return lnAlign
            End If
        End Get
        Set(ByVal value As ContentAlignment)
            moAlign.Value("Value") = value
        End Set
    End Property

End Class
