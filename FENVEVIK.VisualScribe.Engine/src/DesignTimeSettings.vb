Imports System.ComponentModel

''' <summary>The Base class for all Design Time Settings classes</summary>
<Description("The Base class for all Design Time Settings classes")> _
Public MustInherit Class DesignTimeSettings
  ''' <summary>
  ''' Nothing is allowed here; Save then does nothing.
  ''' </summary>
  Private moPropertyVarDef As VarDefinition
  ''' <summary>When overridden, saves any changes back to the VarDefinition.Configuration</summary>
  <Description("When overridden, saves any changes back to the VarDefinition.Configuration")> _
  Protected MustOverride Sub SaveToProperty()
  Private moRefs As VarDefinitionReferenceDictionary
  ''' <summary>Creates a new instance.</summary>
  <Description("Creates a new instance.")> _
  Public Sub New(<Description("The Property VarDefinition for which this object is providing design time settings.")> ByVal voPropertyVarDef As VarDefinition)
    moPropertyVarDef = voPropertyVarDef
  End Sub
  ''' <summary>A list of references defined at Design time for this item</summary>
  <Description("A list of references defined at Design time for this item")> _
  Public Overridable Function References() As VarDefinitionReferenceDictionary
    ' Created on first request, so the base References never returns Nothing.
    If moRefs Is Nothing Then
      moRefs = New VarDefinitionReferenceDictionary
    End If
    Return moRefs
  End Function
  ''' <summary>Saves any changes made back to the VarDefinition</summary>
  <Description("Saves any changes made back to the VarDefinition")> _
  Public Sub Save()
    If moPropertyVarDef IsNot Nothing Then
      ' Only Property definitions persist their settings; other definition types are left
      ' unchanged.
      If moPropertyVarDef.DefType = enumVarDefType.vdtProperty Then
        ' The settings are saved before the references.
        Me.SaveToProperty()
        ' An override of References may return Nothing; the references are then not saved.
        If References() IsNot Nothing Then
          References.Save()
        End If
      End If
    End If
  End Sub
  ''' <summary>Returns the Property VarDefinition for which this object is providing design time settings.</summary>
  <Description("Returns the Property VarDefinition for which this object is providing design time settings.")> _
  Protected ReadOnly Property PropertyVarDef() As VarDefinition
    Get
      Return moPropertyVarDef
    End Get
  End Property
End Class
