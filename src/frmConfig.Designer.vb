<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtXMLDirectory = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ccToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDirectory = New System.Windows.Forms.Button()
        Me.btnXMLLoadDirectory = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtXMLLoadDirectory = New System.Windows.Forms.TextBox()
        Me.txtDocType = New System.Windows.Forms.TextBox()
        Me.txtCatalog = New System.Windows.Forms.TextBox()
        Me.txtImageDocType = New System.Windows.Forms.TextBox()
        Me.txtImageCatalog = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtXMLDirectory
        '
        Me.txtXMLDirectory.Location = New System.Drawing.Point(8, 28)
        Me.txtXMLDirectory.Name = "txtXMLDirectory"
        Me.txtXMLDirectory.Size = New System.Drawing.Size(446, 20)
        Me.txtXMLDirectory.TabIndex = 0
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(135, 13)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "[Content Central HotFolder]"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 55)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(149, 13)
        Me.Label18.TabIndex = 36
        Me.Label18.Text = "[Natural Forms Root Directory]"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(346, 275)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(71, 23)
        Me.cmdSave.TabIndex = 6
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(422, 275)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(71, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDirectory
        '
        Me.btnDirectory.Location = New System.Drawing.Point(464, 28)
        Me.btnDirectory.Name = "btnDirectory"
        Me.btnDirectory.Size = New System.Drawing.Size(33, 23)
        Me.btnDirectory.TabIndex = 1
        Me.btnDirectory.Text = "..."
        Me.btnDirectory.UseVisualStyleBackColor = True
        '
        'btnXMLLoadDirectory
        '
        Me.btnXMLLoadDirectory.Location = New System.Drawing.Point(464, 69)
        Me.btnXMLLoadDirectory.Name = "btnXMLLoadDirectory"
        Me.btnXMLLoadDirectory.Size = New System.Drawing.Size(33, 23)
        Me.btnXMLLoadDirectory.TabIndex = 3
        Me.btnXMLLoadDirectory.Text = "..."
        Me.btnXMLLoadDirectory.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 101)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "[Content Centrals Catalog]"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 145)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(138, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "[Content Centrals DocType]"
        '
        'txtXMLLoadDirectory
        '
        Me.txtXMLLoadDirectory.Location = New System.Drawing.Point(8, 72)
        Me.txtXMLLoadDirectory.Name = "txtXMLLoadDirectory"
        Me.txtXMLLoadDirectory.Size = New System.Drawing.Size(449, 20)
        Me.txtXMLLoadDirectory.TabIndex = 2
        '
        'txtDocType
        '
        Me.txtDocType.Location = New System.Drawing.Point(8, 161)
        Me.txtDocType.Name = "txtDocType"
        Me.txtDocType.Size = New System.Drawing.Size(449, 20)
        Me.txtDocType.TabIndex = 5
        '
        'txtCatalog
        '
        Me.txtCatalog.Location = New System.Drawing.Point(8, 117)
        Me.txtCatalog.Name = "txtCatalog"
        Me.txtCatalog.Size = New System.Drawing.Size(449, 20)
        Me.txtCatalog.TabIndex = 4
        '
        'txtImageDocType
        '
        Me.txtImageDocType.Location = New System.Drawing.Point(8, 249)
        Me.txtImageDocType.Name = "txtImageDocType"
        Me.txtImageDocType.Size = New System.Drawing.Size(449, 20)
        Me.txtImageDocType.TabIndex = 41
        '
        'txtImageCatalog
        '
        Me.txtImageCatalog.Location = New System.Drawing.Point(8, 207)
        Me.txtImageCatalog.Name = "txtImageCatalog"
        Me.txtImageCatalog.Size = New System.Drawing.Size(449, 20)
        Me.txtImageCatalog.TabIndex = 42
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 190)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(177, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "[Content Central Catalog for Images]"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 229)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(185, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "[Content Central DocType for Images]"
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 308)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtImageCatalog)
        Me.Controls.Add(Me.txtImageDocType)
        Me.Controls.Add(Me.txtCatalog)
        Me.Controls.Add(Me.txtDocType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnXMLLoadDirectory)
        Me.Controls.Add(Me.btnDirectory)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtXMLLoadDirectory)
        Me.Controls.Add(Me.txtXMLDirectory)
        Me.Name = "frmConfig"
        Me.Text = "[Configuration for Natural Forms create XML for Content Central]"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtXMLDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ccToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnDirectory As System.Windows.Forms.Button
    Friend WithEvents btnXMLLoadDirectory As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtXMLLoadDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtDocType As System.Windows.Forms.TextBox
    Friend WithEvents txtCatalog As System.Windows.Forms.TextBox
    Friend WithEvents txtImageDocType As System.Windows.Forms.TextBox
    Friend WithEvents txtImageCatalog As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
