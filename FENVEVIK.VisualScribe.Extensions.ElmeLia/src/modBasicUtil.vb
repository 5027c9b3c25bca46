Imports FENVEVIK.VisualScribe.Extensions.FENVEVIKCommon
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.Xml.XPath

Partial Module modBasic

    Public Const ElmeLiaName As String = "ElmeLia"

    Public Function ElmeLiaModuleName() As String

        'Return a friendly version of the module 
        'name used in resource lookup

        Const RES_MODULE_NAME As String = "ElmeLia"

        Return RES_MODULE_NAME

    End Function

    Public Function ElmeLiaParsersEditLangSetting() As String

        ' No separator is inserted here, so any dot between the root and "ElmeLia.Path" must
        ' come from the result of MemberStr.
        ElmeLiaParsersEditLangSetting = MemberStr(msFENVEVIKHelperRoot) & "ElmeLia.Path"

    End Function


End Module
