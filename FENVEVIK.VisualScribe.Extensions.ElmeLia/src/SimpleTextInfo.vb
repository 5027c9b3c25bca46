Option Compare Text
Option Explicit On
Option Strict On

Imports System.IO
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.Xml

''' -----------------------------------------------------------------------------
''' <summary>
''' 'Simple Text' data type Value Object.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	13/2/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("'Simple Text' data type Value Object.")> Public Class SimpleTextInfo
	Inherits SimpleTextBaseInfo

	#Region " Constructor(s) "
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Creates a new instance.
		''' </summary>
		''' <param name="voBelongsToElement">The Element to which this value belongs.</param>
		''' <remarks>
		''' </remarks>
		''' <history>
		''' 	14/2/2006	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		<System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Engine.Element)
            ' This constructor does not call pInit, so TextValue stays Nothing until it is set.
            MyBase.New(voBelongsToElement)
		End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Creates a new instance for Property instances.
        ''' </summary>
        ''' <param name="voBelongsToElement">The Element to which this value belongs.</param>
        ''' <param name="voPropertyVarDef">The Node definition to which this value belongs.</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' 	6/04/2007	Intruced initialisation sub.
        ''' </history>
        ''' -----------------------------------------------------------------------------
        <System.ComponentModel.Description("Creates a new instance for Property instances.")> Public Sub New(<System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Engine.Element, <System.ComponentModel.Description("The Node definition to which this value belongs.")> ByVal voPropertyVarDef As Engine.VarDefinition)
            MyBase.New(voBelongsToElement, voPropertyVarDef)

            ' Runs after the base constructor so that PropertyXML and VarDefinition are available.
            Call pInit()
        End Sub

#End Region

#Region " Private "

    ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Initialisation Sub
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' 	6/04/2007	Created
        ''' </history>
        ''' -----------------------------------------------------------------------------
    Private Sub pInit()

        Dim oTextValueNode As XmlNode
        Dim sText As String

        ' A stored TEXTVALUE takes priority over the design-time default; a node that exists but
        ' is empty gives empty text, not the default.
        oTextValueNode = Me.PropertyXML.SelectSingleNode("TEXTVALUE")
        If oTextValueNode Is Nothing Then
            ' Any failure while reading the default, such as design-time settings of another type,
            ' is ignored and leaves the text as Nothing.
            Try
                If Me.IsProperty Then
                    sText = CType(Me.VarDefinition.DesignTimeSettings, SimpleTextDesignTimeSettings).DefaultText
                End If
            Catch ex As Exception
                ' Do nothing.
            End Try
        Else
            sText = oTextValueNode.InnerText
        End If
        ' The text is Nothing when there is no stored value and this is not a Property, or when
        ' reading the default failed.
        TextValue = sText

    End Sub
#End Region

#Region " Properties "

    ''' -----------------------------------------------------------------------------
		''' <summary>
		''' Returns the Full Text of the Info objects and its children
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' <history>
    ''' 	6/04/2007	Base class uses Reader instead of String to read the
    '''								text.  Set the value to null when saving.
		''' </history>
		''' -----------------------------------------------------------------------------
    Public Overrides Property TextValue() As String
        Get
            Return msTextValue
        End Get
        Set(ByVal Value As String)
            msTextValue = Value
            moReader = Nothing
        End Set
    End Property
    Private msTextValue As String
    Private moReader As TextReader


#End Region

#Region " Overrides "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise or save XML not held on the general text values
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	6/04/2007	Crated
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub OnSave()
        ' ***** Save the text
        modXML.AddSingleNode(Me.PropertyXML, "TEXTVALUE").InnerText = TextValue
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Reinitialisation specific members not taken care of by general members
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	6/04/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub OnRestoreFromPropertyXML()
        ' Reloading follows the same rules as construction, so a missing TEXTVALUE falls back to
        ' the design-time default again.
        Call pInit()
    End Sub

#End Region

End Class
