Option Compare Text
Option Explicit On
Option Strict On

Imports FENVEVIK.VisualScribe.Engine

''' -----------------------------------------------------------------------------
''' <summary>
''' 'Simple Text' data type design time settings. 
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	13/2/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("'Simple Text' data type design time settings.")> Public Class SimpleTextDesignTimeSettings
    Inherits Engine.DesignTimeSettings

    ''' <summary>
    ''' Handles to the configuration entries are kept so SaveToProperty writes back to the same
    ''' entries the constructor read.
    ''' </summary>
    Private moHide As Engine.CustomProperty
	Private moDefaultText As Engine.CustomProperty
	Private moSpaceBanned As Engine.CustomProperty

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Creates a new instance.
	''' </summary>
	''' <param name="voPropertyVarDef">The Property definition for which to obtain 
	''' the design time settings.</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	13/2/2006	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition)
        MyBase.New(voPropertyVarDef)

        ' All three settings are read from sub-items of the DEFAULTS configuration entry.
        moDefaultText = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("DEFAULTTEXT")
        moSpaceBanned = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("SPACESBANNED")
        moHide = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("HIDE")
		Me.DefaultText = moDefaultText.Value
		' Stored as a "spaces banned" flag, so it is inverted: "1" gives AllowSpaces False, while
		' "0", an empty string or non-numeric text gives Val 0 and allows spaces.
		Me.AllowSpaces = (Val(moSpaceBanned.Value) = 0)
		' Any non-zero value hides the property; "0", empty or non-numeric text leaves it shown.
		Me.HideFromUser = Not (Val(Me.moHide.Value) = 0)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Saves the value of the settings.
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	14/2/2006	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	Protected Overrides Sub SaveToProperty()
		With Me
			' Only the default-text handle is tested; the two flag handles are written under the
			' same test.
			If Not moDefaultText Is Nothing Then
				moDefaultText.Value = .DefaultText
				' Written inverted to match the reading in the constructor; CStr is needed because
				' IIf returns Object under Option Strict.
				moSpaceBanned.Value = CStr(IIf(.AllowSpaces, "0", "1"))
                moHide.Value = CStr(IIf(.HideFromUser, "1", "0"))
            End If
		End With
	End Sub

	#Region " Declarations "
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Sets/gets the default text value.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' <history>
		''' 	14/2/2006	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		<System.ComponentModel.Description("Sets/gets the default text value.")> Public DefaultText As String
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Sets/gets a value to indicate if spaces may be entered by the user.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' <history>
		''' 	14/2/2006	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		<System.ComponentModel.Description("Sets/gets a value to indicate if spaces may be entered by the user.")> Public AllowSpaces As Boolean
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Sets/gets a value the indicates if any interface is presented to the user 
		''' at Script Building Time.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' <history>
		''' 	14/2/2006	Created
		''' </history>
		''' -----------------------------------------------------------------------------
		<System.ComponentModel.Description("Sets/gets a value the indicates if any interface is presented to the user at Script Building Time.")> Public HideFromUser As Boolean
	#End Region

End Class
