Namespace Global.FENVEVIK.VisualScribe.Extensions.FENVEVIKCommon

    ' Names shared by the FENVEVIK extensions for their settings.
    Friend Module modFENVEVIKCommon

        ' The root that every extension setting name starts with.
        Public Const msFENVEVIKHelperRoot As String = "FENVEVIK.VisualScribe.Extensions"

        ' Gives a setting name as the start of a member name, e.g. "A.B" gives "A.B.".
        Public Function MemberStr(ByVal vsName As String) As String
            Return vsName & "."
        End Function

    End Module

End Namespace
