Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' 'Query Builder' data type design time settings.
''' </summary>
''' <remarks></remarks>
Public Class QueryBuilderDesignTimeSettings
    Inherits DesignTimeSettings

    ''' <summary>
    ''' The sub-item is kept so that SaveToProperty writes into the same configuration item the
    ''' constructor read from.
    ''' </summary>
    Private moAllow As CustomProperty
    Private mbAllowGroupBy As Boolean
    Private mbAllowSort As Boolean
    Private mbAllowSelectDistinct As Boolean
    Private mbAllowFieldAlias As Boolean
    Private mbAllowShow As Boolean
    ''' <summary>
    ''' The property setters change only these fields, and nothing reaches the configuration
    ''' until SaveToProperty runs.
    ''' </summary>
    Private mbAutoSelFields As Boolean
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    ''' <param name="voPropertyVarDef">The Property definition for which to obtain the design time settings.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal voPropertyVarDef As VarDefinition)
        MyBase.new(voPropertyVarDef)

        Dim oRef As VarDefinitionReference

        oRef = New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For")
        ' This reference is stored under the key "GENTYPE" while naming the "GENFOR" variable,
        ' so lookups must use the key.
        References.Add(oRef, "GENTYPE")

        oRef = New VarDefinitionReference(voPropertyVarDef, "TABLESSOURCE", "Tables Source")
        References.Add(oRef, "TABLESSOURCE")

        oRef = New VarDefinitionReference(voPropertyVarDef, "QUERYSOURCE", "Query SQL")
        References.Add(oRef, "QUERYSOURCE")

        oRef = New VarDefinitionReference(voPropertyVarDef, "DB", "Target Database")
        References.Add(oRef, "DB")


        ' Each option is read from the "OPTIONS" sub-item of the property configuration. A
        ' flag is on when Val of its stored text is nonzero, so "1" or "-1" enable it, while
        ' non-numeric text gives 0 and leaves it off.
        moAllow = voPropertyVarDef.Configuration.SubItem("OPTIONS")
        mbAllowGroupBy = Val(moAllow.Value("GroupBy")) <> 0
        mbAllowFieldAlias = Val(moAllow.Value("Alias")) <> 0
        mbAllowSort = Val(moAllow.Value("Sort")) <> 0
        mbAllowShow = Val(moAllow.Value("Show")) <> 0
        mbAllowSelectDistinct = Val(moAllow.Value("SelectDistinct")) <> 0
        mbAutoSelFields = Val(moAllow.Value("AutoSelAll")) <> 0

    End Sub
    ''' <summary>
    ''' Sets/gets a value indicating whether Group By is allowed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowGroupBy() As Boolean
        Get
            Return mbAllowGroupBy
        End Get
        Set(ByVal value As Boolean)
            mbAllowGroupBy = value
        End Set
    End Property
    ''' <summary>
    ''' Sets/gets a value indicating whether the user is allowed to enter field aliases.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowFieldAlias() As Boolean
        Get
            Return mbAllowFieldAlias
        End Get
        Set(ByVal value As Boolean)
            mbAllowFieldAlias = value
        End Set
    End Property
    ''' <summary>
    ''' Sets/gets a value indicating whether the user is allowed to specify sorting.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowSort() As Boolean
        Get
            Return mbAllowSort
        End Get
        Set(ByVal value As Boolean)
            mbAllowSort = value
        End Set
    End Property
    ''' <summary>
    ''' Sets/gets a value indicating whether the user can specify if a field is shown or not.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowShow() As Boolean
        Get
            Return mbAllowShow
        End Get
        Set(ByVal value As Boolean)
            mbAllowShow = value
        End Set
    End Property
    ''' <summary>
    ''' Sets/gets a value indicating whether the user can SELECT DISTINCT or not.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowSelectDistinct() As Boolean
        Get
            Return mbAllowSelectDistinct
        End Get
        Set(ByVal value As Boolean)
            mbAllowSelectDistinct = value
        End Set
    End Property
    ''' <summary>
    ''' Sets/gets a value indicating whether all fields appearing in the criteria are automatically selected.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AutoSelectFields() As Boolean
        Get
            Return mbAutoSelFields
        End Get
        Set(ByVal value As Boolean)
            mbAutoSelFields = value
        End Set
    End Property

    ''' <summary>
    ''' This writes every flag back under the same keys the constructor reads, so a save
    ''' followed by a new instance gives the same values. The key names here and in the
    ''' constructor must stay in step.
    ''' </summary>
    Protected Overrides Sub SaveToProperty()
        moAllow.Value("GroupBy") = psBool(mbAllowGroupBy)
        moAllow.Value("Alias") = psBool(mbAllowFieldAlias)
        moAllow.Value("Sort") = psBool(mbAllowSort)
        moAllow.Value("Show") = psBool(mbAllowShow)
        moAllow.Value("SelectDistinct") = psBool(mbAllowSelectDistinct)
        moAllow.Value("AutoSelAll") = psBool(mbAutoSelFields)
    End Sub
    ''' <summary>
    ''' This always returns "1" or "0", which Val reads back as 1 and 0 in the constructor.
    ''' </summary>
    Private Function psBool(ByVal vbValue As Boolean) As String
        Return IIf(vbValue, "1", "0")
    End Function
End Class
