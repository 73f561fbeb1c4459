<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        OperandALabel = New Label()
        OperandATextBox = New TextBox()
        OperandBTextBox = New TextBox()
        OperandBLabel = New Label()
        OperatorLabel = New Label()
        btnCalculate = New Button()
        tbResult = New TextBox()
        cbExamples = New ComboBox()
        Label4 = New Label()
        SplitContainer1 = New SplitContainer()
        WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        lbOpndsResult = New ListBox()
        Label5 = New Label()
        lbOrientation = New ListBox()
        btnTransformA = New Button()
        btnTransformB = New Button()
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        CType(SplitContainer1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        CType(WebView21, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' OperandALabel
        ' 
        OperandALabel.AutoSize = True
        OperandALabel.Location = New Point(2, 41)
        OperandALabel.Margin = New Padding(4, 0, 4, 0)
        OperandALabel.Name = "OperandALabel"
        OperandALabel.Size = New Size(88, 21)
        OperandALabel.TabIndex = 0
        OperandALabel.Text = "Operand A:"
        ' 
        ' OperandATextBox
        ' 
        OperandATextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        OperandATextBox.Location = New Point(94, 39)
        OperandATextBox.Margin = New Padding(4)
        OperandATextBox.Name = "OperandATextBox"
        OperandATextBox.Size = New Size(731, 29)
        OperandATextBox.TabIndex = 1
        ' 
        ' OperandBTextBox
        ' 
        OperandBTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        OperandBTextBox.Location = New Point(94, 144)
        OperandBTextBox.Margin = New Padding(4)
        OperandBTextBox.Name = "OperandBTextBox"
        OperandBTextBox.Size = New Size(731, 29)
        OperandBTextBox.TabIndex = 9
        ' 
        ' OperandBLabel
        ' 
        OperandBLabel.AutoSize = True
        OperandBLabel.Location = New Point(2, 146)
        OperandBLabel.Margin = New Padding(4, 0, 4, 0)
        OperandBLabel.Name = "OperandBLabel"
        OperandBLabel.Size = New Size(87, 21)
        OperandBLabel.TabIndex = 8
        OperandBLabel.Text = "Operand B:"
        ' 
        ' OperatorLabel
        ' 
        OperatorLabel.AutoSize = True
        OperatorLabel.Location = New Point(4, 97)
        OperatorLabel.Margin = New Padding(4, 0, 4, 0)
        OperatorLabel.Name = "OperatorLabel"
        OperatorLabel.Size = New Size(76, 21)
        OperatorLabel.TabIndex = 3
        OperatorLabel.Text = "Operator:"
        ' 
        ' btnCalculate
        ' 
        btnCalculate.Location = New Point(297, 88)
        btnCalculate.Name = "btnCalculate"
        btnCalculate.Size = New Size(166, 38)
        btnCalculate.TabIndex = 11
        btnCalculate.Text = "Calculate"
        btnCalculate.UseVisualStyleBackColor = True
        ' 
        ' tbResult
        ' 
        tbResult.Dock = DockStyle.Fill
        tbResult.Location = New Point(0, 0)
        tbResult.Multiline = True
        tbResult.Name = "tbResult"
        tbResult.ScrollBars = ScrollBars.Both
        tbResult.Size = New Size(408, 300)
        tbResult.TabIndex = 0
        tbResult.WordWrap = False
        ' 
        ' cbExamples
        ' 
        cbExamples.CausesValidation = False
        cbExamples.DropDownStyle = ComboBoxStyle.DropDownList
        cbExamples.FormattingEnabled = True
        cbExamples.Items.AddRange(New Object() {"1.234 + 4567", "1234/1000 + 4567/1000", "[1;2] + 4567", "[1;2,3,4] - [0;1,2]", "[1;2,3,4] * [0;1,2]", "[1;2,3,4] / [0;1,2]", "[1,(2)] + [1,(1,2)]", "e + 0", "pi + 0", "Phi + 0", "Euler's constant + 0"})
        cbExamples.Location = New Point(760, 1)
        cbExamples.Name = "cbExamples"
        cbExamples.Size = New Size(175, 29)
        cbExamples.TabIndex = 16
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(681, 4)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(78, 21)
        Label4.TabIndex = 15
        Label4.Text = "Examples:"
        ' 
        ' SplitContainer1
        ' 
        SplitContainer1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainer1.Location = New Point(2, 199)
        SplitContainer1.Name = "SplitContainer1"
        ' 
        ' SplitContainer1.Panel1
        ' 
        SplitContainer1.Panel1.Controls.Add(tbResult)
        ' 
        ' SplitContainer1.Panel2
        ' 
        SplitContainer1.Panel2.Controls.Add(WebView21)
        SplitContainer1.Size = New Size(934, 300)
        SplitContainer1.SplitterDistance = 408
        SplitContainer1.SplitterWidth = 10
        SplitContainer1.TabIndex = 10
        ' 
        ' WebView21
        ' 
        WebView21.AllowExternalDrop = True
        WebView21.CreationProperties = Nothing
        WebView21.DefaultBackgroundColor = Color.White
        WebView21.Dock = DockStyle.Fill
        WebView21.Location = New Point(0, 0)
        WebView21.Name = "WebView21"
        WebView21.Size = New Size(516, 300)
        WebView21.TabIndex = 0
        WebView21.ZoomFactor = 1R
        ' 
        ' lbOpndsResult
        ' 
        lbOpndsResult.FormattingEnabled = True
        lbOpndsResult.ItemHeight = 21
        lbOpndsResult.Items.AddRange(New Object() {"Operand A", "Operand B", "Result"})
        lbOpndsResult.Location = New Point(565, 72)
        lbOpndsResult.Name = "lbOpndsResult"
        lbOpndsResult.Size = New Size(120, 67)
        lbOpndsResult.TabIndex = 13
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(506, 97)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(52, 21)
        Label5.TabIndex = 12
        Label5.Text = "Show:"
        ' 
        ' lbOrientation
        ' 
        lbOrientation.FormattingEnabled = True
        lbOrientation.ItemHeight = 21
        lbOrientation.Items.AddRange(New Object() {"Vertical", "Horizontal"})
        lbOrientation.Location = New Point(692, 83)
        lbOrientation.Name = "lbOrientation"
        lbOrientation.Size = New Size(103, 46)
        lbOrientation.TabIndex = 14
        ' 
        ' btnTransformA
        ' 
        btnTransformA.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnTransformA.Location = New Point(833, 36)
        btnTransformA.Name = "btnTransformA"
        btnTransformA.Size = New Size(103, 32)
        btnTransformA.TabIndex = 2
        btnTransformA.Text = "Transform A"
        btnTransformA.UseVisualStyleBackColor = True
        ' 
        ' btnTransformB
        ' 
        btnTransformB.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnTransformB.Location = New Point(832, 141)
        btnTransformB.Name = "btnTransformB"
        btnTransformB.Size = New Size(103, 32)
        btnTransformB.TabIndex = 10
        btnTransformB.Text = "Transform B"
        btnTransformB.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.BackgroundImageLayout = ImageLayout.Stretch
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(96, 92)
        Button1.Margin = New Padding(0)
        Button1.Name = "Button1"
        Button1.Size = New Size(30, 30)
        Button1.TabIndex = 4
        Button1.Text = "Button1"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.BackgroundImageLayout = ImageLayout.Stretch
        Button2.Location = New Point(140, 92)
        Button2.Margin = New Padding(0)
        Button2.Name = "Button2"
        Button2.Size = New Size(30, 30)
        Button2.TabIndex = 5
        Button2.Text = "Button2"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Button3
        ' 
        Button3.BackgroundImageLayout = ImageLayout.Stretch
        Button3.Location = New Point(184, 92)
        Button3.Margin = New Padding(0)
        Button3.Name = "Button3"
        Button3.Size = New Size(30, 30)
        Button3.TabIndex = 6
        Button3.Text = "Button3"
        Button3.UseVisualStyleBackColor = True
        ' 
        ' Button4
        ' 
        Button4.BackgroundImageLayout = ImageLayout.Stretch
        Button4.Location = New Point(228, 92)
        Button4.Margin = New Padding(0)
        Button4.Name = "Button4"
        Button4.Size = New Size(30, 30)
        Button4.TabIndex = 7
        Button4.Text = "Button4"
        Button4.UseVisualStyleBackColor = True
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(9F, 21F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(948, 511)
        Controls.Add(Button4)
        Controls.Add(Button3)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Controls.Add(btnTransformB)
        Controls.Add(btnTransformA)
        Controls.Add(lbOrientation)
        Controls.Add(Label5)
        Controls.Add(lbOpndsResult)
        Controls.Add(SplitContainer1)
        Controls.Add(Label4)
        Controls.Add(cbExamples)
        Controls.Add(btnCalculate)
        Controls.Add(OperatorLabel)
        Controls.Add(OperandBTextBox)
        Controls.Add(OperandBLabel)
        Controls.Add(OperandATextBox)
        Controls.Add(OperandALabel)
        Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Margin = New Padding(4)
        MinimumSize = New Size(964, 550)
        Name = "Form1"
        Text = "Continued Fractions Calculator"
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel1.PerformLayout()
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        CType(WebView21, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents OperandALabel As Label
    Friend WithEvents OperandATextBox As TextBox
    Friend WithEvents OperandBTextBox As TextBox
    Friend WithEvents OperandBLabel As Label
    Friend WithEvents OperatorLabel As Label
    Friend WithEvents btnCalculate As Button
    Friend WithEvents tbResult As TextBox
    Friend WithEvents cbExamples As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents WebView21 As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents lbOpndsResult As ListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lbOrientation As ListBox
    Friend WithEvents btnTransformA As Button
    Friend WithEvents btnTransformB As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
End Class
