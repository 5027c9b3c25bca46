Imports System.ComponentModel

''' <summary>Indicates the portion of the document captured by a particular Snapshot</summary>
<Description("Indicates the portion of the document captured by a particular Snapshot")> _
Public Enum SnapShotType As Integer
    ''' <summary>An entire Element</summary>
    <Description("An entire Element")> Element = 0
    ''' <summary>The entire Document (and libraries)</summary>
    <Description("The entire Document (and libraries)")> Document = 1
    ''' <summary>Only the Properties of a particular Element</summary>
    <Description("Only the Properties of a particular Element")> ElementProperties = 2
    ''' <summary>Only the name of a particular Element</summary>
    <Description("Only the name of a particular Element")> ElementName = 3
    ''' <summary>A Script Template</summary>
    <Description("A Script Template")> Template = 4
    ''' <summary>An entire Library</summary>
    <Description("An entire Library")> Library = 5
    ''' <summary>A VarDefinition (Input, Output or Property definition)</summary>
    <Description("A VarDefinition (Input, Output or Property definition)")> VarDef = 6
    ''' <summary>A collection of Elements (entire Work Area)</summary>
    <Description("A collection of Elements (entire Work Area)")> Elements = 7
End Enum

''' <summary>Specifies the type of Extension.</summary>
<Description("Specifies the type of Extension.")> _
Public Enum ExtensionType As Integer
    ''' <summary>A Parser (or Data Type) extension.</summary>
    <Description("A Parser (or Data Type) extension.")> Parser = 0

    ''' <summary>A Script Template Type extension.</summary>
    <Description("A Script Template Type extension.")> Template = 1
End Enum
''' <summary>Specifies the type of object to find using the FindObject class</summary>
<Description("Specifies the type of object to find using the FindObject class")> _
Public Enum FindObjectType As Integer
    ''' <summary>Searches all ScriptTemplate objects</summary>
    <Description("Searches all ScriptTemplate objects")> fotScriptTemplate = 0
    ''' <summary>Searches all Element objects</summary>
    <Description("Searches all Element objects")> fotElement = 1
    ''' <summary>Searches all Script Template Type objects</summary>
    <Description("Searches all Script Template Type objects")> fotScriptTemplateType = 2
    ''' <summary>Searches all LibFunction objects (not yet implemented)</summary>
    <Description("Searches all LibFunction objects (not yet implemented)")> fotLibFunction = 3
    ''' <summary>Searches all NodeVariable objects</summary>
    <Description("Searches all NodeVariable objects")> fotNodeVariable = 4
    ''' <summary>Searches all Node objects</summary>
    <Description("Searches all Node objects")> fotNode = 5
    ''' <summary>Searches all Parser (Data type) objects</summary>
    <Description("Searches all Parser (Data type) objects")> fotParser = 6
End Enum
