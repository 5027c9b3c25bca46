<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucQueryBuilderDesignControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ucDB As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents ucQuery As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents ucTablesSource As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents chkAllowGroupBy As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowSort As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowAlias As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowShow As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomL As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomM As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomR As System.Windows.Forms.Panel
    Friend WithEvents chkShowDistinct As System.Windows.Forms.CheckBox
    Friend WithEvents chkAssumeAllFields As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucDB = New FENVEVIK.VisualScribe.Utility.ucNodeSelector()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.ucQuery = New FENVEVIK.VisualScribe.Utility.ucNodeSelector()
        Me.chkAllowAlias = New System.Windows.Forms.CheckBox()
        Me.chkAllowGroupBy = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector()
        Me.ucTablesSource = New FENVEVIK.VisualScribe.Utility.ucNodeSelector()
        Me.chkAllowShow = New System.Windows.Forms.CheckBox()
        Me.chkAllowSort = New System.Windows.Forms.CheckBox()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlBottomR = New System.Windows.Forms.Panel()
        Me.chkAssumeAllFields = New System.Windows.Forms.CheckBox()
        Me.chkShowDistinct = New System.Windows.Forms.CheckBox()
        Me.pnlBottomM = New System.Windows.Forms.Panel()
        Me.pnlBottomL = New System.Windows.Forms.Panel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.pnlLeft.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomR.SuspendLayout()
        Me.pnlBottomM.SuspendLayout()
        Me.pnlBottomL.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucDB
        '
        Me.ucDB.Caption = "Select the Database to execute preview queries against:"
        Me.ucDB.CastingAllowed = True
        Me.ucDB.DataType = ""
        Me.ucDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucDB.Name = "ucDB"
        Me.ucDB.ShowScriptBuildingTimeOption = True
        Me.ucDB.Size = New System.Drawing.Size(296, 40)
        Me.ucDB.TabIndex = 0
        Me.ucDB.VarReferenceKey = "DB"
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucQuery, Me.ucDB})
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(296, 76)
        Me.pnlLeft.TabIndex = 0
        '
        'ucQuery
        '
        Me.ucQuery.Caption = "Select the item which provides a query preview:"
        Me.ucQuery.CastingAllowed = True
        Me.ucQuery.DataType = ""
        Me.ucQuery.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucQuery.Location = New System.Drawing.Point(0, 40)
        Me.ucQuery.Name = "ucQuery"
        Me.ucQuery.ShowScriptBuildingTimeOption = False
        Me.ucQuery.Size = New System.Drawing.Size(296, 40)
        Me.ucQuery.TabIndex = 1
        Me.ucQuery.VarReferenceKey = "QUERYSOURCE"
        '
        'chkAllowAlias
        '
        Me.chkAllowAlias.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllowAlias.Location = New System.Drawing.Point(0, 16)
        Me.chkAllowAlias.Name = "chkAllowAlias"
        Me.chkAllowAlias.Size = New System.Drawing.Size(160, 16)
        Me.chkAllowAlias.TabIndex = 1
        Me.chkAllowAlias.Text = "Allow Field Alias"
        '
        'chkAllowGroupBy
        '
        Me.chkAllowGroupBy.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllowGroupBy.Name = "chkAllowGroupBy"
        Me.chkAllowGroupBy.Size = New System.Drawing.Size(160, 16)
        Me.chkAllowGroupBy.TabIndex = 0
        Me.chkAllowGroupBy.Text = "Allow 'Group By'"
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucGenFor, Me.ucTablesSource})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(296, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(296, 76)
        Me.Panel2.TabIndex = 1
        '
        'ucGenFor
        '
        Me.ucGenFor.Caption = "Select the Item that determines which Database to Generate for"
        Me.ucGenFor.CastingAllowed = True
        Me.ucGenFor.DataType = ""
        Me.ucGenFor.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucGenFor.Location = New System.Drawing.Point(0, 40)
        Me.ucGenFor.Name = "ucGenFor"
        Me.ucGenFor.ShowScriptBuildingTimeOption = False
        Me.ucGenFor.Size = New System.Drawing.Size(296, 40)
        Me.ucGenFor.TabIndex = 1
        Me.ucGenFor.VarReferenceKey = "GENTYPE"
        '
        'ucTablesSource
        '
        Me.ucTablesSource.Caption = "Select the source of the Database Tables to use."
        Me.ucTablesSource.CastingAllowed = True
        Me.ucTablesSource.DataType = ""
        Me.ucTablesSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTablesSource.Name = "ucTablesSource"
        Me.ucTablesSource.ShowScriptBuildingTimeOption = False
        Me.ucTablesSource.Size = New System.Drawing.Size(296, 40)
        Me.ucTablesSource.TabIndex = 0
        Me.ucTablesSource.VarReferenceKey = "TABLESSOURCE"
        '
        'chkAllowShow
        '
        Me.chkAllowShow.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllowShow.Location = New System.Drawing.Point(0, 16)
        Me.chkAllowShow.Name = "chkAllowShow"
        Me.chkAllowShow.Size = New System.Drawing.Size(164, 16)
        Me.chkAllowShow.TabIndex = 1
        Me.chkAllowShow.Text = "Allow 'Show'"
        '
        'chkAllowSort
        '
        Me.chkAllowSort.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllowSort.Name = "chkAllowSort"
        Me.chkAllowSort.Size = New System.Drawing.Size(164, 16)
        Me.chkAllowSort.TabIndex = 0
        Me.chkAllowSort.Text = "Allow Sort"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2, Me.pnlLeft})
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(592, 76)
        Me.pnlTop.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlBottomR, Me.pnlBottomM, Me.pnlBottomL})
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 76)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(592, 224)
        Me.pnlBottom.TabIndex = 8
        '
        'pnlBottomR
        '
        Me.pnlBottomR.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAssumeAllFields, Me.chkShowDistinct})
        Me.pnlBottomR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomR.Location = New System.Drawing.Point(324, 0)
        Me.pnlBottomR.Name = "pnlBottomR"
        Me.pnlBottomR.Size = New System.Drawing.Size(268, 224)
        Me.pnlBottomR.TabIndex = 2
        '
        'chkAssumeAllFields
        '
        Me.chkAssumeAllFields.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAssumeAllFields.Location = New System.Drawing.Point(0, 16)
        Me.chkAssumeAllFields.Name = "chkAssumeAllFields"
        Me.chkAssumeAllFields.Size = New System.Drawing.Size(268, 16)
        Me.chkAssumeAllFields.TabIndex = 1
        Me.chkAssumeAllFields.Text = "All fields are auto selected"
        '
        'chkShowDistinct
        '
        Me.chkShowDistinct.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkShowDistinct.Name = "chkShowDistinct"
        Me.chkShowDistinct.Size = New System.Drawing.Size(268, 16)
        Me.chkShowDistinct.TabIndex = 0
        Me.chkShowDistinct.Text = "Allow 'Select DISTINCT'"
        '
        'pnlBottomM
        '
        Me.pnlBottomM.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAllowShow, Me.chkAllowSort})
        Me.pnlBottomM.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBottomM.Location = New System.Drawing.Point(160, 0)
        Me.pnlBottomM.Name = "pnlBottomM"
        Me.pnlBottomM.Size = New System.Drawing.Size(164, 224)
        Me.pnlBottomM.TabIndex = 1
        '
        'pnlBottomL
        '
        Me.pnlBottomL.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAllowAlias, Me.chkAllowGroupBy})
        Me.pnlBottomL.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBottomL.Name = "pnlBottomL"
        Me.pnlBottomL.Size = New System.Drawing.Size(160, 224)
        Me.pnlBottomL.TabIndex = 0
        '
        'ucQueryBuilderDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlBottom, Me.pnlTop})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_queryb_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucQueryBuilderDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(592, 300)
        Me.pnlLeft.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomR.ResumeLayout(False)
        Me.pnlBottomM.ResumeLayout(False)
        Me.pnlBottomL.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
