<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Transform2_SCF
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.InputATextBox = New System.Windows.Forms.TextBox()
        Me.InputBTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbOperand = New System.Windows.Forms.TextBox()
        Me.lblOperand = New System.Windows.Forms.Label()
        Me.WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tbDblGCF = New System.Windows.Forms.TextBox()
        Me.tbDblSCF = New System.Windows.Forms.TextBox()
        Me.WebView22 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.btnTransform = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkSCF = New System.Windows.Forms.CheckBox()
        Me.btnFormula = New System.Windows.Forms.Button()
        Me.cbExamples = New System.Windows.Forms.ComboBox()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.WebView22, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 25)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "a:"
        '
        'InputATextBox
        '
        Me.InputATextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputATextBox.Location = New System.Drawing.Point(55, 17)
        Me.InputATextBox.Name = "InputATextBox"
        Me.InputATextBox.Size = New System.Drawing.Size(716, 33)
        Me.InputATextBox.TabIndex = 1
        '
        'InputBTextBox
        '
        Me.InputBTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputBTextBox.Location = New System.Drawing.Point(55, 61)
        Me.InputBTextBox.Name = "InputBTextBox"
        Me.InputBTextBox.Size = New System.Drawing.Size(716, 33)
        Me.InputBTextBox.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "b:"
        '
        'tbOperand
        '
        Me.tbOperand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbOperand.Location = New System.Drawing.Point(55, 154)
        Me.tbOperand.Name = "tbOperand"
        Me.tbOperand.ReadOnly = True
        Me.tbOperand.Size = New System.Drawing.Size(715, 33)
        Me.tbOperand.TabIndex = 10
        '
        'lblOperand
        '
        Me.lblOperand.AutoSize = True
        Me.lblOperand.Location = New System.Drawing.Point(5, 157)
        Me.lblOperand.Name = "lblOperand"
        Me.lblOperand.Size = New System.Drawing.Size(25, 25)
        Me.lblOperand.TabIndex = 9
        Me.lblOperand.Text = "x:"
        '
        'WebView21
        '
        Me.WebView21.AllowExternalDrop = True
        Me.WebView21.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebView21.CreationProperties = Nothing
        Me.WebView21.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView21.Location = New System.Drawing.Point(3, 3)
        Me.WebView21.Name = "WebView21"
        Me.WebView21.Size = New System.Drawing.Size(404, 283)
        Me.WebView21.TabIndex = 0
        Me.WebView21.ZoomFactor = 1.0R
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(22, 193)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.WebView21)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tbDblGCF)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbDblSCF)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebView22)
        Me.SplitContainer1.Size = New System.Drawing.Size(749, 325)
        Me.SplitContainer1.SplitterDistance = 410
        Me.SplitContainer1.TabIndex = 8
        '
        'tbDblGCF
        '
        Me.tbDblGCF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDblGCF.Location = New System.Drawing.Point(3, 292)
        Me.tbDblGCF.Name = "tbDblGCF"
        Me.tbDblGCF.ReadOnly = True
        Me.tbDblGCF.Size = New System.Drawing.Size(404, 33)
        Me.tbDblGCF.TabIndex = 1
        '
        'tbDblSCF
        '
        Me.tbDblSCF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDblSCF.Location = New System.Drawing.Point(3, 292)
        Me.tbDblSCF.Name = "tbDblSCF"
        Me.tbDblSCF.ReadOnly = True
        Me.tbDblSCF.Size = New System.Drawing.Size(329, 33)
        Me.tbDblSCF.TabIndex = 1
        '
        'WebView22
        '
        Me.WebView22.AllowExternalDrop = True
        Me.WebView22.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebView22.CreationProperties = Nothing
        Me.WebView22.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView22.Location = New System.Drawing.Point(3, 3)
        Me.WebView22.Name = "WebView22"
        Me.WebView22.Size = New System.Drawing.Size(329, 283)
        Me.WebView22.TabIndex = 0
        Me.WebView22.ZoomFactor = 1.0R
        '
        'btnTransform
        '
        Me.btnTransform.Location = New System.Drawing.Point(25, 109)
        Me.btnTransform.Name = "btnTransform"
        Me.btnTransform.Size = New System.Drawing.Size(134, 34)
        Me.btnTransform.TabIndex = 4
        Me.btnTransform.Text = "Transform"
        Me.btnTransform.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(360, 110)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(134, 33)
        Me.btnAccept.TabIndex = 7
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(500, 110)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(135, 33)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkSCF
        '
        Me.chkSCF.AutoSize = True
        Me.chkSCF.Checked = True
        Me.chkSCF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSCF.Location = New System.Drawing.Point(165, 113)
        Me.chkSCF.Name = "chkSCF"
        Me.chkSCF.Size = New System.Drawing.Size(62, 29)
        Me.chkSCF.TabIndex = 5
        Me.chkSCF.Text = "SCF"
        Me.chkSCF.UseVisualStyleBackColor = True
        '
        'btnFormula
        '
        Me.btnFormula.Location = New System.Drawing.Point(220, 109)
        Me.btnFormula.Name = "btnFormula"
        Me.btnFormula.Size = New System.Drawing.Size(134, 33)
        Me.btnFormula.TabIndex = 6
        Me.btnFormula.Text = "Fomula"
        Me.btnFormula.UseVisualStyleBackColor = True
        '
        'cbExamples
        '
        Me.cbExamples.FormattingEnabled = True
        Me.cbExamples.Items.AddRange(New Object() {"Examples"})
        Me.cbExamples.Location = New System.Drawing.Point(641, 110)
        Me.cbExamples.Name = "cbExamples"
        Me.cbExamples.Size = New System.Drawing.Size(127, 33)
        Me.cbExamples.TabIndex = 11
        '
        'Transform2_SCF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(797, 528)
        Me.Controls.Add(Me.cbExamples)
        Me.Controls.Add(Me.btnFormula)
        Me.Controls.Add(Me.chkSCF)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnTransform)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.tbOperand)
        Me.Controls.Add(Me.lblOperand)
        Me.Controls.Add(Me.InputBTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.InputATextBox)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "Transform2_SCF"
        Me.Text = "Transform from GCF to SCF"
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.WebView22, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents InputATextBox As TextBox
    Friend WithEvents InputBTextBox As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tbOperand As TextBox
    Friend WithEvents lblOperand As Label
    Friend WithEvents WebView21 As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents WebView22 As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents btnTransform As Button
    Friend WithEvents btnAccept As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents tbDblGCF As TextBox
    Friend WithEvents tbDblSCF As TextBox
    Friend WithEvents chkSCF As CheckBox
    Friend WithEvents btnFormula As Button
    Friend WithEvents cbExamples As ComboBox
End Class
