<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlg_VelvavexAcadPlugInSettings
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
        Me.ToolPalette_DrwSettings1 = New DRALAVIK.Velvavex4Plant3D.ToolPalette_DrwSettings()
        Me.ToolPalette_L3Dsettings1 = New DRALAVIK.Velvavex4Plant3D.ToolPalette_L3Dsettings()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ToolPalette_DrwSettings1
        '
        Me.ToolPalette_DrwSettings1.Location = New System.Drawing.Point(3, 3)
        Me.ToolPalette_DrwSettings1.Name = "ToolPalette_DrwSettings1"
        Me.ToolPalette_DrwSettings1.Size = New System.Drawing.Size(280, 222)
        Me.ToolPalette_DrwSettings1.TabIndex = 0
        '
        'ToolPalette_L3Dsettings1
        '
        Me.ToolPalette_L3Dsettings1.Location = New System.Drawing.Point(289, 3)
        Me.ToolPalette_L3Dsettings1.Name = "ToolPalette_L3Dsettings1"
        Me.ToolPalette_L3Dsettings1.Size = New System.Drawing.Size(394, 302)
        Me.ToolPalette_L3Dsettings1.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(527, 311)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(608, 311)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlg_VelvavexAcadPlugInSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(689, 340)
        Me.Controls.Add(Me.ToolPalette_DrwSettings1)
        Me.Controls.Add(Me.ToolPalette_L3Dsettings1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlg_VelvavexAcadPlugInSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Einstellungen"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolPalette_DrwSettings1 As DRALAVIK.Velvavex4Plant3D.ToolPalette_DrwSettings
    Friend WithEvents ToolPalette_L3Dsettings1 As DRALAVIK.Velvavex4Plant3D.ToolPalette_L3Dsettings
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
