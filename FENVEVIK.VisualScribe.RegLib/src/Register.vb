' Keeps a registry of libraries, each a LIB element with Key and Path attributes under a LIBRARIES
' root, in an XML file loaded once by the constructor. Lookups go through a Collection cache built
' from the DOM and keyed by Key. AddLibrary, LibRegItem.Remove and fSave change the DOM, write the
' whole file and drop the cache, so the next lookup rebuilds it.
Option Compare Text
Option Explicit On
Option Strict On
Public Class Register

    Private moXML As New Xml.XmlDocument
    Private moRoot As Xml.XmlNode
    Private msFile As String
    Private mcolLibs As Collection

    Public Sub New()
        Try
            Dim asPath = System.IO.Path.GetDirectoryName(GetType(Register).Assembly.Location)
            ' The file beside the assembly wins, and the subdirectory copy is used only when that
            ' file is absent. If neither exists, msFile keeps the first path, so a later save
            ' creates the file there.
            msFile = asPath & "\Libraries.xml"

            If Not System.IO.File.Exists(msFile) Then
                'Check for a subdirectory
                Dim asPossiblePath As String = asPath & "\Visual Scribe Components\Libraries.xml"
                If System.IO.File.Exists(asPossiblePath) Then
                    msFile = asPossiblePath
                End If
            End If

            ' Only a missing file falls back to an empty document; other load failures still leave
            ' the constructor as exceptions.
            moXML.Load(msFile)
        Catch eFNF As System.IO.FileNotFoundException
            moXML = New Xml.XmlDocument
        End Try
        moRoot = moXML.SelectSingleNode("LIBRARIES")
        If moRoot Is Nothing Then
            moRoot = moXML.CreateElement("LIBRARIES")
            moXML.AppendChild(moRoot)
        End If
    End Sub

    Public Function GetLibraryInfo(ByVal vsLibraryKey As String) As LibRegItem
        ' Any failure yields Nothing and is swallowed, including an unknown key or a duplicate Key
        ' met while the cache is built.
        Try
            If mcolLibs Is Nothing Then
                mcolLibs = GetLibraries()
            End If
            GetLibraryInfo = CType(mcolLibs.Item(vsLibraryKey), LibRegItem)
        Catch
        End Try
    End Function

    Public Function AddLibrary(ByVal vsLibraryKey As String, ByVal vsFileName As String) As LibRegItem

        Dim loItem As LibRegItem
        loItem = GetLibraryInfo(vsLibraryKey)
        ' Remove saves the file first, and then a fresh node is appended, so a re-added key moves
        ' to the end of the list.
        If Not loItem Is Nothing Then
            loItem.Remove()
        End If
        Dim loNode As Xml.XmlNode = modXML.AddUniqueNode(moRoot, "LIB", "Key", vsLibraryKey)
        modXML.SetAttribute(loNode, "Path", vsFileName)
        fSave()
        mcolLibs = Nothing
        Return New LibRegItem(loNode, Me)

    End Function

    Public Function GetLibraries() As Collection
        Dim colReturn As New Collection
        Dim loItem As LibRegItem
        Dim loNodeList As Xml.XmlNodeList = moRoot.SelectNodes("LIB")
        Dim loNode As Xml.XmlNode
        For Each loNode In loNodeList
            loItem = New LibRegItem(loNode, Me)
            colReturn.Add(loItem, loItem.LibraryName)
        Next
        Return colReturn
    End Function

    Friend Sub fSave()
        moXML.Save(msFile)
        mcolLibs = Nothing
    End Sub

End Class
Public Class LibRegItem

    ''' <summary>
    ''' Copied from the node when the item is built; later edits to the node's attributes do not
    ''' show here.
    ''' </summary>
    Public ReadOnly Path As String
    Public ReadOnly LibraryName As String

    Private moXML As Xml.XmlNode
    Private moRegister As Register

    Friend Sub New(ByVal voXML As Xml.XmlNode, ByVal voRegister As Register)
        Path = modXML.GetAttribute(voXML, "Path")
        LibraryName = modXML.GetAttribute(voXML, "Key")
        moXML = voXML
        moRegister = voRegister
    End Sub

    Public Sub Remove()
        If moXML IsNot Nothing Then
            If moXML.ParentNode IsNot Nothing Then
                moXML.ParentNode.RemoveChild(moXML)
                ' Clearing the reference makes a second Remove do nothing.
                moXML = Nothing
                moRegister.fSave()
            End If
        End If
    End Sub

End Class
