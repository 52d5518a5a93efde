<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolPalette_DrwSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cbPartAsBlock = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbBlockGroupSelection = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbLayerSupport = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(194, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "IL3 - Modul (.NET Version) für AutoCAD"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.DRALAVIK.Velvavex4Plant3D.My.Resources.Resources.Dralavik
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(274, 59)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'cbPartAsBlock
        '
        Me.cbPartAsBlock.AutoSize = True
        Me.cbPartAsBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbPartAsBlock.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbPartAsBlock.Location = New System.Drawing.Point(6, 200)
        Me.cbPartAsBlock.Name = "cbPartAsBlock"
        Me.cbPartAsBlock.Size = New System.Drawing.Size(148, 17)
        Me.cbPartAsBlock.TabIndex = 18
        Me.cbPartAsBlock.Text = "Bauteil als Block einfügen"
        Me.cbPartAsBlock.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(3, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Halterung einfügen als"
        '
        'cbBlockGroupSelection
        '
        Me.cbBlockGroupSelection.FormattingEnabled = True
        Me.cbBlockGroupSelection.Items.AddRange(New Object() {"Block", "Gruppe"})
        Me.cbBlockGroupSelection.Location = New System.Drawing.Point(6, 161)
        Me.cbBlockGroupSelection.Name = "cbBlockGroupSelection"
        Me.cbBlockGroupSelection.Size = New System.Drawing.Size(193, 21)
        Me.cbBlockGroupSelection.Sorted = True
        Me.cbBlockGroupSelection.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(3, 93)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Layer die Halterung"
        '
        'cbLayerSupport
        '
        Me.cbLayerSupport.FormattingEnabled = True
        Me.cbLayerSupport.Location = New System.Drawing.Point(6, 109)
        Me.cbLayerSupport.Name = "cbLayerSupport"
        Me.cbLayerSupport.Size = New System.Drawing.Size(193, 21)
        Me.cbLayerSupport.Sorted = True
        Me.cbLayerSupport.TabIndex = 16
        '
        'ToolPalette_DrwSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbPartAsBlock)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbBlockGroupSelection)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbLayerSupport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "ToolPalette_DrwSettings"
        Me.Size = New System.Drawing.Size(280, 222)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbPartAsBlock As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbBlockGroupSelection As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbLayerSupport As System.Windows.Forms.ComboBox

End Class
