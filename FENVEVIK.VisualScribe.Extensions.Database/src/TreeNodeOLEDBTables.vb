Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe
Imports System.Xml

''' <summary>
''' Tree node action for a connection's table list. Dragging it onto the work area asks which tables
''' to import and creates one element holding them.
''' </summary>
Friend Class TreeNodeOLEDBTables
    Implements ITreeAction
    Private moList As ImportTableList
    Private moElem As Element
    Private moImageRef As ImageReference
    Private cmnRightClick As ContextMenu
    Private moDBNode As Node

    Public Sub New(ByVal voDBNode As Node, ByVal voNames As ImportTableList, ByVal voElem As Element, _
                    ByVal voImageRef As ImageReference, ByVal vcmnMenu As ContextMenu)
        moElem = voElem
        moDBNode = voDBNode
        moList = voNames
        moImageRef = voImageRef
        cmnRightClick = vcmnMenu
    End Sub

    Public ReadOnly Property NameList() As ImportTableList
        Get
            Return moList
        End Get
    End Property

    Public Function DragOK() As Boolean Implements ITreeAction.DragOK
        Return True
    End Function

    ''' <summary>
    ''' Loads the table list on first use and returns every entry, so dragging the whole list
    ''' preselects all tables; subclasses narrow this.
    ''' </summary>
    Protected Overridable Function GetSelectedItems() As frmSelectTables.TableAddItem()
        Dim cSelected As New ArrayList
        Dim voTabAdd As frmSelectTables.TableAddItem
        If Not moList.IsPopulated Then
            moList.LoadList()
        End If
        For Each voTabAdd In moList
            cSelected.Add(voTabAdd)
        Next
        Return CType(cSelected.ToArray(GetType(frmSelectTables.TableAddItem)), frmSelectTables.TableAddItem())

    End Function

    Public Function DropToWorkArea(ByVal voWorkArea As Elements, ByVal voPt As System.Drawing.Point) _
            As Boolean Implements ITreeAction.DropToWorkArea
        ' Checked before the settings file is read, so a missing connection is reported first.
        If moList.ConnectionInfo Is Nothing Then Throw New ApplicationException( _
                   "A database connection has not yet been made")
        Dim voForm As frmSelectTables
        Dim voTables As DataSet
        Dim xmlDoc As New XmlDocument
        Dim xmlNode As XmlNode
        Dim sFileName As String = Path.GetDirectoryName(Me.GetType.Assembly.Location)
        Dim sXMLFile As String
        Dim voProp As VarDefinition
        Dim voTempl As ScriptTemplate
        ' The settings file is looked up beside this assembly, not in the working directory.
        sXMLFile = sFileName & "\DalnoRexSettings.xml"

        Try
            xmlDoc.Load(sXMLFile)
        Catch ex As Exception
            Throw New ApplicationException("Unable to successfully load " & sXMLFile)
        End Try

        xmlNode = xmlDoc.SelectSingleNode("SETTINGS/DRAGSETTINGS/TABLES")

        If xmlNode Is Nothing Then
            Throw New ApplicationException("Element creation information not found in " & sXMLFile)
        End If
        ' Throws if the settings name a library, template or property the document lacks, or a
        ' property not of type DBTables, before any form is shown.
        voProp = TreeNodeHelper.FindPropertyFromXML(xmlNode, "DBTables", sXMLFile, voWorkArea.Document)
        voTempl = voProp.VarDefinitions.Template

        Dim typeList As DBTablesInfo

        voForm = New frmSelectTables()
        voTables = voForm.GetTables(moList, _
            GetAllDBProperties(), moImageRef, GetSelectedItems)

        Dim voElem As Element
        ' Nothing from the form leaves the work area untouched and returns False.
        If Not voTables Is Nothing Then
            voElem = voWorkArea.Add(voTempl.Key)
            voElem.Properties.SubItem("GUI").Value("Xpos") = CStr(voPt.X)
            voElem.VerticalPosition = voPt.Y

            'Set the name of an imported table to the name of the DB table it followed
            If voTables.Tables.Count = 1 Then
                ' With several tables, the element keeps the name Add gave it.
                voElem.Name = voTables.Tables(0).TableName
            End If

            Dim voNode As Node = voElem.PropertyNode(voProp.Name)
            typeList = CType(voNode.ValueObject(""), DBTablesInfo)
            typeList.Tables = voTables

            typeList.SetScriptBuildingTimeConnection(moDBNode)

            Dim ds As DataTable
            ' Tables are laid out in a row 200 apart at a top of 8, with -1 for width and height.
            ' Example: three tables start at x 0, 200 and 400.
            Dim lngX As Integer = 0
            For Each ds In voTables.Tables
                typeList.TablesPosition.Add(New Rectangle(lngX, 8, -1, -1), _
                        ds.TableName)
                lngX += 200
            Next

            ' Saved only after the tables, connection and positions are all set.
            typeList.Save()
            Return True
        End If
        Return False


    End Function

    Private Function GetAllDBProperties() As Collection
        Dim i As Integer
        Dim voDDB As New FENVEVIK.VisualScribe.Utility.Utility
        Dim oElem As Element = moElem
        Dim cAllProps As New Collection
        Dim voNode As Node
        Dim voDefCon, voProp, voObjCon As ParserBaseClass
        Dim voInfo As DBConnectionInfo
        Dim new_tbl_list As ImportTableList

        ' For each property of this element whose template is OLEDBConnection or can take data
        ' from it, two lists are added, one for each value of the second GetImportTableList
        ' argument.
        For i = 1 To oElem.Template.Properties.Count
            voNode = oElem.PropertyNode(oElem.Template.Properties.Item(i).Name)
            voDefCon = oElem.Document.Finder.Find(FindObjectType.fotParser, "OLEDBConnection")
            voProp = oElem.Document.Finder.Find(FindObjectType.fotParser, voNode.NodeOfVarDef.DataType)
            If Not voProp Is Nothing Then
                If voProp.NativeType = "OLEDBConnection" OrElse voDefCon.CanCastDataFrom(voProp) Then
                    voInfo = CType(voNode.ValueObject("OLEDBConnection"), DBConnectionInfo)
                    new_tbl_list = ImportTableListCreator.GetImportTableList(voInfo, False)
                    cAllProps.Add(new_tbl_list)
                    new_tbl_list = ImportTableListCreator.GetImportTableList(voInfo, True)
                    cAllProps.Add(new_tbl_list)
                End If
            End If
        Next

        Return cAllProps

    End Function

    Public Function RightClickMenu() As ContextMenu Implements FENVEVIK.VisualScribe.Utility.ITreeAction.RightClickMenu
        Return cmnRightClick
    End Function
End Class
