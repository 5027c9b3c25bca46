' Provides a list-based parser for choosing a database server type, and the value object that
' turns that choice into a server-specific generation handler. GenerateFor converts values to and
' from the base static-list type by wrapping the list, its selected value and the property node
' name in a GenerateForInfo. It builds that object lazily when no calculated value was supplied.
' GenerateForInfo resolves the selected item value to a DBServerGenHandler through a shared
' DBServerHandlerManager, falls back to the manager's default handler when nothing matches, and
' discards the cached handler whenever the selection or the restored property data changes. Option
' Compare Text makes the = and Select Case comparisons of type names case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia.StaticList
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports System.ComponentModel


<Description("Parser class for 'Database Type Selection' data type.")> _
Public Class GenerateFor

   Inherits StaticList

   ''' <summary>
   ''' Set by InitFromValues or built on the first read of ObjectValue, and then returned as this
   ''' parser's value.
   ''' </summary>
   Dim moInfo As GenerateForInfo

   Public Sub New()
      KeyValid.CheckCurrentLicence()
   End Sub

   Public Overrides Function DesignDataObject() As Object '*|| Required
      Return New ucGenerateForDesignControl ' DO NOT USE CALL TO StaticList.DesignDataObject
   End Function


   Public Overrides Function EditDataObject() As Object
      Return New ucGenForEdit ' DO NOT USE CALL TO Base.StaticList.EditDataObject
   End Function


   ''' <summary>
   ''' Adds "DBSelection" to the base list's collection so that values of this parser can also feed
   ''' calculations.
   ''' </summary>
   <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
   Overrides Function CanCalculateFromType() As Microsoft.VisualBasic.Collection

      Dim colTypes As Collection
      colTypes = MyBase.CanCalculateFromType()
      colTypes.Add(Me.NativeType)

      Return colTypes
   End Function

   <Description("Returns true if the data of this type can be cast to the type specified.")> _
   Protected Overrides Function CanCastTo( _
   <Description("The specified data type.")> ByVal vsDataType As String) As Boolean

      CanCastTo = MyBase.CanCastTo(vsDataType)

      ' MyBase calls the StaticList implementation directly rather than the override, so the
      ' comparison is against the base static-list type name, not "DBSelection".
      If Not CanCastTo Then
         CanCastTo = vsDataType = MyBase.NativeType()
      End If

   End Function

   <Description("The User-readable name for the Data Type of the Parser.")> _
   Overrides Function DisplayName() As String
      Return "Database Type Selection"
   End Function

   Public Overrides Function HelpOverviewContext() As String
      Return "Parser_gentype.htm"
   End Function

   Public Overrides Function HelpFile() As String
      Return modDalnoRex.DalnoRexHelpFile
   End Function

   <Description("Gets the unique programmatic name of the Parser.")> _
   Overrides Function NativeType() As String
      Return "DBSelection"
   End Function


   Protected Overrides Function CanCastFrom(ByVal vsDataType As String) As Boolean
      CanCastFrom = MyBase.CanCastFrom(vsDataType)

      ' Applies the same rule as CanCastTo to the incoming direction.
      If Not CanCastFrom Then
         CanCastFrom = vsDataType = MyBase.NativeType()
      End If

   End Function

   <Description("Casts Data from the specified format to the native format.")> _
   Protected Overrides Sub CastFrom( _
   <Description("The type from which to cast the data.")> ByVal vsDataType As String, _
   <Description("The Object data in the specified format.")> ByVal voCastForeignObject As ParserValueObject, _
   <Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As ParserValueObject, _
   <Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)

      Dim moInfo As GenerateForInfo
      Dim moGenInfo2 As StaticListInfo
      Dim sCurOption As String
      ' Only conversion from the base static-list type is handled; for any other type
      ' roCastNativeObject is left as the caller passed it.
      Select Case vsDataType
         Case MyBase.NativeType

            ' This is an implicit runtime conversion, so a foreign value of another class raises
            ' an InvalidCastException.
            moGenInfo2 = voCastForeignObject
            sCurOption = ""
            ' A list with nothing selected gives an empty selection instead of failing, because
            ' every exception from reading the selected item is swallowed.
            Try
               sCurOption = moGenInfo2.SelectedItem.ItemValue
            Catch
            End Try

            ' The node name comes from the casting context's variable definition and later appears
            ' in error and warning texts.
            moInfo = New GenerateForInfo(moGenInfo2.BelongsToElement, moGenInfo2.ListOfItems, sCurOption, _
                                         voCastingContext.NodeOfVarDef.Name)
            roCastNativeObject = moInfo

      End Select
   End Sub

   <Description("Casts Data from the Native format to the type specified.")> _
   Protected Overrides Sub CastTo( _
   <Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
   <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
   <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
   <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)


      ' A value already of this type is returned as the same object. Otherwise the base class
      ' converts it, and the second call takes the first branch, which hands that base result back
      ' unchanged.
      Select Case vsDataType
         Case Me.NativeType
            roCastObject = voCastFromObject

         Case Else
            MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
            Me.CastTo(NativeType, roCastObject, roCastObject, voCastingContext)
      End Select

   End Sub

   <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
   Overrides Function DesignTimeSettings( _
   <Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings

      Return New GenerateForDesignTimeSettings(voPropertyVarDef)


   End Function

   <Description("Initialises the Parser from Element Property Data.")> _
   Public Overrides Sub Init( _
   <Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, _
   <Description("The Property represented by this Parser.")> ByVal voVarDef As Engine.VarDefinition)

      Call MyBase.Init(voSourceElement, voVarDef)

   End Sub

   <Description("Initialises the Parser from calculated Data.")> _
   Public Overrides Sub InitFromValues( _
   <Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)

      MyBase.InitFromValues(voObject)

      ' Keeps the supplied value so ObjectValue returns it instead of building one; the implicit
      ' conversion to GenerateForInfo raises an InvalidCastException for other value types.
      moInfo = voObject

   End Sub

   <Description("Gets the object that represents the data of the Parser.")> _
   Overrides ReadOnly Property ObjectValue() As ParserValueObject
      Get

         ' With no calculated value, a GenerateForInfo is built once from the source element and
         ' property definition and then reused.
         If moInfo Is Nothing Then
            moInfo = New GenerateForInfo(Me.SourceElement, Me.SourceVarDef)
         End If

         Return moInfo
      End Get
   End Property


End Class

<Description("'Database Type Selection' data type design time settings.")> _
Public Class GenerateForDesignTimeSettings

   Inherits StaticListDesignTimeSettings
   <Description("Creates a new instance.")> _
        Public Sub New( _
        <Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
      MyBase.New(voPropertyVarDef)
   End Sub
End Class


<Description("'Database Type Selection' data type Value Object.")> _
Public Class GenerateForInfo
   Inherits StaticListInfo

   ''' <summary>
   ''' Shared by all instances and created on first use in pInitDBServerType.
   ''' </summary>
   Private Shared moDBServerManager As DBServerHandlerManager
   ''' <summary>
   ''' Cached handler for the current selection; Nothing means it must be resolved again. Because it
   ''' is declared WithEvents, each assignment moves the Warning subscription to the new handler.
   ''' </summary>
   Private WithEvents moDefGenServer As DBServerGenHandler
   Private msNodeName As String
   ''' <summary>
   ''' True when no handler matched the selection and the manager's default is in use.
   ''' </summary>
   Private mbUsingDefault As Boolean = False
   ''' <summary>
   ''' Shared cache of the generic type map, filled once by GetTypes.
   ''' </summary>
   Private Shared mcolTypes As Collection

   Private moWarningScript As ScriptOutput
   ''' <summary>
   ''' Cleared after the default-handler warning is issued, so that warning appears once per
   ''' instance.
   ''' </summary>
   Private mbShowWarning As Boolean = True
   ''' <summary>
   ''' Stack of scripts pushed by SetWarningScript; the last item is the current warning target.
   ''' </summary>
   Private mcolScriptOutputStack As New Collection

   <Description("Creates a new instance of the class")> _
   Public Sub New( _
   <Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
   <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

      MyBase.new(voBelongsToElement, voPropertyVarDef)

      ' A Nothing voPropertyVarDef fails here with a NullReferenceException.
      Me.msNodeName = voPropertyVarDef.Name

   End Sub

   <Description("Creates a new instance of the class")> _
   Public Sub New( _
   <Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
   <Description("The list of items containing Database Server Types")> ByVal voListOfItems As ListBase, _
   <Description("The item value name of the selected Database Server Type")> ByVal vsSelectedValue As String, _
   <Description("The name of the Property Node that this Parser value represents")> ByVal vsNodeName As String)

      MyBase.new(voBelongsToElement, voListOfItems, vsSelectedValue)

      Me.msNodeName = vsNodeName

   End Sub

   ''' <summary>
   ''' Resolves moDefGenServer from the selected item value unless a handler is already cached. When
   ''' the lookup yields Nothing, the manager's default is taken and mbUsingDefault is set so that
   ''' pCheckGenParams can warn. Only a NullReferenceException from reading the selection becomes
   ''' the "no selection" error; other failures propagate.
   ''' </summary>
   Private Sub pInitDBServerType()

      If moDBServerManager Is Nothing Then
         moDBServerManager = New DBServerHandlerManager
      End If

      If Me.moDefGenServer Is Nothing Then
         Dim sSelection As String
         Try
             sSelection = Me.SelectedItem.ItemValue
         Catch nr As NullReferenceException
            Throw New ApplicationException("A selection has not yet been made from the '" & msNodeName & _
                                           "' list")
         End Try


         Me.moDefGenServer = moDBServerManager.GenServerTypes.Item(sSelection)
         Me.mbUsingDefault = False

         If moDefGenServer Is Nothing Then
            moDefGenServer = moDBServerManager.DefaultGenServerType
            Me.mbUsingDefault = True
         End If

      End If

   End Sub

   <Description("Sets a Script Output object that can be used as the target of warnings.")> _
 Public Sub SetWarningScript( _
 <Description("The Output Script to write to")> ByVal voScript As ScriptOutput)

      ' Pushes onto the stack and makes the script current, so nested callers can each set their
      ' own target and later restore the caller's with ResetWarningScript.
      moWarningScript = voScript
      mcolScriptOutputStack.Add(voScript)

   End Sub

   <Description("Restores the Script Output object to the value prior to the last call to .SetWarningScript.")> _
   Public Sub ResetWarningScript()

      ' Pops the top script and makes the one below it current. For example, after
      ' SetWarningScript(A) and then SetWarningScript(B), one reset makes A current and a second
      ' reset leaves Nothing. When no script is current, nothing is popped.
      If moWarningScript IsNot Nothing Then
         With mcolScriptOutputStack
            .Remove(.Count)
            If .Count > 0 Then
               moWarningScript = .Item(.Count)
            Else
               moWarningScript = Nothing
            End If
         End With
      End If

   End Sub

   <Description("The current Script Output object being used for warning notification")> _
   Public Property WarningScript() As ScriptOutput
      Get
         Return moWarningScript
      End Get
      Set(ByVal Value As ScriptOutput)
         ' Replaces the current target without touching the stack, so a later ResetWarningScript
         ' still pops whatever SetWarningScript pushed last.
         moWarningScript = Value
      End Set
   End Property


   Private Sub pWarning(ByVal vsWarning As String)

      ' Warnings are dropped when no script is set.
      If moWarningScript IsNot Nothing Then moWarningScript.Warning(vsWarning)

   End Sub

   <Description("Returns a representation of the specified field compatible with the currently selected Server Type.")> _
   Public Function GetFieldInfo(<Description("The field for which to return a string representation.")> ByVal voField As DataColumn, _
   <Description("The type of information to return about the field, such as field name, size, precision, scale.")> ByVal vnType As DBServerGenHandler.FieldInfoType) As String

      Dim sFieldDef As String

      ' Resolves the handler or throws when nothing is selected; unlike ServerManager, it does not
      ' check for a missing handler or issue the default warning.
      Me.pInitDBServerType()

      ' The key is the column's .NET type name (for example, a String column gives
      ' "System.String"), and the value found is the generic type name passed to the handler.
      If Me.GetTypes.Contains(voField.DataType.ToString) Then
         'Get the server data type based on the generic type.
         sFieldDef = CStr(Me.GetTypes().Item(voField.DataType.ToString))
      Else
         Dim sFieldName As String = voField.ColumnName
         Dim sTableName As String = ""
         ' The table part of the message is added only when the column belongs to a table.
         If voField.Table IsNot Nothing Then
            Dim vDatatableHelper As New DBTable.DataTableHelper(voField.Table)
            sTableName = " in table '" & vDatatableHelper.FullTableName & "'"
         End If

         Throw New ApplicationException("Generic Data Type for field '" & _
                                   sFieldName & "'" & sTableName & _
                                  " is invalid.  (" & voField.DataType.ToString & _
                                   ").  Please edit this table and change the field to a valid data type.")
      End If

      ' The selected handler turns the column and its generic type into the requested piece of
      ' definition text.
      GetFieldInfo = Me.moDefGenServer.GetFieldInfo(voField, sFieldDef, vnType)
   End Function

   <Description("Returns a collection of generic data type names, keyed against the types they represent.")> _
   Public Shared Function GetTypes() As Collection
      ' Filled from DataGridDBType.GetTypeNames on the first call and shared by all instances
      ' afterwards.
      If mcolTypes Is Nothing Then
         mcolTypes = DataGridDBType.GetTypeNames
      End If
      GetTypes = mcolTypes
   End Function

   Private Sub pCheckGenParams()

      ' Throws when even the default handler is missing; otherwise, while the fallback is in use,
      ' the user is told once through the current warning script.
      If Me.moDefGenServer Is Nothing Then
         Throw New ApplicationException("Unable to Generate for this Database Server Type")
      Else
         '|| NOTIFY USER IF DEFAULT MODULE WAS MERGED
         If mbUsingDefault AndAlso mbShowWarning Then
            pWarning("A Database-specific handler does not exist for '" & msNodeName & _
                   "'.  Default field type ('" & moDefGenServer.ServerTypeName & "') used instead.")
            mbShowWarning = False
         End If
      End If

   End Sub

   <Description("Returns an object that handles a variety of functionality related to a specific Database Server.")> _
   Public Function ServerManager() As DBServerGenHandler

      ' Resolution must come first, because the check reads the moDefGenServer and mbUsingDefault
      ' values it sets.
      Me.pInitDBServerType()

      pCheckGenParams()


      ServerManager = Me.moDefGenServer

   End Function

   Protected Overrides Sub OnRestoreFromPropertyXML()

      MyBase.OnRestoreFromPropertyXML()

      ' Restored data may hold a different selection, so the cached handler is dropped and
      ' resolved again on the next request.
      Me.moDefGenServer = Nothing

   End Sub

   <Description("Returns a string that represents the data found at the specified row / column")> _
   Public Function DataString( _
   <Description("The row containing the required data.")> ByVal voRow As DataRow, _
   <Description("The column within the specified row containing the data.")> ByVal voCol As DataColumn) As String

      Dim vData As Object
      vData = voRow.Item(voCol)
      ' Database nulls become an empty string; any other value uses its ToString form.
      If IsDBNull(vData) Then
         Return ""
      End If
      Return vData.ToString

   End Function

   Public Overrides Sub SetSelectedValue(ByVal vsSelectedValue As String)
      MyBase.SetSelectedValue(vsSelectedValue)
      Me.moDefGenServer = Nothing '*|| Causes new init on request
   End Sub


   ''' <summary>
   ''' Forwards warnings raised by the current handler to the current warning script, if there is
   ''' one.
   ''' </summary>
   Private Sub moDefGenServer_Warning(ByVal sender As Object, ByVal e As DBServerGenHandler.WarningEventArgs) Handles moDefGenServer.Warning

      pWarning(e.WarningMessage)

   End Sub

End Class
