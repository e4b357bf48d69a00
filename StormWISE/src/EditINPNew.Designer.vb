<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditINPNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.SetTabPage = New System.Windows.Forms.TabPage
        Me.SetTabControl = New System.Windows.Forms.TabControl
        Me.OneDTableTabPage = New System.Windows.Forms.TabPage
        Me.OneDTabControl = New System.Windows.Forms.TabControl
        Me.TwoDTableTabPage = New System.Windows.Forms.TabPage
        Me.TwoDTabControl = New System.Windows.Forms.TabControl
        Me.ThreeDTableTabPage = New System.Windows.Forms.TabPage
        Me.ThreeDTabControl = New System.Windows.Forms.TabControl
        Me.KeyLabel = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.SetTabPage.SuspendLayout()
        Me.OneDTableTabPage.SuspendLayout()
        Me.TwoDTableTabPage.SuspendLayout()
        Me.ThreeDTableTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(863, 480)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 6
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(782, 480)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 23)
        Me.butOK.TabIndex = 4
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.SetTabPage)
        Me.TabControl1.Controls.Add(Me.OneDTableTabPage)
        Me.TabControl1.Controls.Add(Me.TwoDTableTabPage)
        Me.TabControl1.Controls.Add(Me.ThreeDTableTabPage)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(950, 474)
        Me.TabControl1.TabIndex = 5
        '
        'SetTabPage
        '
        Me.SetTabPage.Controls.Add(Me.SetTabControl)
        Me.SetTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SetTabPage.Name = "SetTabPage"
        Me.SetTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SetTabPage.Size = New System.Drawing.Size(942, 448)
        Me.SetTabPage.TabIndex = 0
        Me.SetTabPage.Text = "Sets"
        Me.SetTabPage.UseVisualStyleBackColor = True
        '
        'SetTabControl
        '
        Me.SetTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetTabControl.Location = New System.Drawing.Point(3, 3)
        Me.SetTabControl.Name = "SetTabControl"
        Me.SetTabControl.SelectedIndex = 0
        Me.SetTabControl.Size = New System.Drawing.Size(936, 439)
        Me.SetTabControl.TabIndex = 0
        '
        'OneDTableTabPage
        '
        Me.OneDTableTabPage.Controls.Add(Me.OneDTabControl)
        Me.OneDTableTabPage.Location = New System.Drawing.Point(4, 22)
        Me.OneDTableTabPage.Name = "OneDTableTabPage"
        Me.OneDTableTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.OneDTableTabPage.Size = New System.Drawing.Size(942, 448)
        Me.OneDTableTabPage.TabIndex = 1
        Me.OneDTableTabPage.Text = "1DTables"
        Me.OneDTableTabPage.UseVisualStyleBackColor = True
        '
        'OneDTabControl
        '
        Me.OneDTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OneDTabControl.Location = New System.Drawing.Point(3, 3)
        Me.OneDTabControl.Name = "OneDTabControl"
        Me.OneDTabControl.SelectedIndex = 0
        Me.OneDTabControl.Size = New System.Drawing.Size(936, 442)
        Me.OneDTabControl.TabIndex = 0
        '
        'TwoDTableTabPage
        '
        Me.TwoDTableTabPage.Controls.Add(Me.TwoDTabControl)
        Me.TwoDTableTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TwoDTableTabPage.Name = "TwoDTableTabPage"
        Me.TwoDTableTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TwoDTableTabPage.Size = New System.Drawing.Size(942, 448)
        Me.TwoDTableTabPage.TabIndex = 2
        Me.TwoDTableTabPage.Text = "2D Tables"
        Me.TwoDTableTabPage.UseVisualStyleBackColor = True
        '
        'TwoDTabControl
        '
        Me.TwoDTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TwoDTabControl.Location = New System.Drawing.Point(3, 3)
        Me.TwoDTabControl.Name = "TwoDTabControl"
        Me.TwoDTabControl.SelectedIndex = 0
        Me.TwoDTabControl.Size = New System.Drawing.Size(936, 442)
        Me.TwoDTabControl.TabIndex = 0
        '
        'ThreeDTableTabPage
        '
        Me.ThreeDTableTabPage.Controls.Add(Me.ThreeDTabControl)
        Me.ThreeDTableTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ThreeDTableTabPage.Name = "ThreeDTableTabPage"
        Me.ThreeDTableTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ThreeDTableTabPage.Size = New System.Drawing.Size(942, 448)
        Me.ThreeDTableTabPage.TabIndex = 3
        Me.ThreeDTableTabPage.Text = "3D Tables"
        Me.ThreeDTableTabPage.UseVisualStyleBackColor = True
        '
        'ThreeDTabControl
        '
        Me.ThreeDTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ThreeDTabControl.Location = New System.Drawing.Point(3, 3)
        Me.ThreeDTabControl.Name = "ThreeDTabControl"
        Me.ThreeDTabControl.SelectedIndex = 0
        Me.ThreeDTabControl.Size = New System.Drawing.Size(936, 442)
        Me.ThreeDTabControl.TabIndex = 0
        '
        'KeyLabel
        '
        Me.KeyLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.KeyLabel.AutoSize = True
        Me.KeyLabel.Location = New System.Drawing.Point(12, 485)
        Me.KeyLabel.Name = "KeyLabel"
        Me.KeyLabel.Size = New System.Drawing.Size(231, 13)
        Me.KeyLabel.TabIndex = 7
        Me.KeyLabel.Text = "^ = Data Not Entered      * = Value Not Possible"
        '
        'EditINPNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(950, 515)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.KeyLabel)
        Me.Name = "EditINPNew"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "You May View or Edit Input Data on Tabs Below - Click OK to Finish"
        Me.TabControl1.ResumeLayout(False)
        Me.SetTabPage.ResumeLayout(False)
        Me.OneDTableTabPage.ResumeLayout(False)
        Me.TwoDTableTabPage.ResumeLayout(False)
        Me.ThreeDTableTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents SetTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SetTabControl As System.Windows.Forms.TabControl
    Friend WithEvents OneDTableTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OneDTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TwoDTableTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TwoDTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ThreeDTableTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ThreeDTabControl As System.Windows.Forms.TabControl
    Friend WithEvents KeyLabel As System.Windows.Forms.Label
End Class
