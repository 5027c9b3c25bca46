''' <summary>
''' Exposes an engine Node to a property grid, caching the node's variable definition and owning
''' element at construction. DataType resolves a data type name to a parser object through a
''' document Finder and formats it with the parser's assembly title. NodeSource describes which
''' element feeds the node.
''' </summary>
Friend Class clsNodeProperties

    Private moNode As FENVEVIK.VisualScribe.Engine.Node
    Private moVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition
    Private moElement As FENVEVIK.VisualScribe.Engine.Element

    Friend Sub New(ByVal voNode As FENVEVIK.VisualScribe.Engine.Node)
        moNode = voNode
        moVarDef = moNode.NodeOfVarDef
        moElement = moNode.NodeOfElement
    End Sub

    Friend Function Node() As FENVEVIK.VisualScribe.Engine.Node
        Node = moNode
    End Function

    <System.ComponentModel.Category("Definition")> _
    <System.ComponentModel.Description("The type of data entering / exiting the Node")> _
    Public ReadOnly Property DataType() As String
        Get
            Try
                Dim oDt As Engine.ParserBaseClass
                ' Without a node, the variable definition's type name is looked up in the
                ' element's document; with one, the node's own type is looked up through its
                ' template's library document.
                If moNode Is Nothing Then
                    Dim sDt As String
                    sDt = moVarDef.DataType
                    ' An empty type name stops here with a placeholder instead of a lookup.
                    If sDt = "" Then
                        DataType = "(Not defined)"
                        Exit Property
                    Else
                        oDt = moElement.Document.Finder(Engine.FindObjectType.fotParser, sDt)
                    End If

                    If Not oDt Is Nothing Then
                        DataType = psGetDataType(oDt)
                        Exit Property
                    End If
                Else
                    oDt = moElement.Template.Templates.Library.Document.Finder(Engine.FindObjectType.fotParser, moNode.DataType)
                    If Not oDt Is Nothing Then
                        DataType = psGetDataType(oDt)
                        Exit Property
                    End If
                End If
            Catch ex As Exception
                ' Any failure in the lookup chain is shown as text in the grid rather than thrown.
                DataType = "Error: " & ex.Message
                Exit Property
            End Try
            ' Reached when the Finder returned no parser, so the property shows an empty string.
            DataType = ""
        End Get
    End Property

    ''' <summary>
    ''' Builds the label from the parser's display name, plus the title of the assembly that defines
    ''' its type when one is declared; for example, display name Text with title Core Parsers gives
    ''' Text (from 'Core Parsers').
    ''' </summary>
    Private Function psGetDataType(ByVal voParser As Engine.ParserBaseClass) As String

        Dim sDT As String
        Dim oAssTitleAtt As System.Reflection.AssemblyTitleAttribute
        Dim oAtts() As Object
        sDT = voParser.DisplayName
        oAtts = voParser.GetType.Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), True)
        If oAtts.Length > 0 Then oAssTitleAtt = CType(oAtts(0), System.Reflection.AssemblyTitleAttribute)
        If Not oAssTitleAtt Is Nothing Then sDT &= " (from '" & oAssTitleAtt.Title & "')"
        psGetDataType = sDT

    End Function

    <System.ComponentModel.Category("Definition")> _
    <System.ComponentModel.Description("The purpose or function of the Node")> _
    Public ReadOnly Property Description() As String
        Get
            Description = moVarDef.Description
        End Get
    End Property

    <System.ComponentModel.Category("Node")> _
    <System.ComponentModel.Description("The Element that is the source of the data for this node")> _
    Public ReadOnly Property NodeSource() As String
        Get
            If Not moNode Is Nothing Then
                If Not moNode.SourceElement Is Nothing Then
                    ' Nodes fed from the document's root element are labelled as project
                    ' properties; other sources are shown by element name.
                    If moNode.SourceElement Is moNode.SourceElement.Document.DocumentElement Then
                        NodeSource = "Root Element (Project Property)"
                    Else
                        NodeSource = "Element '" & moNode.SourceElement.Name & "'"
                    End If
                Else
                    NodeSource = "(Not connected)"
                End If
            Else
                NodeSource = "(Not defined)"
            End If
        End Get
    End Property

    <System.ComponentModel.Description("The programmatic name of the Node within it's template")> _
    <System.ComponentModel.Category("Definition")> _
    Public ReadOnly Property NodeName() As String
        Get
            NodeName = moVarDef.Name
        End Get
    End Property

End Class
