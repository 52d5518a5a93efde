<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolPalette_L3Dsettings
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
        Me.tbFontHeight = New System.Windows.Forms.TextBox()
        Me.chkbChangeToModelSpace = New System.Windows.Forms.CheckBox()
        Me.chkbSkipConfirmOverride = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkbZoomToSupport = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbLayerHangermark = New System.Windows.Forms.ComboBox()
        Me.chkbWriteHangermark = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 93)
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
        Me.PictureBox1.Size = New System.Drawing.Size(387, 75)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'tbFontHeight
        '
        Me.tbFontHeight.Location = New System.Drawing.Point(95, 266)
        Me.tbFontHeight.Name = "tbFontHeight"
        Me.tbFontHeight.Size = New System.Drawing.Size(102, 20)
        Me.tbFontHeight.TabIndex = 21
        Me.tbFontHeight.Text = "50"
        '
        'chkbChangeToModelSpace
        '
        Me.chkbChangeToModelSpace.AutoSize = True
        Me.chkbChangeToModelSpace.Enabled = False
        Me.chkbChangeToModelSpace.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkbChangeToModelSpace.Location = New System.Drawing.Point(6, 115)
        Me.chkbChangeToModelSpace.Name = "chkbChangeToModelSpace"
        Me.chkbChangeToModelSpace.Size = New System.Drawing.Size(223, 17)
        Me.chkbChangeToModelSpace.TabIndex = 14
        Me.chkbChangeToModelSpace.Text = "Automatisch zum Modellbereich wechseln"
        Me.chkbChangeToModelSpace.UseVisualStyleBackColor = True
        '
        'chkbSkipConfirmOverride
        '
        Me.chkbSkipConfirmOverride.AutoSize = True
        Me.chkbSkipConfirmOverride.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkbSkipConfirmOverride.Location = New System.Drawing.Point(6, 161)
        Me.chkbSkipConfirmOverride.Name = "chkbSkipConfirmOverride"
        Me.chkbSkipConfirmOverride.Size = New System.Drawing.Size(384, 17)
        Me.chkbSkipConfirmOverride.TabIndex = 17
        Me.chkbSkipConfirmOverride.Text = "Bestätigungsdialog zum Überschreiben existierender Halterung überspringen"
        Me.chkbSkipConfirmOverride.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(3, 269)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Schrifthöhe [mm]"
        '
        'chkbZoomToSupport
        '
        Me.chkbZoomToSupport.AutoSize = True
        Me.chkbZoomToSupport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkbZoomToSupport.Location = New System.Drawing.Point(6, 138)
        Me.chkbZoomToSupport.Name = "chkbZoomToSupport"
        Me.chkbZoomToSupport.Size = New System.Drawing.Size(196, 17)
        Me.chkbZoomToSupport.TabIndex = 15
        Me.chkbZoomToSupport.Text = "Zur eingefüggten Halterung zoomen"
        Me.chkbZoomToSupport.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(3, 217)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(158, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Layer für die U-Positionsnummer"
        '
        'cbLayerHangermark
        '
        Me.cbLayerHangermark.FormattingEnabled = True
        Me.cbLayerHangermark.Location = New System.Drawing.Point(6, 233)
        Me.cbLayerHangermark.Name = "cbLayerHangermark"
        Me.cbLayerHangermark.Size = New System.Drawing.Size(193, 21)
        Me.cbLayerHangermark.TabIndex = 20
        '
        'chkbWriteHangermark
        '
        Me.chkbWriteHangermark.AutoSize = True
        Me.chkbWriteHangermark.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkbWriteHangermark.Location = New System.Drawing.Point(6, 184)
        Me.chkbWriteHangermark.Name = "chkbWriteHangermark"
        Me.chkbWriteHangermark.Size = New System.Drawing.Size(162, 17)
        Me.chkbWriteHangermark.TabIndex = 16
        Me.chkbWriteHangermark.Text = "U-Positionsnummer anzeigen"
        Me.chkbWriteHangermark.UseVisualStyleBackColor = True
        '
        'ToolPalette_L3Dsettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbFontHeight)
        Me.Controls.Add(Me.chkbChangeToModelSpace)
        Me.Controls.Add(Me.chkbSkipConfirmOverride)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkbZoomToSupport)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbLayerHangermark)
        Me.Controls.Add(Me.chkbWriteHangermark)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "ToolPalette_L3Dsettings"
        Me.Size = New System.Drawing.Size(394, 302)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tbFontHeight As System.Windows.Forms.TextBox
    Friend WithEvents chkbChangeToModelSpace As System.Windows.Forms.CheckBox
    Friend WithEvents chkbSkipConfirmOverride As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkbZoomToSupport As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbLayerHangermark As System.Windows.Forms.ComboBox
    Friend WithEvents chkbWriteHangermark As System.Windows.Forms.CheckBox

End Class
