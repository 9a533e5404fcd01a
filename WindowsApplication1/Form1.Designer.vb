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
        Me.GGraph1 = New GChartLib.GGraph
        Me.btnSet = New System.Windows.Forms.Button
        Me.tbMax = New System.Windows.Forms.TextBox
        Me.tbMin = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.tbNewValue = New System.Windows.Forms.TextBox
        Me.btnStyle = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'GGraph1
        '
        Me.GGraph1.BackColor = System.Drawing.Color.White
        Me.GGraph1.BorderColor = System.Drawing.Color.Gray
        Me.GGraph1.GraphFillColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.GGraph1.GraphLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.GGraph1.GraphStyle = GChartLib.GGraph.GraphStyles.Bar
        Me.GGraph1.HorizontalLineColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.GGraph1.HoverBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.GGraph1.HoverFillColor = System.Drawing.Color.White
        Me.GGraph1.HoverLabelBorderColor = System.Drawing.Color.DarkGray
        Me.GGraph1.HoverLabelFillColor = System.Drawing.Color.White
        Me.GGraph1.HoverLabelForeColor = System.Drawing.Color.Gray
        Me.GGraph1.HoverLabelShadowColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GGraph1.HoverLineColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.GGraph1.Location = New System.Drawing.Point(56, 35)
        Me.GGraph1.Name = "GGraph1"
        Me.GGraph1.OverrideMaxValue = 100.0!
        Me.GGraph1.OverrideMinValue = 0.0!
        Me.GGraph1.SingleLineGraphColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.GGraph1.Size = New System.Drawing.Size(354, 195)
        Me.GGraph1.TabIndex = 0
        Me.GGraph1.Values = New Single(-1) {}
        Me.GGraph1.VerticalLineColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(254, 260)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(49, 23)
        Me.btnSet.TabIndex = 1
        Me.btnSet.Text = "&Set"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'tbMax
        '
        Me.tbMax.Location = New System.Drawing.Point(56, 236)
        Me.tbMax.Name = "tbMax"
        Me.tbMax.Size = New System.Drawing.Size(192, 20)
        Me.tbMax.TabIndex = 2
        '
        'tbMin
        '
        Me.tbMin.Location = New System.Drawing.Point(56, 262)
        Me.tbMin.Name = "tbMin"
        Me.tbMin.Size = New System.Drawing.Size(192, 20)
        Me.tbMin.TabIndex = 3
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(335, 260)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "&Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'tbNewValue
        '
        Me.tbNewValue.Location = New System.Drawing.Point(254, 236)
        Me.tbNewValue.Name = "tbNewValue"
        Me.tbNewValue.Size = New System.Drawing.Size(156, 20)
        Me.tbNewValue.TabIndex = 5
        '
        'btnStyle
        '
        Me.btnStyle.Location = New System.Drawing.Point(309, 260)
        Me.btnStyle.Name = "btnStyle"
        Me.btnStyle.Size = New System.Drawing.Size(20, 23)
        Me.btnStyle.TabIndex = 6
        Me.btnStyle.Text = "&!"
        Me.btnStyle.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 321)
        Me.Controls.Add(Me.btnStyle)
        Me.Controls.Add(Me.tbNewValue)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.tbMin)
        Me.Controls.Add(Me.tbMax)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.GGraph1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form1"
        Me.Text = "GGraph Test Application"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GGraph1 As GChartLib.GGraph
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents tbMax As System.Windows.Forms.TextBox
    Friend WithEvents tbMin As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents tbNewValue As System.Windows.Forms.TextBox
    Friend WithEvents btnStyle As System.Windows.Forms.Button

End Class
