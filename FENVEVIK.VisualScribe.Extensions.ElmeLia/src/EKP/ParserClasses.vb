Option Compare Text

Imports System
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.PropertyPageComponents
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports VS = FENVEVIK.VisualScribe.Engine

Namespace EKP
''' <summary>
''' Exception raised by the key processor whenever a coded licence cannot be decrypted, read or
''' matched to its checksum; the two-argument form keeps the underlying failure as the inner
''' exception.
''' </summary>
Public Class BadLicenceException
    Inherits ApplicationException
    Sub New(ByVal message As String)

        MyBase.New(message)
    End Sub

    Sub New(ByVal message As String, ByVal inner As Exception)

        MyBase.New(message, inner)

    End Sub

End Class
End Namespace
''' <summary>
''' Turns a licence id into an encrypted 9-byte record (8-byte id plus 1 checksum byte) and back.
''' The key and IV come from the major version, minor version and product id, so a record only
''' decodes with the same three bytes it was written with. Any other combination yields different
''' plaintext, the checksum no longer matches and BadLicenceException is raised.
''' </summary>
Class PrivateExtensionKeyProcessor


    Private mnMajor As Byte
    Private mnMinor As Byte
    Private mnProductId As Byte
    Private moInfo As PrivateExtensionKey

    Sub New(ByVal vsCodedString As String, ByVal vnProductId As Byte, ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)

        'sets up a key processor with the coded string provided
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId

        ' GetInfo takes a Stream, so the coded string is wrapped in StringCodedBinary first; the
        ' three byte fields above must already be set because GetKey and GetIV read them.
        Dim loCB As New StringCodedBinary(New StringReader(vsCodedString))
        GetInfo(loCB)
        'gets the info from a string

    End Sub

    Sub New(ByVal voReadFrom As FileStream, ByVal vnProductId As Byte, ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        'sets up to read the key from a file
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId

        ' The file stream is closed when GetInfo closes its reader, so the caller cannot read from
        ' it afterwards.
        GetInfo(voReadFrom)

    End Sub

    ''' <summary>
    ''' No decryption happens here; moInfo is filled directly so that ToString or WriteToDisk can
    ''' produce a coded record for this id.
    ''' </summary>
    Sub New(ByVal vnLicenceId As Long, ByVal vnProductId As Byte, ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)

        'set up to create a key with given code and vetsion
        moInfo = New PrivateExtensionKey(vnLicenceId)

        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId

    End Sub

    ''' <summary>
    ''' After the string or file constructors this is always set, because GetInfo either assigns
    ''' moInfo or throws.
    ''' </summary>
    Function Info() As PrivateExtensionKey
        Return moInfo
    End Function

    ''' <summary>
    ''' Reads exactly 9 bytes: ReadInt64 takes 8 and ReadByte takes 1. The writer pads those 9 bytes
    ''' out to one 16-byte block, and with no padding on read the extra bytes stay in the decrypted
    ''' block and are simply never read.
    ''' </summary>
    Private Sub GetInfo(ByVal voFromStream As Stream)
        'Create a RijndaelManaged object
        'to decrypt the data.       
        Try
            'These must be the same key and IV used to create the stream.
            Dim loAlg As New RijndaelManaged
            Dim lnKey() As Byte = GetKey(mnMajor, mnMinor, mnProductId)
            Dim lnIV() As Byte = GetIV(mnMajor, mnMinor, mnProductId)

            'use no padding so that reading it in as a stream works
            loAlg.Padding = PaddingMode.None
            'Create a decrytor to perform the 
            'stream transform.
            Dim loCS As New CryptoStream(voFromStream, loAlg.CreateDecryptor(lnKey, lnIV), CryptoStreamMode.Read)
            Dim loBR As New BinaryReader(loCS)

            'get the info
            Dim lnCode As Long = loBR.ReadInt64
            ' ReadByte yields a Byte, widened here to Integer for the comparison with CheckSum.
            Dim lnCeckSum As Integer = loBR.ReadByte

            ' Closing the BinaryReader also closes the CryptoStream and, through it, the stream
            ' passed in.
            loBR.Close()

            'can check that the checksum is correct and if not then the key is invalid
            If lnCeckSum <> CheckSum(lnCode) Then Throw New EKP.BadLicenceException("Invalid Licence")

            'set the details ready for use
            moInfo = New PrivateExtensionKey(lnCode)
        Catch Ex As Exception
            ' Also catches the checksum exception thrown above, so callers always see "Invalid
            ' Licence", sometimes with another BadLicenceException as its inner exception.
            Throw New EKP.BadLicenceException("Invalid Licence", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the low byte of the id. Example: id 1000 gives 1000 Mod 256 = 232. The id must
    ''' fit in an Integer and be non-negative: a larger value overflows the narrowing assignment,
    ''' and a negative remainder cannot become a Byte.
    ''' </summary>
    Private Function CheckSum(ByVal vlLicence As Long) As Byte

        'returns 1 byte anly so that we can easily check if someone has changed the value in the software
        Dim lnInt As Integer = vlLicence
        Return lnInt Mod 256


    End Function

    ''' <summary>
    ''' Produces the coded string that the string constructor accepts. pWrite closes the writer
    ''' chain, which flushes the final encrypted block into the StringWriter before its text is
    ''' read.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim loSW As New StringWriter()

        Dim loCB As New StringCodedBinary(loSW)

        pWrite(loCB)

        'return the encrypted string
        Return loSW.ToString()

    End Function

    ''' <summary>
    ''' 16-byte (128-bit) key whose varying part is just the three identifying bytes; changing the
    ''' version or product id changes the key and invalidates every record written before.
    ''' </summary>
    Private Function GetKey(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, ByVal vnProductId As Byte) As Byte()
        Dim lnKey(15) As Byte

        lnKey(0) = vnMajorVersion
        lnKey(1) = vnMinorVersion
        lnKey(2) = vnProductId

        lnKey(3) = 0
        lnKey(4) = 0
        lnKey(5) = 0
        lnKey(6) = 0
        lnKey(7) = 0
        lnKey(8) = 0
        lnKey(9) = 0
        lnKey(10) = 0
        lnKey(11) = 0
        lnKey(12) = 0
        lnKey(13) = 0
        lnKey(14) = 0
        lnKey(15) = 0
        Return lnKey
    End Function

    ''' <summary>
    ''' The first three IV bytes vary like the key; the rest are fixed, so the same IV is rebuilt
    ''' for both reading and writing.
    ''' </summary>
    Private Function GetIV(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, ByVal vnProductId As Byte) As Byte()
        'just returns some number here 
        Dim lnIV(15) As Byte

        lnIV(0) = vnMajorVersion
        lnIV(1) = vnMinorVersion
        lnIV(2) = vnProductId

        lnIV(3) = 111
        lnIV(4) = 77
        lnIV(5) = 55
        lnIV(6) = 33
        lnIV(7) = 93
        lnIV(8) = 3
        lnIV(9) = 50
        lnIV(10) = 13
        lnIV(11) = 32
        lnIV(12) = 4
        lnIV(13) = 24
        lnIV(14) = 29
        lnIV(15) = 83
        Return lnIV
    End Function

    ''' <summary>
    ''' pWrite closes the writer chain, which closes this FileStream too; do not write to it
    ''' afterwards.
    ''' </summary>
    Public Sub WriteToDisk(ByVal voWriteTo As FileStream)

        pWrite(voWriteTo)

    End Sub

    ''' <summary>
    ''' Needs moInfo to be set, either by the licence-id constructor or by a successful decode.
    ''' RijndaelManaged's default padding applies here, so 8 + 1 bytes become one padded 16-byte
    ''' block.
    ''' </summary>
    Private Sub pWrite(ByVal voStream As Stream)

        'make the key writer
        Dim loAlg As New RijndaelManaged
        Dim lnKey() As Byte = GetKey(mnMajor, mnMinor, mnProductId)
        Dim lnIV() As Byte = GetIV(mnMajor, mnMinor, mnProductId)

        'make the stream
        Dim loCS As New CryptoStream(voStream, loAlg.CreateEncryptor(lnKey, lnIV), CryptoStreamMode.Write)
        Dim loBW As New BinaryWriter(loCS)
        'write to the stream
        loBW.Write(moInfo.LicenceId)
        ' Written as a single byte through the Byte overload, matching the ReadByte in GetInfo.
        loBW.Write(CheckSum(moInfo.LicenceId))
        loBW.Flush()
        ' Close is what makes the CryptoStream emit its final padded block; Flush alone leaves it
        ' unwritten.
        loBW.Close()


    End Sub


End Class

''' <summary>
''' Immutable holder for a decoded or supplied licence id; the Friend constructor limits creation to
''' this assembly.
''' </summary>
Class PrivateExtensionKey

    Private mlLicenceId As Long

    Friend Sub New(ByVal vlLicenceId As Long)
        mlLicenceId = vlLicenceId
    End Sub

    Public ReadOnly Property LicenceId() As Long
        Get
            Return mlLicenceId
        End Get
    End Property

End Class

''' <summary>
''' Every parser that derives from this runs the shared licence check in its constructor, so a
''' failed check makes constructing the parser throw.
''' </summary>
<System.ComponentModel.Description("Provides a base for Parser classes in this module which includes license checking")> _
Public MustInherit Class LicencedParserBaseClass2
    Inherits VS.ParserBaseClass2

     'use the common function to see that the licence is OK
     Public Sub New()
        KeyValid.CheckCurrentLicence()
    End Sub

End Class


Public MustInherit Class LicencedTemplateTypeBaseClass
    Inherits TemplateTypeBaseClass

    'use the common function to see that the licence is OK
    Public Sub New()
        ' Same check as the parser base, applied to template types.
        KeyValid.CheckCurrentLicence()
    End Sub

End Class

#Region " --------------------------------------------  CHECK THE LICENCE CODE"
''' <summary>
''' Checks the assembly licence once and remembers the result in module-level fields shared by all
''' callers. The first call reads the LicenceKeyProcessor attribute and asks for its status; any
''' exception is stored. Each later call throws a new ApplicationException wrapping that stored
''' exception.
''' </summary>
Module KeyValid

    'this module has a public procedure to  check if the key is valid.  If it is not valid then a licencing error is thrown
    'check the current licence code is valid
    Public mbAssemblyLicenceChecked As Boolean = False
    Public moLicenceException As Exception

    Public Sub CheckCurrentLicence()

        'check the licence code from the assembly version info
        If mbAssemblyLicenceChecked = False Then
            ' Indexing (0) assumes the attribute is present. Without it the exception is raised
            ' outside the Try, the flag stays False, and the next call tries again.
            Dim loLicenceData As LicenceKeyProcessor = CType(GetType(KeyValid).Assembly.GetCustomAttributes(GetType(LicenceKeyProcessor), True)(0), LicenceKeyProcessor)
            Try
                ' The call is made so that any failure in it can be caught; a failure is stored
                ' here rather than thrown at this point.
                Dim lsStatus As String = loLicenceData.CurrentLicenceStatus()
            Catch Ex As Exception
                moLicenceException = Ex
            Finally
                ' Set whether the check passed or failed, so the attribute is evaluated only once
                ' while the module is loaded.
                mbAssemblyLicenceChecked = True
            End Try
        End If

        If Not moLicenceException Is Nothing Then
            ' A new wrapper is created on each call, with the message prefixed, around the same
            ' stored exception.
            Throw New ApplicationException("Licencing Error: " & moLicenceException.Message, moLicenceException)
        End If

    End Sub

End Module
#End Region

#Region " -- Parser Classes"

#Region " --------------------------------------------  SCRIPT SELECTOR"

    ''' <summary>
    ''' Parser for a property whose output is one of several scripts, chosen by the item selected in
    ''' another list property. Init builds the ScriptSelectorInfo value, and the TEXT function asks
    ''' it for the chosen script node. Casting to SimpleText copies its TextValue, which runs the
    ''' script generation.
    ''' </summary>
    <System.ComponentModel.Description("Parser class for 'Input Script Selector' data type.")> _
    Public Class ScriptSelector
        Inherits SimpleTextBase

        <System.ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
        Overrides Function NativeType() As String
            NativeType = "ScriptSelector"
        End Function

        <System.ComponentModel.Description("The User-readable name for the Data Type of the Parser.")> _
        Overrides Function DisplayName() As String
            DisplayName = "Input Script Selector"
        End Function

        Public Overrides Function HelpOverviewContext() As String
            ' Supplies the help topic through HelpFileSuffix with this parser's own suffix.
            HelpOverviewContext = HelpFileSuffix("InpSel")
        End Function

        Private moInfo As ScriptSelectorInfo

        Public Overrides Function DesignDataObject( _
        ) As Object
            ' Design time uses a dedicated control; no display or edit control is offered at run
            ' time.
            DesignDataObject = New ucScriptSelectorDesignControl()
        End Function

        Public Overrides Function DisplayDataObject() As Object
            DisplayDataObject = Nothing
        End Function

        Public Overrides Function EditDataObject() As Object
            EditDataObject = Nothing
        End Function

        <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
        Public Overrides Sub Init( _
            <Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As VS.Element, _
            <Description("The Property represented by this Parser.")> ByVal voVarDef As VS.VarDefinition)
            moInfo = New ScriptSelectorInfo(voSourceElement, voVarDef)
        End Sub


        <System.ComponentModel.Description("Initialises the Parser from calculated Data.")> _
        Public Overrides Sub InitFromValues( _
                <Description("The custom object defined by this Parser.")> ByVal voObject As VS.ParserValueObject _
                )
            ' The value object must be a ScriptSelectorInfo; any other type raises an invalid
            ' cast.
            moInfo = CType(voObject, ScriptSelectorInfo)
        End Sub

        <System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
        Public Overrides ReadOnly Property ObjectValue() As VS.ParserValueObject
            Get
                Return moInfo
            End Get
        End Property

        <Description("Returns true if the data of this type can be cast to the type specified.")> _
        Protected Overrides Function CanCastTo( _
                <Description("The specified data type.")> ByVal vsDataType As String _
                ) As Boolean
            'we can cast to SimpleText
            Select Case vsDataType
                Case "SimpleText"
                    Return True
                Case Else
                    Return MyBase.CanCastTo(vsDataType)
            End Select
        End Function

        <Description("Casts Data from the Native format to the type specified.")> _
        Protected Overrides Sub CastTo( _
                <System.ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                <System.ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As VS.ParserValueObject, _
                <System.ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As VS.ParserValueObject, _
                <System.ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As VS.Node _
                )
            Select Case vsDataType
                Case "SimpleText"
                    ' The new text value belongs to the element of the casting context node, not
                    ' to the source value's element.
                    Dim loNewSimpleTextInfo As New SimpleTextInfo(voCastingContext.NodeOfElement)
                    ' Reading TextValue generates the selected script, so this cast can throw if
                    ' that script has an error.
                    loNewSimpleTextInfo.TextValue = CType(voCastFromObject, ScriptSelectorInfo).TextValue
                    roCastObject = loNewSimpleTextInfo
                Case Else
                    MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
            End Select

        End Sub

        <Description("Generates the Output Script for a single function.")> _
        Public Overrides Sub Generate( _
            <System.ComponentModel.Description("The context in which the Generation is to take place.")> ByVal voContextElement As VS.Element, _
            <System.ComponentModel.Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VS.VarDefinition, _
            <System.ComponentModel.Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
            <System.ComponentModel.Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
            <System.ComponentModel.Description("The target Output Script.")> ByVal voScript As VS.ScriptOutput)
            Select Case vsFunction
                ' TEXT resolves the selected script through any redirects; moInfo must already
                ' have been set by Init or InitFromValues.
                Case "TEXT"
                    'handle the TEXT function
                    Dim loNd As XmlNode = moInfo.ScriptToGenerate()
                    ' The chosen script node is generated through the context element rather than
                    ' written into voScript here.
                    voContextElement.GenerateScript(loNd)
                Case Else
                    MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
            End Select

        End Sub

        <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
        Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VS.VarDefinition) As VS.DesignTimeSettings
            Return New ScriptSelectorDesignTimeSettings(voPropertyVarDef)
        End Function

    End Class

    ''' <summary>
    ''' Design-time store of one script per list item, plus optional redirect keys, kept under
    ''' SCRIPTS in the property configuration. Scripts and redirects are loaded lazily into two
    ''' caches keyed by item value, and edits go to those caches. SaveToProperty writes the cached
    ''' entries back. The key "." stands for the default script.
    ''' </summary>
    <System.ComponentModel.Description("'Input Script Selector' data type design time settings.")> _
    Public Class ScriptSelectorDesignTimeSettings
        Inherits DesignTimeSettings

        <System.ComponentModel.Description("Creates a new instance.")> _
        Public Sub New(<System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VS.VarDefinition)
            MyBase.New(voPropertyVarDef)
            'create the reference to the list source
            Dim loVarRef As VS.VarDefinitionReference
            ' The LISTSOURCE reference names the list property whose selection drives the choice;
            ' ScriptSelectorInfo looks up a reference by the same key.
            loVarRef = New VS.VarDefinitionReference(voPropertyVarDef, "LISTSOURCE", "List Source")
            'add it to the references
            Me.References.Add(loVarRef, "LISTSOURCE")
        End Sub

        <System.ComponentModel.Description("Returns the Reference to the Source of the list against which to create Input Scripts.")> _
        Overridable Function ListSource() As VS.VarDefinitionReference
            Return References.Item("LISTSOURCE")
        End Function

        <System.ComponentModel.Description("Returns the list list against which to create Input Scripts.")> _
        Overridable Function SelectableList() As StaticListDesignTimeSettings
            ' Resolves the referenced property relative to this property's definition and takes
            ' its design-time settings.
            Dim loDesSett As VS.DesignTimeSettings = ListSource.FindVarReference(PropertyVarDef).DesignTimeSettings()
            'make sure that the list source is of a list type
            If loDesSett Is Nothing = True Or Not TypeOf loDesSett Is StaticListDesignTimeSettings Then
                Throw New ApplicationException("The List Source is not the correct Data Type.  Please select a 'Static List' type of one of its derivatives.")
            End If
            Return CType(loDesSett, StaticListDesignTimeSettings)
        End Function

        ''' <summary>
        ''' VB Collection of XMLNodeItem wrappers keyed by item value. Looking up an absent key
        ''' throws, and the code uses that exception to mean "not cached yet".
        ''' </summary>
        Private mcolScripts As New Collection
        ''' <summary>
        ''' Redirect targets keyed by item value; entries are added on first read or on set.
        ''' </summary>
        Private mcolRedirects As New LookupDictionary


        <Description("Returns true if an Input script has been specified for the specified key (list item).")> _
        Public Function ScriptExists(ByVal vsScriptKey As String) As Boolean

            ' A cached key counts as existing even when its XML was just created by the Script
            ' getter; only uncached keys are checked against the stored configuration.
            Try
                'try get the item from the cache
                Dim loNd As XMLNodeItem = mcolScripts(vsScriptKey)
                Return True
            Catch Ex As Exception
                'check the original version
                Dim loOrigNode As VS.CustomProperty = poOrigScript(vsScriptKey)
                Return loOrigNode.XMLNodeExists()
            End Try

        End Function

        <Description("Sets/gets the script to be generated when no item has been selected from list.")> _
        Public Property DefaultScript() As XmlNode
            Get
                ' "." is mapped by poOrigScript to the DEFAULTITEM entry.
                Return Script(".")
            End Get
            Set(ByVal Value As XmlNode)
                Script(".") = Value
            End Set
        End Property

        <Description("Sets/gets the script to be generated when the specified item is selected.")> _
        Default Public Property Script(<Description("The key, or item value, of the selected list item.")> ByVal vsScriptKey As String) As XmlNode
            Get

                Dim loNd As XMLNodeItem
                Try
                    ' A cache miss throws here, which sends control to the loading branch below.
                    loNd = CType(mcolScripts(vsScriptKey), XMLNodeItem)
                Catch Ex As Exception
                    'try get the item from the original set of customproperty stored items
                    loNd = New XMLNodeItem(modXML.AddSingleNode(poOrigScript(vsScriptKey).XMLNode(), "SCRIPT"))
                    mcolScripts.Add(loNd, vsScriptKey)
                End Try
                Return loNd.XML
            End Get
            Set(ByVal Value As XmlNode)
                'to make it easy, just call the get script code in order to add the item to the collection if it is not already there

                On Error Resume Next
                ' The read is done only for its side effect of putting the key's wrapper into
                ' mcolScripts.
                Dim loX As XmlNode = Script(vsScriptKey)
                Dim loN As XMLNodeItem = CType(mcolScripts(vsScriptKey), XMLNodeItem)
                ' Changes only the cached wrapper; the configuration XML changes when
                ' SaveToProperty calls Save.
                loN.XML = Value
            End Set
        End Property


        <Description("Sets/gets the script to be used as a redirect key when the user has selected the specified item.")> _
        Public Property RedirectScriptKey(<Description("The key, or item value, of the selected list item.")> ByVal vsScriptKey As String) As String
            Get
                Dim loKey As Object = Nothing

                'try to get the key from the recirects collection
                Try
                    ' A missing key throws and is ignored, leaving loKey as Nothing.
                    loKey = mcolRedirects.Item(vsScriptKey)
                Catch Ex As Exception
                End Try

                If loKey Is Nothing Then
                    'can not find it, so go find it in the origninal
                    loKey = modXML.GetAttribute(poOrigScript(vsScriptKey).XMLNode(), "RedirKey")
                    'add it to the redirects collection
                    mcolRedirects.Add(loKey, vsScriptKey)
                End If

                Return CStr(loKey)
            End Get
            Set(ByVal Value As String)
                ' Remove throws for a key not yet cached; skipping that error lets the replace
                ' below also act as a plain add.
                On Error Resume Next
                mcolRedirects.Remove(vsScriptKey)
                mcolRedirects.Add(Value, vsScriptKey)
            End Set
        End Property

        Private Function poOrigScript(ByVal vsScriptKey As String) As VS.CustomProperty
            'returns the original custom property from the varDefinition
            If vsScriptKey = "."c Then
                Return PropertyVarDef.Configuration.SubItem("SCRIPTS").SubItem("DEFAULTITEM")
            Else
                Return PropertyVarDef.Configuration.SubItem("SCRIPTS").SubItem("ITEM", vsScriptKey)
            End If

        End Function

        ''' <summary>
        ''' Writes back only entries that were loaded or set through the caches; untouched items
        ''' keep their XML unchanged.
        ''' </summary>
        Protected Overrides Sub SaveToProperty()
            'store all of the changes
            Dim loNd As XMLNodeItem
            For Each loNd In mcolScripts
                loNd.Save()
            Next

            For Each loEntry As DictionaryEntry In mcolRedirects
                ' Each redirect is stored as the RedirKey attribute on the item's original
                ' configuration node.
                modXML.SetAttribute(poOrigScript(CStr(loEntry.Key)).XMLNode(), "RedirKey", CStr(loEntry.Value))
            Next

        End Sub

    End Class

    ''' <summary>
    ''' Run-time value of a Script Selector property. It reads the selected item of the LISTSOURCE
    ''' list and follows redirect keys to a script, falling back to the default script ".".
    ''' TextValue generates that script once and caches the text until the value is restored from
    ''' XML.
    ''' </summary>
    <System.ComponentModel.Description("'Input Script Selector' data type Value Object.")> _
    Public Class ScriptSelectorInfo
        Inherits SimpleTextBaseInfo

        <System.ComponentModel.Description("Creates a new instance for Property instances.")> _
        Public Sub New(<System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As VS.Element, _
        <System.ComponentModel.Description("The Node definition to which this value belongs.")> ByVal voPropertyVarDef As VS.VarDefinition)
            MyBase.New(voBelongsToElement, voPropertyVarDef)

            ' Relies on the property's design-time settings being the
            ' ScriptSelectorDesignTimeSettings that ScriptSelector.DesignTimeSettings returns.
            moSettings = CType(voPropertyVarDef.DesignTimeSettings(), ScriptSelectorDesignTimeSettings)
        End Sub

        <System.ComponentModel.Description("Returns the script to be generated.")> _
        Overridable Function ScriptToGenerate() As XmlNode

            'get the selected list item
            Dim loList As StaticListInfo = CType(Me.NodeReferences.Item("LISTSOURCE").FindNodeRef.ValueObject(""), StaticListInfo)
            Dim loListItem As ListItem = loList.SelectedItem

            Dim loNd As XmlNode = Nothing

            Try

                'compile all the redirected keys
                Dim loRecurse As New LookupDictionary
                'see if we can find a key for an important item
                If loListItem Is Nothing = False Then loNd = poGetScript(loListItem.ItemValue, loRecurse)
                'if that failed, try the default script
                If loNd Is Nothing Then loNd = poGetScript(".", loRecurse)

            Catch Ex As Exception
                'if an exception occured then we can assume that something is wrong
                'and the only real thing this error could be is circular redirects
                Throw New ApplicationException("Input Script Selector Scripts are either redirected to each other or to themselves, causing recursion")
            End Try

            Return loNd

        End Function


        ''' <summary>
        ''' Walks redirect keys until one has none. Only targets are recorded, not the starting key.
        ''' Trace for A→B, B→A: A adds B; B adds A; A finds B already present and throws.
        ''' </summary>
        Private Function poGetScript(ByVal vsKey As String, ByVal vcolRecurse As LookupDictionary) As XmlNode

            'get the script to be generated for the item
            Dim lsKey As String = moSettings.RedirectScriptKey(vsKey)
            Dim loNd As XmlNode

            ' An empty redirect means the item's own script is used.
            If lsKey = "" Then
                'no recirect script, then just grab the raw node
                loNd = moSettings.Script(vsKey)
            Else
                'redirect script - use it
                If vcolRecurse.Contains(lsKey) = True Then Throw New ApplicationException("Input Script Selector Scripts are either redirected to each other or to themselves, causing recursion")
                'store the key
                vcolRecurse.Add(lsKey, lsKey)
                'recursively get the ultimate script
                loNd = poGetScript(lsKey, vcolRecurse)
            End If

            Return loNd

        End Function

        ''' <summary>
        ''' msRes caches the generated text, and mbGenDone marks whether that cache is current.
        ''' </summary>
        Dim msRes As String = ""
        Dim mbGenDone As Boolean = False

        <Description("Returns the generated script.")> _
        Overrides Property TextValue() As String
            Get
                If mbGenDone = False Then

                    'get the script to be generated
                    Dim lonD As XmlNode = ScriptToGenerate()

                    With Me.BelongsToElement
                        ' Test generation runs in the owning element's context. A script error is
                        ' thrown below and mbGenDone stays False, so the next read tries again.
                        Dim loRes As ScriptResult = .GenerateTestScript(lonD)
                        If loRes.ScriptError Is Nothing = True Then
                            msRes = loRes.Script
                        Else
                            Throw New ApplicationException(loRes.ScriptError.ErrorString)
                        End If
                    End With
                    mbGenDone = True
                End If
                Return msRes
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        Private moSettings As ScriptSelectorDesignTimeSettings

        Protected Overrides ReadOnly Property VarReferences() As VS.VarDefinitionReferenceDictionary
            Get
                ' Hands the base class the settings' reference dictionary, which holds the
                ' LISTSOURCE entry added by the settings constructor.
                Return moSettings.References()
            End Get
        End Property


        Protected Overrides Sub OnRestoreFromPropertyXML()
            ' Reloading from XML may change the selection or scripts, so the cached text is marked
            ' stale.
            mbGenDone = False
        End Sub

        ''' <summary>
        ''' Nothing is persisted because the text is always regenerated from the scripts.
        ''' </summary>
        Protected Overrides Sub OnSave()
            'do nothing
        End Sub

    End Class

#End Region

#Region "SelectableList"

    ''' <summary>
    ''' Parser for a single-select list. It adds run-time functions for the selected value or text
    ''' and for the no-selection case, and it casts to text, a plain list or a multi-select list.
    ''' Direct use as a property is refused only for this exact class; derived parsers pass Init
    ''' through to the base.
    ''' </summary>
    <Description("Parser class for 'Simple List (single select)' data type.")> _
        Public Class SelectableList
        Inherits SimpleList
        Implements VS.ISetParserValue

        ''' <summary>
        ''' The list value must be a SelectableListInfo; any other ListInfo raises an invalid cast
        ''' here.
        ''' </summary>
        Protected Overridable Shadows Function SelectedListInfo() As SelectableListInfo

            Return CType(Me.ListInfo(), SelectableListInfo)

        End Function

        Public Overrides Function FunctionName(Optional ByVal voContextTemplate As VS.ScriptTemplate = Nothing) As Collection
            'add the extra runtime functions
            Dim lcolFunctions As Collection = MyBase.FunctionName(voContextTemplate)
            With lcolFunctions
                .Add(New VS.ParserFunction("SELECTEDVALUE", "The value of the selected item"))
                .Add(New VS.ParserFunction("SELECTEDTEXT", "The display text of the selected item"))
                .Add(New VS.ParserFunction("NONESELECTED", "'True' if no item has been selected"))
            End With
            Return lcolFunctions
        End Function



        Public Overrides Function EditDataObject() As Object
            EditDataObject = Nothing
        End Function

        Public Overrides Function DisplayDataObject() As Object
            Return New ucListDisplay()
        End Function

        Public Overrides Sub Generate(ByVal voContextElement As VS.Element, ByVal voContextVarDef As VS.VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As VS.ScriptOutput)
            If Me.ListInfo() Is Nothing = True Then
                ' The missing list is reported through the script output before the function is
                ' dispatched.
                voScript.ScriptError("Unable to locate the List definition")
            End If
            Select Case vsFunction
                ' Both functions share one lookup; only the written field differs.
                Case "SELECTEDVALUE", "SELECTEDTEXT"
                    Dim loFunc As ListItem = SelectedListInfo.SelectedItem()
                    If loFunc Is Nothing = True Then
                        voScript.ScriptError("No item has been selected from the list")
                    End If
                    'write the result
                    If vsFunction = "SELECTEDTEXT" Then
                        voScript.ScriptWrite(loFunc.DisplayValue)
                    Else
                        voScript.ScriptWrite(loFunc.ItemValue)
                    End If
                Case "NONESELECTED"
                    'Generates True if the user selects the “Not Specified” item from the list
                    Dim loFunc As ListItem = SelectedListInfo.SelectedItem()
                    voScript.ScriptWrite(loFunc Is Nothing)
                Case Else
                    MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
            End Select
        End Sub


        ''' <summary>
        ''' The three named types fall out of the Select to Return True; every other type is decided
        ''' by the base class.
        ''' </summary>
        Protected Overrides Function CanCastTo(ByVal vsDataType As String) As Boolean
            Select Case vsDataType
                Case "SimpleText", "List", "SelectableListMulti"
                    'can cast list and selectable list into list and selectable list
                Case Else
                    Return MyBase.CanCastTo(vsDataType)
            End Select
            Return True
        End Function


        <Description("Casts Data from the Native format to the type specified.")> _
        Protected Overrides Sub CastTo( _
                <System.ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                <System.ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As VS.ParserValueObject, _
                <System.ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As VS.ParserValueObject, _
                <System.ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As VS.Node)
            Select Case vsDataType
                Case "SimpleText"
                    'retrieve the item and cast it
                    Dim loSourC As SelectableListInfo = CType(voCastFromObject, SelectableListInfo)
                    Dim loSelect As ListItem = loSourC.SelectedItem
                    If loSelect Is Nothing Then
                        ' Casting to text needs a selection; with none, NoneSelectedException is
                        ' raised.
                        Throw New NoneSelectedException("A selection has not yet been made from the list.")
                    End If

                    Dim loNewSimpleTextInfo As New SimpleTextInfo(loSourC.BelongsToElement)
                    loNewSimpleTextInfo.TextValue = loSelect.DisplayValue
                    roCastObject = CType(loNewSimpleTextInfo, VS.ParserValueObject)

                Case "List"
                    'create a new simple list info, and append all the items to it
                    'retrieve the item and cast it
                    Dim loSourC As SelectableListInfo = CType(voCastFromObject, SelectableListInfo)


                    ' All items are carried over; the selection is not, because a plain list has
                    ' none.
                    Dim loNewTarg As New SimpleListInfo(CType(voCastFromObject, SelectableListInfo).BelongsToElement, loSourC.ListOfItems())

                    roCastObject = loNewTarg

                Case "SelectableListMulti"
                    'create a new multi select list info, and append all the items to it
                    'retrieve the item and cast it
                    Dim loSourC As SelectableListInfo = CType(voCastFromObject, SelectableListInfo)


                    Dim loNewTarg As New DynamicListMultiInfo(loSourC.BelongsToElement, loSourC.ListOfItems())

                    ' The single selection, if any, becomes the only selected item of the
                    ' multi-select value.
                    If loSourC.SelectedItem Is Nothing = False Then loNewTarg.SelectedItems.Add(loSourC.SelectedItem)

                    roCastObject = loNewTarg

                Case Else
                    MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
            End Select

        End Sub


        <Description("Called to set the selected value of the Parser using a single string value.")> _
        Public Sub SetParserValue(<Description("The ItemValue of the item in the list to be selected.")> ByVal vsInitString As String) Implements VS.ISetParserValue.SetParserValue
            ' The string is treated as the ItemValue of the item to select; how a value that is
            ' not in the list is handled is up to the concrete SelectableListInfo.
            SelectedListInfo.SetSelectedValue(vsInitString)
        End Sub

        Public Overrides Function HelpOverviewContext() As String
            Return HelpFileSuffix("slsl")
        End Function

        Public Overrides Function NativeType() As String
            NativeType = "SelectableList"
        End Function


        Public Overrides Function DisplayName() As String
            DisplayName = "Simple List (single select)"
        End Function


        <System.ComponentModel.Description("Returns a string collection of operators that can be used with this Parser.")> _
        Public Overrides Function CanCalculateFromOperator() As Collection
            'eface the un needed items
            Return New Collection
        End Function

        <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
        Public Overrides Sub Init( _
            <Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As VS.Element, _
            <Description("The Property represented by this Parser.")> ByVal voVarDef As VS.VarDefinition)
            ' Compares the exact runtime type, so subclasses of SelectableList can still be
            ' initialised as properties.
            If Me.GetType Is GetType(SelectableList) = True Then
                Throw New ApplicationException("You cannot use the 'Simple List (single select)' data type as a Property.")
            Else
                MyBase.Init(voSourceElement, voVarDef)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Abstract value for single-select lists; derived classes decide how the selection is stored
    ''' and how it is set by item value.
    ''' </summary>
    <System.ComponentModel.Description("'Simple List (single select)' data type Value Object.")> _
    Public MustInherit Class SelectableListInfo
        Inherits ListInfo

        <System.ComponentModel.Description("Returns the selected Item, or nothing if no item is selected.")> _
            Public MustOverride Function SelectedItem() As ListItem

        <System.ComponentModel.Description("Sets the selected item by specifying its Item Value.")> _
            Public MustOverride Sub SetSelectedValue(<System.ComponentModel.Description("The Item value of the item to be selected.")> ByVal vsSelectedValue As String)

        <System.ComponentModel.Description("Creates a new instance for Property instances.")> _
        Public Sub New(<System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As VS.Element, _
        <System.ComponentModel.Description("The Node definition to which this value belongs.")> Optional ByVal voPropertyVarDef As VS.VarDefinition = Nothing)
            MyBase.New(voBelongsToElement, voPropertyVarDef)
        End Sub


    End Class

#End Region

#End Region
