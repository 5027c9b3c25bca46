Partial Class ucXMLListDesign
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ucXMLTextSource As VisualScribe.Utility.ucNodeSelector
    Friend WithEvents txtItemXPath As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucXMLTextSource = New VisualScribe.Utility.ucNodeSelector
        Me.txtItemXPath = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtValueXPath = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDisplayXPath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucXMLTextSource
        '
        Me.ucXMLTextSource.Caption = "Select the Text source that provides the XML to be interepreted."
        Me.ucXMLTextSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucXMLTextSource.Location = New System.Drawing.Point(0, 0)
        Me.ucXMLTextSource.Name = "ucXMLTextSource"
        Me.ucXMLTextSource.Size = New System.Drawing.Size(364, 40)
        Me.ucXMLTextSource.TabIndex = 0
        Me.ucXMLTextSource.VarReferenceKey = "XMLTEXTSOURCE"
        '
        'txtItemXPath
        '
        Me.txtItemXPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItemXPath.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtItemXPath.Location = New System.Drawing.Point(204, 0)
        Me.txtItemXPath.Name = "txtItemXPath"
        Me.txtItemXPath.Size = New System.Drawing.Size(160, 18)
        Me.txtItemXPath.TabIndex = 1
        Me.txtItemXPath.Text = "txtItemXPath"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtValueXPath)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtDisplayXPath)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtItemXPath)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(364, 80)
        Me.Panel1.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "XPath query identifying item value in each item"
        '
        'txtValueXPath
        '
        Me.txtValueXPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueXPath.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValueXPath.Location = New System.Drawing.Point(204, 44)
        Me.txtValueXPath.Name = "txtValueXPath"
        Me.txtValueXPath.Size = New System.Drawing.Size(160, 18)
        Me.txtValueXPath.TabIndex = 5
        Me.txtValueXPath.Text = "TextBox2"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "XPath query identifying display text in each item"
        '
        'txtDisplayXPath
        '
        Me.txtDisplayXPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayXPath.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplayXPath.Location = New System.Drawing.Point(204, 24)
        Me.txtDisplayXPath.Name = "txtDisplayXPath"
        Me.txtDisplayXPath.Size = New System.Drawing.Size(160, 18)
        Me.txtDisplayXPath.TabIndex = 3
        Me.txtDisplayXPath.Text = "TextBox1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(36, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "XPath query identifying each Item in list"
        '
        'ucXMLListDesign
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ucXMLTextSource)
        Me.Name = "ucXMLListDesign"
        Me.Size = New System.Drawing.Size(364, 176)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayXPath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtValueXPath As System.Windows.Forms.TextBox

End Class
