''' <summary>
''' Tag of a tree node in the library list: the object shown (Value), the object that acts for it
''' (Action: an editor control, an ITreeAction, or Nothing) and what kind of node it is.
''' </summary>
Public Class TreeNodeTag

    Public Enum NodeType
        Unknown
        Library
        Libraries
        Template
        Templates
        ProjectProperties
        [Property]
        PredefPropertyDefs
        PropertyDef
        PropertyItem
    End Enum

    Private moValue As Object
    Private moAction As Object
    Private mnType As NodeType

    Public Sub New(ByVal voValue As Object, ByVal voAction As Object, ByVal vnType As NodeType)
        moValue = voValue
        moAction = voAction
        mnType = vnType
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return moValue
        End Get
    End Property

    Public ReadOnly Property Action() As Object
        Get
            Return moAction
        End Get
    End Property

    Public ReadOnly Property Type() As NodeType
        Get
            Return mnType
        End Get
    End Property
End Class

''' <summary>
''' Action behind a tree node that can be dragged onto the work area.
''' </summary>
Public Interface ITreeAction
    Function DragOK() As Boolean
    ''' <summary>Adds what the node stands for to the work area at voPt; True when something was added.</summary>
    Function DropToWorkArea(ByVal voWorkArea As Engine.Elements, ByVal voPt As System.Drawing.Point) As Boolean
    Function RightClickMenu() As System.Windows.Forms.ContextMenu
End Interface

''' <summary>
''' Editor of a project property that also dresses its own tree node (text, icon).
''' </summary>
Public Interface IProjectPropertyTreeItem
    Sub Init(ByVal voPropertyNode As System.Windows.Forms.TreeNode, ByVal voImageReference As ImageReference)
End Interface
