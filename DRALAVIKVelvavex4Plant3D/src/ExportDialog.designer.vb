<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportDialog))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lBlockPos = New System.Windows.Forms.Label()
        Me.lEdim = New System.Windows.Forms.Label()
        Me.lLdim = New System.Windows.Forms.Label()
        Me.lEdimInfo = New System.Windows.Forms.Label()
        Me.lLdimInfo = New System.Windows.Forms.Label()
        Me.lBlockPosInfo = New System.Windows.Forms.Label()
        Me.lBlockPosUnits = New System.Windows.Forms.Label()
        Me.lEdimUnits = New System.Windows.Forms.Label()
        Me.lLDimUnits = New System.Windows.Forms.Label()
        Me.tbBlockPos = New System.Windows.Forms.TextBox()
        Me.tbEdim = New System.Windows.Forms.TextBox()
        Me.tbLdim = New System.Windows.Forms.TextBox()
        Me.cbArtNo = New System.Windows.Forms.ComboBox()
        Me.btnCreate_DWGs = New System.Windows.Forms.Button()
        Me.btnInsertPart = New System.Windows.Forms.Button()
        Me.chkbPartStartCurrent = New System.Windows.Forms.CheckBox()
        Me.cbOnlyCurrPrdGrp = New System.Windows.Forms.CheckBox()
        Me.chkbTypeStartCurrent = New System.Windows.Forms.CheckBox()
        Me.cbType71_72 = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tbExportDir = New System.Windows.Forms.TextBox()
        Me.chkbOnlyCurrPart = New System.Windows.Forms.CheckBox()
        Me.chkbCreateSubFolder = New System.Windows.Forms.CheckBox()
        Me.pbParts = New System.Windows.Forms.ProgressBar()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pbTypes = New System.Windows.Forms.ProgressBar()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'lBlockPos
        '
        Me.lBlockPos.AccessibleDescription = Nothing
        Me.lBlockPos.AccessibleName = Nothing
        resources.ApplyResources(Me.lBlockPos, "lBlockPos")
        Me.lBlockPos.Font = Nothing
        Me.lBlockPos.Name = "lBlockPos"
        '
        'lEdim
        '
        Me.lEdim.AccessibleDescription = Nothing
        Me.lEdim.AccessibleName = Nothing
        resources.ApplyResources(Me.lEdim, "lEdim")
        Me.lEdim.Font = Nothing
        Me.lEdim.Name = "lEdim"
        '
        'lLdim
        '
        Me.lLdim.AccessibleDescription = Nothing
        Me.lLdim.AccessibleName = Nothing
        resources.ApplyResources(Me.lLdim, "lLdim")
        Me.lLdim.Font = Nothing
        Me.lLdim.Name = "lLdim"
        '
        'lEdimInfo
        '
        Me.lEdimInfo.AccessibleDescription = Nothing
        Me.lEdimInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.lEdimInfo, "lEdimInfo")
        Me.lEdimInfo.Font = Nothing
        Me.lEdimInfo.Name = "lEdimInfo"
        '
        'lLdimInfo
        '
        Me.lLdimInfo.AccessibleDescription = Nothing
        Me.lLdimInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.lLdimInfo, "lLdimInfo")
        Me.lLdimInfo.Font = Nothing
        Me.lLdimInfo.Name = "lLdimInfo"
        '
        'lBlockPosInfo
        '
        Me.lBlockPosInfo.AccessibleDescription = Nothing
        Me.lBlockPosInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.lBlockPosInfo, "lBlockPosInfo")
        Me.lBlockPosInfo.Font = Nothing
        Me.lBlockPosInfo.Name = "lBlockPosInfo"
        '
        'lBlockPosUnits
        '
        Me.lBlockPosUnits.AccessibleDescription = Nothing
        Me.lBlockPosUnits.AccessibleName = Nothing
        resources.ApplyResources(Me.lBlockPosUnits, "lBlockPosUnits")
        Me.lBlockPosUnits.Font = Nothing
        Me.lBlockPosUnits.Name = "lBlockPosUnits"
        '
        'lEdimUnits
        '
        Me.lEdimUnits.AccessibleDescription = Nothing
        Me.lEdimUnits.AccessibleName = Nothing
        resources.ApplyResources(Me.lEdimUnits, "lEdimUnits")
        Me.lEdimUnits.Font = Nothing
        Me.lEdimUnits.Name = "lEdimUnits"
        '
        'lLDimUnits
        '
        Me.lLDimUnits.AccessibleDescription = Nothing
        Me.lLDimUnits.AccessibleName = Nothing
        resources.ApplyResources(Me.lLDimUnits, "lLDimUnits")
        Me.lLDimUnits.Font = Nothing
        Me.lLDimUnits.Name = "lLDimUnits"
        '
        'tbBlockPos
        '
        Me.tbBlockPos.AccessibleDescription = Nothing
        Me.tbBlockPos.AccessibleName = Nothing
        resources.ApplyResources(Me.tbBlockPos, "tbBlockPos")
        Me.tbBlockPos.BackgroundImage = Nothing
        Me.tbBlockPos.Font = Nothing
        Me.tbBlockPos.Name = "tbBlockPos"
        '
        'tbEdim
        '
        Me.tbEdim.AccessibleDescription = Nothing
        Me.tbEdim.AccessibleName = Nothing
        resources.ApplyResources(Me.tbEdim, "tbEdim")
        Me.tbEdim.BackgroundImage = Nothing
        Me.tbEdim.Font = Nothing
        Me.tbEdim.Name = "tbEdim"
        '
        'tbLdim
        '
        Me.tbLdim.AccessibleDescription = Nothing
        Me.tbLdim.AccessibleName = Nothing
        resources.ApplyResources(Me.tbLdim, "tbLdim")
        Me.tbLdim.BackgroundImage = Nothing
        Me.tbLdim.Font = Nothing
        Me.tbLdim.Name = "tbLdim"
        '
        'cbArtNo
        '
        Me.cbArtNo.AccessibleDescription = Nothing
        Me.cbArtNo.AccessibleName = Nothing
        resources.ApplyResources(Me.cbArtNo, "cbArtNo")
        Me.cbArtNo.BackgroundImage = Nothing
        Me.cbArtNo.Font = Nothing
        Me.cbArtNo.FormattingEnabled = True
        Me.cbArtNo.Name = "cbArtNo"
        '
        'btnCreate_DWGs
        '
        Me.btnCreate_DWGs.AccessibleDescription = Nothing
        Me.btnCreate_DWGs.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCreate_DWGs, "btnCreate_DWGs")
        Me.btnCreate_DWGs.BackgroundImage = Nothing
        Me.btnCreate_DWGs.Font = Nothing
        Me.btnCreate_DWGs.Name = "btnCreate_DWGs"
        Me.btnCreate_DWGs.UseVisualStyleBackColor = True
        '
        'btnInsertPart
        '
        Me.btnInsertPart.AccessibleDescription = Nothing
        Me.btnInsertPart.AccessibleName = Nothing
        resources.ApplyResources(Me.btnInsertPart, "btnInsertPart")
        Me.btnInsertPart.BackgroundImage = Nothing
        Me.btnInsertPart.Font = Nothing
        Me.btnInsertPart.Name = "btnInsertPart"
        Me.btnInsertPart.UseVisualStyleBackColor = True
        '
        'chkbPartStartCurrent
        '
        Me.chkbPartStartCurrent.AccessibleDescription = Nothing
        Me.chkbPartStartCurrent.AccessibleName = Nothing
        resources.ApplyResources(Me.chkbPartStartCurrent, "chkbPartStartCurrent")
        Me.chkbPartStartCurrent.BackgroundImage = Nothing
        Me.chkbPartStartCurrent.Font = Nothing
        Me.chkbPartStartCurrent.Name = "chkbPartStartCurrent"
        Me.chkbPartStartCurrent.UseVisualStyleBackColor = True
        '
        'cbOnlyCurrPrdGrp
        '
        Me.cbOnlyCurrPrdGrp.AccessibleDescription = Nothing
        Me.cbOnlyCurrPrdGrp.AccessibleName = Nothing
        resources.ApplyResources(Me.cbOnlyCurrPrdGrp, "cbOnlyCurrPrdGrp")
        Me.cbOnlyCurrPrdGrp.BackgroundImage = Nothing
        Me.cbOnlyCurrPrdGrp.Font = Nothing
        Me.cbOnlyCurrPrdGrp.Name = "cbOnlyCurrPrdGrp"
        Me.cbOnlyCurrPrdGrp.UseVisualStyleBackColor = True
        '
        'chkbTypeStartCurrent
        '
        Me.chkbTypeStartCurrent.AccessibleDescription = Nothing
        Me.chkbTypeStartCurrent.AccessibleName = Nothing
        resources.ApplyResources(Me.chkbTypeStartCurrent, "chkbTypeStartCurrent")
        Me.chkbTypeStartCurrent.BackgroundImage = Nothing
        Me.chkbTypeStartCurrent.Font = Nothing
        Me.chkbTypeStartCurrent.Name = "chkbTypeStartCurrent"
        Me.chkbTypeStartCurrent.UseVisualStyleBackColor = True
        '
        'cbType71_72
        '
        Me.cbType71_72.AccessibleDescription = Nothing
        Me.cbType71_72.AccessibleName = Nothing
        resources.ApplyResources(Me.cbType71_72, "cbType71_72")
        Me.cbType71_72.BackgroundImage = Nothing
        Me.cbType71_72.Font = Nothing
        Me.cbType71_72.Name = "cbType71_72"
        Me.cbType71_72.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleDescription = Nothing
        Me.PictureBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BackgroundImage = Nothing
        Me.PictureBox1.Font = Nothing
        Me.PictureBox1.Image = My.Resources.Resources.Typ11
        Me.PictureBox1.ImageLocation = Nothing
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.tbLdim)
        Me.GroupBox2.Controls.Add(Me.lBlockPos)
        Me.GroupBox2.Controls.Add(Me.lEdim)
        Me.GroupBox2.Controls.Add(Me.lLdim)
        Me.GroupBox2.Controls.Add(Me.lEdimInfo)
        Me.GroupBox2.Controls.Add(Me.lLdimInfo)
        Me.GroupBox2.Controls.Add(Me.lBlockPosInfo)
        Me.GroupBox2.Controls.Add(Me.lBlockPosUnits)
        Me.GroupBox2.Controls.Add(Me.lEdimUnits)
        Me.GroupBox2.Controls.Add(Me.tbEdim)
        Me.GroupBox2.Controls.Add(Me.lLDimUnits)
        Me.GroupBox2.Controls.Add(Me.tbBlockPos)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cbType
        '
        Me.cbType.AccessibleDescription = Nothing
        Me.cbType.AccessibleName = Nothing
        resources.ApplyResources(Me.cbType, "cbType")
        Me.cbType.BackgroundImage = Nothing
        Me.cbType.Font = Nothing
        Me.cbType.Name = "cbType"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        '
        'Timer1
        '
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = Nothing
        Me.Button1.AccessibleName = Nothing
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.BackgroundImage = Nothing
        Me.Button1.Font = Nothing
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tbExportDir
        '
        Me.tbExportDir.AccessibleDescription = Nothing
        Me.tbExportDir.AccessibleName = Nothing
        resources.ApplyResources(Me.tbExportDir, "tbExportDir")
        Me.tbExportDir.BackgroundImage = Nothing
        Me.tbExportDir.Font = Nothing
        Me.tbExportDir.Name = "tbExportDir"
        Me.tbExportDir.ReadOnly = True
        '
        'chkbOnlyCurrPart
        '
        Me.chkbOnlyCurrPart.AccessibleDescription = Nothing
        Me.chkbOnlyCurrPart.AccessibleName = Nothing
        resources.ApplyResources(Me.chkbOnlyCurrPart, "chkbOnlyCurrPart")
        Me.chkbOnlyCurrPart.BackgroundImage = Nothing
        Me.chkbOnlyCurrPart.Font = Nothing
        Me.chkbOnlyCurrPart.Name = "chkbOnlyCurrPart"
        Me.chkbOnlyCurrPart.UseVisualStyleBackColor = True
        '
        'chkbCreateSubFolder
        '
        Me.chkbCreateSubFolder.AccessibleDescription = Nothing
        Me.chkbCreateSubFolder.AccessibleName = Nothing
        resources.ApplyResources(Me.chkbCreateSubFolder, "chkbCreateSubFolder")
        Me.chkbCreateSubFolder.BackgroundImage = Nothing
        Me.chkbCreateSubFolder.Checked = True
        Me.chkbCreateSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkbCreateSubFolder.Font = Nothing
        Me.chkbCreateSubFolder.Name = "chkbCreateSubFolder"
        Me.chkbCreateSubFolder.UseVisualStyleBackColor = True
        '
        'pbParts
        '
        Me.pbParts.AccessibleDescription = Nothing
        Me.pbParts.AccessibleName = Nothing
        resources.ApplyResources(Me.pbParts, "pbParts")
        Me.pbParts.BackgroundImage = Nothing
        Me.pbParts.Font = Nothing
        Me.pbParts.Name = "pbParts"
        Me.pbParts.Step = 1
        '
        'Label12
        '
        Me.Label12.AccessibleDescription = Nothing
        Me.Label12.AccessibleName = Nothing
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Font = Nothing
        Me.Label12.Name = "Label12"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'pbTypes
        '
        Me.pbTypes.AccessibleDescription = Nothing
        Me.pbTypes.AccessibleName = Nothing
        resources.ApplyResources(Me.pbTypes, "pbTypes")
        Me.pbTypes.BackgroundImage = Nothing
        Me.pbTypes.Font = Nothing
        Me.pbTypes.Name = "pbTypes"
        Me.pbTypes.Step = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AccessibleDescription = Nothing
        Me.StatusStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.BackgroundImage = Nothing
        Me.StatusStrip1.Font = Nothing
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AccessibleDescription = Nothing
        Me.ToolStripStatusLabel1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        Me.ToolStripStatusLabel1.BackgroundImage = Nothing
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        '
        'ExportDialog
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pbTypes)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.pbParts)
        Me.Controls.Add(Me.chkbCreateSubFolder)
        Me.Controls.Add(Me.chkbOnlyCurrPart)
        Me.Controls.Add(Me.chkbPartStartCurrent)
        Me.Controls.Add(Me.btnCreate_DWGs)
        Me.Controls.Add(Me.btnInsertPart)
        Me.Controls.Add(Me.cbOnlyCurrPrdGrp)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.chkbTypeStartCurrent)
        Me.Controls.Add(Me.tbExportDir)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cbType71_72)
        Me.Controls.Add(Me.cbArtNo)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.Label2)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "ExportDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lBlockPos As System.Windows.Forms.Label
    Friend WithEvents lEdim As System.Windows.Forms.Label
    Friend WithEvents lLdim As System.Windows.Forms.Label
    Friend WithEvents lEdimInfo As System.Windows.Forms.Label
    Friend WithEvents lLdimInfo As System.Windows.Forms.Label
    Friend WithEvents lBlockPosInfo As System.Windows.Forms.Label
    Friend WithEvents lBlockPosUnits As System.Windows.Forms.Label
    Friend WithEvents lEdimUnits As System.Windows.Forms.Label
    Friend WithEvents lLDimUnits As System.Windows.Forms.Label
    Friend WithEvents tbBlockPos As System.Windows.Forms.TextBox
    Friend WithEvents tbEdim As System.Windows.Forms.TextBox
    Friend WithEvents tbLdim As System.Windows.Forms.TextBox
    Friend WithEvents cbArtNo As System.Windows.Forms.ComboBox
    Friend WithEvents btnCreate_DWGs As System.Windows.Forms.Button
    Friend WithEvents btnInsertPart As System.Windows.Forms.Button
    Friend WithEvents chkbPartStartCurrent As System.Windows.Forms.CheckBox
    Friend WithEvents cbOnlyCurrPrdGrp As System.Windows.Forms.CheckBox
    Friend WithEvents chkbTypeStartCurrent As System.Windows.Forms.CheckBox
    Friend WithEvents cbType71_72 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbExportDir As System.Windows.Forms.TextBox
    Friend WithEvents chkbOnlyCurrPart As System.Windows.Forms.CheckBox
    Friend WithEvents chkbCreateSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents pbParts As System.Windows.Forms.ProgressBar
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pbTypes As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel

End Class
