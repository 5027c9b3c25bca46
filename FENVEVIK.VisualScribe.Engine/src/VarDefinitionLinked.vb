' Presents a property definition that lives in one definitions collection but takes its settings
' from a property definition held elsewhere. The base object is built over the source's XML and
' collection, while this object keeps its own link node and owning collection, so naming, ordering
' and membership belong to the link and the data comes from the source. Every public setter raises
' an error, so the link is read-only. Events from the source are re-raised here. The source is
' held WithEvents, so reassigning or clearing that field moves or drops all the handlers below.
Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.RegLib
Imports FENVEVIK.VisualScribe.Engine.VarDefinitions
<Description("Provides the Design Time settings for an Input Node, Output Node or Property by referring to an existing VarDefinition.")> _
Partial Public Class VarDefinitionLinked
    Inherits VarDefinition

    Private WithEvents moSourceVarDef As VarDefinition
    Private moBaseVarDefs As VarDefinitions
    Private moBaseXML As XmlNode


    ''' <summary>
    ''' Assigning the WithEvents field moves every handler to the replacement, then the state is
    ''' reloaded from the new definition's collection and XML; a Nothing replacement leaves this
    ''' object without a source.
    ''' </summary>
    Private Sub moSourceVarDef_VarDefReplaced(ByVal sender As Object, ByVal voNewVarDef As VarDefinition) Handles moSourceVarDef.VarDefReplaced
        moSourceVarDef = voNewVarDef
        If moSourceVarDef IsNot Nothing Then
            fReload(voNewVarDef.VarDefinitions, voNewVarDef.foXML)
        End If
    End Sub

    Private Sub moSourceVarDef_AfterRename(ByVal sender As Object, ByVal vsNewName As String) Handles moSourceVarDef.AfterRename
        Try
            ' The link node still carries the old name at this point, so it is the key used to
            ' find this entry in the owning collection. The rekey runs before AfterRename is
            ' raised.
            moBaseVarDefs.fRekey(ModXML.GetAttribute(BaseXML, "Name"), vsNewName)
            MyBase.OnAfterRename(vsNewName)
        Catch ex As Exception
            ' Failures are shown to the user instead of being passed back to the source's rename.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub moSourceVarDef_BeforeRename(ByVal sender As Object, ByVal vsNewName As String, ByRef rbOkToProceed As Boolean) Handles moSourceVarDef.BeforeRename
        Try
            ' Call the underlying code
            MyBase.OnBeforeRename(vsNewName, rbOkToProceed)

            ' The link's own check runs only if the base check has not already refused the rename.
            If rbOkToProceed = True Then
                ' Call our oun code
                fCheckForRename(vsNewName)
            End If
        Catch
            ' Any exception from either check refuses the rename.
            rbOkToProceed = False
        End Try
    End Sub

    ''' <summary>Gets the collection of VarDefinitions to which this VarDefinition belongs.</summary>
    <Description("Gets the collection of VarDefinitions to which this VarDefinition belongs.")> _
    Public Overrides ReadOnly Property VarDefinitions() As VarDefinitions
        Get
            ' This is the collection that holds the link, not the collection that holds the
            ' source.
            Return moBaseVarDefs
        End Get
    End Property

    Protected Overrides Function BaseXML() As XmlNode
        ' This is the link's own node, created with Name, LinkDefKey and Order attributes, so name
        ' and order changes stay in the owning collection.
        Return moBaseXML
    End Function

    Private Sub pEditError()
        Err.Raise(vbObjectError, , "Linked Property Definitions are read-only.  Any changes must be made to the source property")
    End Sub

    <Description("Gets the description of the underlying VarDefinition")> _
    Public Overrides Property Description() As String
        Get
            Return MyBase.Description
        End Get
        Set(ByVal Value As String)
            pEditError()
        End Set
    End Property

    Protected Overrides Sub SetName(ByVal Value As String)
        ' Writes to the link node, leaving the source's name unchanged.
        ModXML.SetAttribute(BaseXML, "Name", Value)
    End Sub

    Protected Overrides Sub Move(ByVal vbUp As Boolean)
        moBaseVarDefs.fReorder(Me, vbUp)
    End Sub

    <Description("Gets the unique programmatic name of the underlying VarDefinition")> _
    Public Overrides Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            pEditError()
        End Set
    End Property

    Friend Sub New(ByVal voBaseNode As XmlNode, ByVal voVarDefs As VarDefinitions, ByVal voSourceVarDef As VarDefinition)
        ' VB requires the base constructor first, so the type checks run only after the base
        ' object exists.
        MyBase.New(voSourceVarDef.foXML, voSourceVarDef.VarDefinitions)
        If TypeOf voSourceVarDef Is VarDefinitionLinked Then
            Err.Raise(vbObjectError, , "Unable to Link to a Linked Property Definition.")
        End If

        ' Only property definitions may be linked, for example not Input or Output definitions.
        If voSourceVarDef.DefType <> enumVarDefType.vdtProperty Then
            Err.Raise(vbObjectError, , "Unable to link to non-Property Definitions")
        End If
        moSourceVarDef = voSourceVarDef
        moBaseXML = voBaseNode
        moBaseVarDefs = voVarDefs
    End Sub


    <Description("Gets a boolean value that determines if the underlying VarDefinition should appear on a menu")> _
    Public Overrides Property OnMenu() As Boolean
        Get
            Return MyBase.OnMenu
        End Get
        Set(ByVal Value As Boolean)
            pEditError()
        End Set
    End Property

#Region " VarDef Forwarding prop "

    ''' <summary>Gets the underlying VarDefinition object</summary>
    <Description("Gets the underlying VarDefinition object")> _
    Public ReadOnly Property SourceVarDefinition() As VarDefinition
        Get
            Return moSourceVarDef
        End Get
    End Property

#End Region

    ''' <summary>Gets the name of the Data Type for this item.  Sets the Data Type for Properties only.</summary>
    <Description("Gets the name of the Data Type for this item. Sets the Data Type for Properties only.")> _
    Public Overrides Property DataType() As String
        Get
            Return MyBase.DataType
        End Get
        Set(ByVal Value As String)
            pEditError()
        End Set
    End Property

    Private Sub moSourceVarDef_BeforeDelete(ByVal sender As Object, ByRef rbOkToProceed As Boolean) Handles moSourceVarDef.BeforeDelete
        ' Refuses every attempt to delete the source while this link is attached to it.
        rbOkToProceed = False
    End Sub

    Protected Overrides Function DataXML() As XmlNode
        ' The data content is always read from the source, so changes to the source show through
        ' the link.
        Return moSourceVarDef.foDataXML
    End Function

    Protected Overrides Function OkToDeleteByUser() As Boolean
        ' A user can never delete the link directly.
        Return False
    End Function

    Protected Overrides Sub OnVarDefReplaced(ByVal voNewVarDef As VarDefinition)
        If voNewVarDef Is Nothing Then
            ' Clearing the WithEvents field detaches the handlers, so a deleted source no longer
            ' drives this object.
            moSourceVarDef = Nothing
        End If
        MyBase.OnVarDefReplaced(voNewVarDef)
    End Sub

    ''' <summary>Returns the design-time settings.  For Property Definitions only.</summary>
    <Description("Returns the design-time settings. For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings() As DesignTimeSettings
        Return moSourceVarDef.DesignTimeSettings
    End Function

    ''' <summary>Returns an object that defines the exact location of this item on a menu, if appearing on a menu</summary>
    <Description("Returns an object that defines the exact location of this item on a menu, if appearing on a menu")> _
    Public Overrides Function OnMenuItem() As MenuPosition
        Return moSourceVarDef.OnMenuItem
    End Function

    Private Sub moSourceVarDef_DataTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSourceVarDef.DataTypeChanged
        ' Re-raised here so listeners on the link see changes made to the source.
        Me.OnDataTypeChanged(e)
    End Sub

    Private Sub moSourceVarDef_DescriptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSourceVarDef.DescriptionChanged
        Me.OnDescriptionChanged(e)
    End Sub

    Private Sub moSourceVarDef_NameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSourceVarDef.NameChanged
        Me.OnNameChanged(e)
    End Sub
End Class
