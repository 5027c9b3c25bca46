Partial Class ucWhereClauseDesignControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents UcTableList As ucWhereTableList
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents ucGenFor As Global.FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents chkFreeForm As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowOr As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkAllowOr = New System.Windows.Forms.CheckBox
        Me.UcTableList = New FENVEVIK.VisualScribe.Extensions.Database.ucWhereTableList
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.chkFreeForm = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkAllowOr
        '
        Me.chkAllowOr.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllowOr.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowOr.Location = New System.Drawing.Point(0, 28)
        Me.chkAllowOr.Name = "chkAllowOr"
        Me.chkAllowOr.Size = New System.Drawing.Size(180, 28)
        Me.chkAllowOr.TabIndex = 0
        Me.chkAllowOr.Text = "Allow the use of 'OR' in the WHERE Clause Builder screen"
        '
        'UcTableList
        '
        Me.UcTableList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcTableList.Name = "UcTableList"
        Me.UcTableList.Size = New System.Drawing.Size(260, 116)
        Me.UcTableList.TabIndex = 0
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.AddRange(New System.Windows.Forms.Control() {Me.UcTableList})
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(260, 116)
        Me.pnlLeft.TabIndex = 4
        '
        'pnlRight
        '
        Me.pnlRight.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucGenFor, Me.chkAllowOr, Me.chkFreeForm, Me.Panel1})
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.HelpProvider1.SetHelpKeyword(Me.pnlRight, "Parser_where_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.pnlRight, System.Windows.Forms.HelpNavigator.Topic)
        Me.pnlRight.Location = New System.Drawing.Point(260, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.HelpProvider1.SetShowHelp(Me.pnlRight, True)
        Me.pnlRight.Size = New System.Drawing.Size(180, 116)
        Me.pnlRight.TabIndex = 5
        '
        'ucGenFor
        '
        Me.ucGenFor.Caption = "The item that determines which DB to Generate for"
        Me.ucGenFor.CastingAllowed = True
        Me.ucGenFor.DataType = ""
        Me.ucGenFor.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucGenFor.Location = New System.Drawing.Point(0, 56)
        Me.ucGenFor.Name = "ucGenFor"
        Me.ucGenFor.ShowScriptBuildingTimeOption = False
        Me.ucGenFor.Size = New System.Drawing.Size(180, 40)
        Me.ucGenFor.TabIndex = 1
        Me.ucGenFor.VarReferenceKey = "GENTYPE"
        '
        'chkFreeForm
        '
        Me.chkFreeForm.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkFreeForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFreeForm.Location = New System.Drawing.Point(0, 12)
        Me.chkFreeForm.Name = "chkFreeForm"
        Me.chkFreeForm.Size = New System.Drawing.Size(180, 16)
        Me.chkFreeForm.TabIndex = 2
        Me.chkFreeForm.Text = "Allow free-form fields"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 12)
        Me.Panel1.TabIndex = 3
        '
        'ucWhereClauseDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlLeft, Me.pnlRight})
        Me.Name = "ucWhereClauseDesignControl"
        Me.Size = New System.Drawing.Size(440, 116)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
