Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Command74 = New System.Windows.Forms.Button
        Me.Command68 = New System.Windows.Forms.Button
        Me.Command67 = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.Command75 = New System.Windows.Forms.Button
        Me.Command60 = New System.Windows.Forms.Button
        Me.Command59 = New System.Windows.Forms.Button
        Me.Command58 = New System.Windows.Forms.Button
        Me.Command57 = New System.Windows.Forms.Button
        Me.Command56 = New System.Windows.Forms.Button
        Me.Command55 = New System.Windows.Forms.Button
        Me.Command54 = New System.Windows.Forms.Button
        Me.Command53 = New System.Windows.Forms.Button
        Me.Command48 = New System.Windows.Forms.Button
        Me.Command50 = New System.Windows.Forms.Button
        Me.Command51 = New System.Windows.Forms.Button
        Me.Command24 = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Command52 = New System.Windows.Forms.Button
        Me.Command73 = New System.Windows.Forms.Button
        Me.Command72 = New System.Windows.Forms.Button
        Me.Command71 = New System.Windows.Forms.Button
        Me.Command70 = New System.Windows.Forms.Button
        Me.Command69 = New System.Windows.Forms.Button
        Me.Command64 = New System.Windows.Forms.Button
        Me.Command62 = New System.Windows.Forms.Button
        Me.Command32 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Command66 = New System.Windows.Forms.Button
        Me.Command65 = New System.Windows.Forms.Button
        Me.Command63 = New System.Windows.Forms.Button
        Me.Command61 = New System.Windows.Forms.Button
        Me.Command47 = New System.Windows.Forms.Button
        Me.Command46 = New System.Windows.Forms.Button
        Me.Command45 = New System.Windows.Forms.Button
        Me.Command44 = New System.Windows.Forms.Button
        Me.Command43 = New System.Windows.Forms.Button
        Me.Command42 = New System.Windows.Forms.Button
        Me.Command41 = New System.Windows.Forms.Button
        Me.Command40 = New System.Windows.Forms.Button
        Me.Command39 = New System.Windows.Forms.Button
        Me.Command38 = New System.Windows.Forms.Button
        Me.Command37 = New System.Windows.Forms.Button
        Me.Command36 = New System.Windows.Forms.Button
        Me.Command35 = New System.Windows.Forms.Button
        Me.Command34 = New System.Windows.Forms.Button
        Me.Command33 = New System.Windows.Forms.Button
        Me.Command31 = New System.Windows.Forms.Button
        Me.Command30 = New System.Windows.Forms.Button
        Me.Command29 = New System.Windows.Forms.Button
        Me.Command27 = New System.Windows.Forms.Button
        Me.Command26 = New System.Windows.Forms.Button
        Me.chkSecurity = New System.Windows.Forms.CheckBox
        Me.Command28 = New System.Windows.Forms.Button
        Me.Command25 = New System.Windows.Forms.Button
        Me.Command23 = New System.Windows.Forms.Button
        Me.Command22 = New System.Windows.Forms.Button
        Me.Command21 = New System.Windows.Forms.Button
        Me.Command20 = New System.Windows.Forms.Button
        Me.Command19 = New System.Windows.Forms.Button
        Me.Command18 = New System.Windows.Forms.Button
        Me.Command17 = New System.Windows.Forms.Button
        Me.Command16 = New System.Windows.Forms.Button
        Me.Command15 = New System.Windows.Forms.Button
        Me.Command14 = New System.Windows.Forms.Button
        Me.Command12 = New System.Windows.Forms.Button
        Me.Command11 = New System.Windows.Forms.Button
        Me.Command10 = New System.Windows.Forms.Button
        Me.Command9 = New System.Windows.Forms.Button
        Me.Command8 = New System.Windows.Forms.Button
        Me.Command7 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.Command5 = New System.Windows.Forms.Button
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command74
        '
        Me.Command74.BackColor = System.Drawing.SystemColors.Control
        Me.Command74.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command74.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command74.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command74.Location = New System.Drawing.Point(840, 216)
        Me.Command74.Name = "Command74"
        Me.Command74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command74.Size = New System.Drawing.Size(153, 25)
        Me.Command74.TabIndex = 37
        Me.Command74.Text = "Create form from template"
        Me.Command74.UseVisualStyleBackColor = False
        '
        'Command68
        '
        Me.Command68.BackColor = System.Drawing.SystemColors.Control
        Me.Command68.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command68.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command68.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command68.Location = New System.Drawing.Point(8, 96)
        Me.Command68.Name = "Command68"
        Me.Command68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command68.Size = New System.Drawing.Size(153, 16)
        Me.Command68.TabIndex = 2
        Me.Command68.Text = "FindAndCommentText"
        Me.Command68.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command68.UseVisualStyleBackColor = False
        '
        'Command67
        '
        Me.Command67.BackColor = System.Drawing.SystemColors.Control
        Me.Command67.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command67.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command67.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command67.Location = New System.Drawing.Point(8, 80)
        Me.Command67.Name = "Command67"
        Me.Command67.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command67.Size = New System.Drawing.Size(153, 16)
        Me.Command67.TabIndex = 1
        Me.Command67.Text = "FindAndOverwriteText"
        Me.Command67.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command67.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.Command75)
        Me.Frame4.Controls.Add(Me.Command60)
        Me.Frame4.Controls.Add(Me.Command59)
        Me.Frame4.Controls.Add(Me.Command58)
        Me.Frame4.Controls.Add(Me.Command57)
        Me.Frame4.Controls.Add(Me.Command56)
        Me.Frame4.Controls.Add(Me.Command55)
        Me.Frame4.Controls.Add(Me.Command54)
        Me.Frame4.Controls.Add(Me.Command53)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(832, 440)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(169, 241)
        Me.Frame4.TabIndex = 42
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Document Functions"
        '
        'Command75
        '
        Me.Command75.BackColor = System.Drawing.SystemColors.Control
        Me.Command75.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command75.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command75.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command75.Location = New System.Drawing.Point(8, 208)
        Me.Command75.Name = "Command75"
        Me.Command75.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command75.Size = New System.Drawing.Size(153, 25)
        Me.Command75.TabIndex = 8
        Me.Command75.Text = "AttachFile"
        Me.Command75.UseVisualStyleBackColor = False
        '
        'Command60
        '
        Me.Command60.BackColor = System.Drawing.SystemColors.Control
        Me.Command60.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command60.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command60.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command60.Location = New System.Drawing.Point(8, 184)
        Me.Command60.Name = "Command60"
        Me.Command60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command60.Size = New System.Drawing.Size(153, 25)
        Me.Command60.TabIndex = 7
        Me.Command60.Text = "Print a PDF file"
        Me.Command60.UseVisualStyleBackColor = False
        '
        'Command59
        '
        Me.Command59.BackColor = System.Drawing.SystemColors.Control
        Me.Command59.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command59.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command59.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command59.Location = New System.Drawing.Point(8, 160)
        Me.Command59.Name = "Command59"
        Me.Command59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command59.Size = New System.Drawing.Size(153, 25)
        Me.Command59.TabIndex = 6
        Me.Command59.Text = "Rotate pages"
        Me.Command59.UseVisualStyleBackColor = False
        '
        'Command58
        '
        Me.Command58.BackColor = System.Drawing.SystemColors.Control
        Me.Command58.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command58.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command58.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command58.Location = New System.Drawing.Point(8, 136)
        Me.Command58.Name = "Command58"
        Me.Command58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command58.Size = New System.Drawing.Size(153, 25)
        Me.Command58.TabIndex = 5
        Me.Command58.Text = "Save File As Type"
        Me.Command58.UseVisualStyleBackColor = False
        '
        'Command57
        '
        Me.Command57.BackColor = System.Drawing.SystemColors.Control
        Me.Command57.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command57.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command57.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command57.Location = New System.Drawing.Point(8, 112)
        Me.Command57.Name = "Command57"
        Me.Command57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command57.Size = New System.Drawing.Size(153, 25)
        Me.Command57.TabIndex = 4
        Me.Command57.Text = "Export form fields to XFDF"
        Me.Command57.UseVisualStyleBackColor = False
        '
        'Command56
        '
        Me.Command56.BackColor = System.Drawing.SystemColors.Control
        Me.Command56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command56.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command56.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command56.Location = New System.Drawing.Point(8, 88)
        Me.Command56.Name = "Command56"
        Me.Command56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command56.Size = New System.Drawing.Size(153, 25)
        Me.Command56.TabIndex = 3
        Me.Command56.Text = "Export form fields to FDF file"
        Me.Command56.UseVisualStyleBackColor = False
        '
        'Command55
        '
        Me.Command55.BackColor = System.Drawing.SystemColors.Control
        Me.Command55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command55.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command55.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command55.Location = New System.Drawing.Point(8, 64)
        Me.Command55.Name = "Command55"
        Me.Command55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command55.Size = New System.Drawing.Size(153, 25)
        Me.Command55.TabIndex = 2
        Me.Command55.Text = "Export form fields to text file"
        Me.Command55.UseVisualStyleBackColor = False
        '
        'Command54
        '
        Me.Command54.BackColor = System.Drawing.SystemColors.Control
        Me.Command54.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command54.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command54.Location = New System.Drawing.Point(8, 40)
        Me.Command54.Name = "Command54"
        Me.Command54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command54.Size = New System.Drawing.Size(153, 25)
        Me.Command54.TabIndex = 1
        Me.Command54.Text = "Add watermark from file"
        Me.Command54.UseVisualStyleBackColor = False
        '
        'Command53
        '
        Me.Command53.BackColor = System.Drawing.SystemColors.Control
        Me.Command53.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command53.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command53.Location = New System.Drawing.Point(8, 16)
        Me.Command53.Name = "Command53"
        Me.Command53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command53.Size = New System.Drawing.Size(153, 25)
        Me.Command53.TabIndex = 0
        Me.Command53.Text = "Add watermark from text"
        Me.Command53.UseVisualStyleBackColor = False
        '
        'Command48
        '
        Me.Command48.BackColor = System.Drawing.SystemColors.Control
        Me.Command48.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command48.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command48.Location = New System.Drawing.Point(8, 64)
        Me.Command48.Name = "Command48"
        Me.Command48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command48.Size = New System.Drawing.Size(153, 16)
        Me.Command48.TabIndex = 0
        Me.Command48.Text = "Remove annotations"
        Me.Command48.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command48.UseVisualStyleBackColor = False
        '
        'Command50
        '
        Me.Command50.BackColor = System.Drawing.SystemColors.Control
        Me.Command50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command50.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command50.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command50.Location = New System.Drawing.Point(840, 312)
        Me.Command50.Name = "Command50"
        Me.Command50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command50.Size = New System.Drawing.Size(153, 16)
        Me.Command50.TabIndex = 41
        Me.Command50.Text = "Create FreeText Annotation"
        Me.Command50.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command50.UseVisualStyleBackColor = False
        '
        'Command51
        '
        Me.Command51.BackColor = System.Drawing.SystemColors.Control
        Me.Command51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command51.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command51.Location = New System.Drawing.Point(840, 296)
        Me.Command51.Margin = New System.Windows.Forms.Padding(0)
        Me.Command51.Name = "Command51"
        Me.Command51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command51.Size = New System.Drawing.Size(153, 16)
        Me.Command51.TabIndex = 40
        Me.Command51.Text = "Create Text Annotation"
        Me.Command51.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command51.UseVisualStyleBackColor = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command24.Location = New System.Drawing.Point(840, 280)
        Me.Command24.Margin = New System.Windows.Forms.Padding(0)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(153, 16)
        Me.Command24.TabIndex = 39
        Me.Command24.Text = "Create comments in PDF file"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Button4)
        Me.Frame3.Controls.Add(Me.Button3)
        Me.Frame3.Controls.Add(Me.Button2)
        Me.Frame3.Controls.Add(Me.Command48)
        Me.Frame3.Controls.Add(Me.Command67)
        Me.Frame3.Controls.Add(Me.Command68)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(832, 264)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(169, 169)
        Me.Frame3.TabIndex = 38
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Annotation Functions"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Location = New System.Drawing.Point(8, 144)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(153, 16)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "FindAndStrikeoutText"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Location = New System.Drawing.Point(8, 128)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(153, 16)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "FindAndUnderlineText"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(8, 112)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(153, 16)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "FindAndHighlightText"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command52)
        Me.Frame2.Controls.Add(Me.Command73)
        Me.Frame2.Controls.Add(Me.Command72)
        Me.Frame2.Controls.Add(Me.Command71)
        Me.Frame2.Controls.Add(Me.Command70)
        Me.Frame2.Controls.Add(Me.Command69)
        Me.Frame2.Controls.Add(Me.Command64)
        Me.Frame2.Controls.Add(Me.Command62)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(832, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(168, 248)
        Me.Frame2.TabIndex = 36
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Field Functions"
        '
        'Command52
        '
        Me.Command52.BackColor = System.Drawing.SystemColors.Control
        Me.Command52.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command52.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command52.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command52.Location = New System.Drawing.Point(8, 16)
        Me.Command52.Name = "Command52"
        Me.Command52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command52.Size = New System.Drawing.Size(152, 25)
        Me.Command52.TabIndex = 0
        Me.Command52.Text = "Text Field Demo"
        Me.Command52.UseVisualStyleBackColor = False
        '
        'Command73
        '
        Me.Command73.BackColor = System.Drawing.SystemColors.Control
        Me.Command73.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command73.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command73.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command73.Location = New System.Drawing.Point(8, 64)
        Me.Command73.Name = "Command73"
        Me.Command73.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command73.Size = New System.Drawing.Size(153, 25)
        Me.Command73.TabIndex = 2
        Me.Command73.Text = "Combo Box Demo"
        Me.Command73.UseVisualStyleBackColor = False
        '
        'Command72
        '
        Me.Command72.BackColor = System.Drawing.SystemColors.Control
        Me.Command72.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command72.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command72.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command72.Location = New System.Drawing.Point(8, 88)
        Me.Command72.Name = "Command72"
        Me.Command72.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command72.Size = New System.Drawing.Size(153, 25)
        Me.Command72.TabIndex = 3
        Me.Command72.Text = "List Box Demo"
        Me.Command72.UseVisualStyleBackColor = False
        '
        'Command71
        '
        Me.Command71.BackColor = System.Drawing.SystemColors.Control
        Me.Command71.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command71.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command71.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command71.Location = New System.Drawing.Point(8, 136)
        Me.Command71.Name = "Command71"
        Me.Command71.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command71.Size = New System.Drawing.Size(153, 25)
        Me.Command71.TabIndex = 5
        Me.Command71.Text = "Radio Button Demo"
        Me.Command71.UseVisualStyleBackColor = False
        '
        'Command70
        '
        Me.Command70.BackColor = System.Drawing.SystemColors.Control
        Me.Command70.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command70.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command70.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command70.Location = New System.Drawing.Point(8, 160)
        Me.Command70.Name = "Command70"
        Me.Command70.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command70.Size = New System.Drawing.Size(153, 25)
        Me.Command70.TabIndex = 6
        Me.Command70.Text = "Signature Demo"
        Me.Command70.UseVisualStyleBackColor = False
        '
        'Command69
        '
        Me.Command69.BackColor = System.Drawing.SystemColors.Control
        Me.Command69.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command69.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command69.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command69.Location = New System.Drawing.Point(8, 184)
        Me.Command69.Name = "Command69"
        Me.Command69.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command69.Size = New System.Drawing.Size(153, 25)
        Me.Command69.TabIndex = 7
        Me.Command69.Text = "Fill form fields with data"
        Me.Command69.UseVisualStyleBackColor = False
        '
        'Command64
        '
        Me.Command64.BackColor = System.Drawing.SystemColors.Control
        Me.Command64.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command64.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command64.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command64.Location = New System.Drawing.Point(8, 40)
        Me.Command64.Name = "Command64"
        Me.Command64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command64.Size = New System.Drawing.Size(152, 25)
        Me.Command64.TabIndex = 1
        Me.Command64.Text = "Calculated Fields Demo"
        Me.Command64.UseVisualStyleBackColor = False
        '
        'Command62
        '
        Me.Command62.BackColor = System.Drawing.SystemColors.Control
        Me.Command62.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command62.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command62.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command62.Location = New System.Drawing.Point(8, 112)
        Me.Command62.Name = "Command62"
        Me.Command62.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command62.Size = New System.Drawing.Size(153, 25)
        Me.Command62.TabIndex = 4
        Me.Command62.Text = "Check Box Demo"
        Me.Command62.UseVisualStyleBackColor = False
        '
        'Command32
        '
        Me.Command32.BackColor = System.Drawing.SystemColors.Control
        Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command32.Location = New System.Drawing.Point(648, 64)
        Me.Command32.Name = "Command32"
        Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command32.Size = New System.Drawing.Size(168, 25)
        Me.Command32.TabIndex = 35
        Me.Command32.Text = "GetBookmarks"
        Me.Command32.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Command66)
        Me.Frame1.Controls.Add(Me.Command65)
        Me.Frame1.Controls.Add(Me.Command63)
        Me.Frame1.Controls.Add(Me.Command61)
        Me.Frame1.Controls.Add(Me.Command47)
        Me.Frame1.Controls.Add(Me.Command46)
        Me.Frame1.Controls.Add(Me.Command45)
        Me.Frame1.Controls.Add(Me.Command44)
        Me.Frame1.Controls.Add(Me.Command43)
        Me.Frame1.Controls.Add(Me.Command42)
        Me.Frame1.Controls.Add(Me.Command41)
        Me.Frame1.Controls.Add(Me.Command40)
        Me.Frame1.Controls.Add(Me.Command39)
        Me.Frame1.Controls.Add(Me.Command38)
        Me.Frame1.Controls.Add(Me.Command37)
        Me.Frame1.Controls.Add(Me.Command36)
        Me.Frame1.Controls.Add(Me.Command35)
        Me.Frame1.Controls.Add(Me.Command34)
        Me.Frame1.Controls.Add(Me.Command33)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(640, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(184, 664)
        Me.Frame1.TabIndex = 34
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Bookmark Functions"
        '
        'Command66
        '
        Me.Command66.BackColor = System.Drawing.SystemColors.Control
        Me.Command66.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command66.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command66.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command66.Location = New System.Drawing.Point(8, 600)
        Me.Command66.Name = "Command66"
        Me.Command66.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command66.Size = New System.Drawing.Size(168, 25)
        Me.Command66.TabIndex = 17
        Me.Command66.Text = "CreateBookmarksFromOutline"
        Me.Command66.UseVisualStyleBackColor = False
        '
        'Command65
        '
        Me.Command65.BackColor = System.Drawing.SystemColors.Control
        Me.Command65.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command65.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command65.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command65.Location = New System.Drawing.Point(8, 248)
        Me.Command65.Name = "Command65"
        Me.Command65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command65.Size = New System.Drawing.Size(168, 25)
        Me.Command65.TabIndex = 6
        Me.Command65.Text = "Create bookmarks from ADO"
        Me.Command65.UseVisualStyleBackColor = False
        '
        'Command63
        '
        Me.Command63.BackColor = System.Drawing.SystemColors.Control
        Me.Command63.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command63.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command63.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command63.Location = New System.Drawing.Point(8, 216)
        Me.Command63.Name = "Command63"
        Me.Command63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command63.Size = New System.Drawing.Size(168, 25)
        Me.Command63.TabIndex = 5
        Me.Command63.Text = "Create bookmarks from text file"
        Me.Command63.UseVisualStyleBackColor = False
        '
        'Command61
        '
        Me.Command61.BackColor = System.Drawing.SystemColors.Control
        Me.Command61.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command61.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command61.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command61.Location = New System.Drawing.Point(8, 184)
        Me.Command61.Name = "Command61"
        Me.Command61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command61.Size = New System.Drawing.Size(168, 25)
        Me.Command61.TabIndex = 4
        Me.Command61.Text = "Create bookmarks from Excel"
        Me.Command61.UseVisualStyleBackColor = False
        '
        'Command47
        '
        Me.Command47.BackColor = System.Drawing.SystemColors.Control
        Me.Command47.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command47.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command47.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command47.Location = New System.Drawing.Point(8, 568)
        Me.Command47.Name = "Command47"
        Me.Command47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command47.Size = New System.Drawing.Size(168, 25)
        Me.Command47.TabIndex = 16
        Me.Command47.Text = "CreateBookmarksFromPages"
        Me.Command47.UseVisualStyleBackColor = False
        '
        'Command46
        '
        Me.Command46.BackColor = System.Drawing.SystemColors.Control
        Me.Command46.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command46.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command46.Location = New System.Drawing.Point(8, 536)
        Me.Command46.Name = "Command46"
        Me.Command46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command46.Size = New System.Drawing.Size(168, 25)
        Me.Command46.TabIndex = 15
        Me.Command46.Text = "Bookmarks To PDF file"
        Me.Command46.UseVisualStyleBackColor = False
        '
        'Command45
        '
        Me.Command45.BackColor = System.Drawing.SystemColors.Control
        Me.Command45.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command45.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command45.Location = New System.Drawing.Point(8, 504)
        Me.Command45.Name = "Command45"
        Me.Command45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command45.Size = New System.Drawing.Size(168, 25)
        Me.Command45.TabIndex = 14
        Me.Command45.Text = "BookmarksToArray"
        Me.Command45.UseVisualStyleBackColor = False
        '
        'Command44
        '
        Me.Command44.BackColor = System.Drawing.SystemColors.Control
        Me.Command44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command44.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command44.Location = New System.Drawing.Point(8, 152)
        Me.Command44.Name = "Command44"
        Me.Command44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command44.Size = New System.Drawing.Size(168, 25)
        Me.Command44.TabIndex = 3
        Me.Command44.Text = "CreateBookmarksFromArray3"
        Me.Command44.UseVisualStyleBackColor = False
        '
        'Command43
        '
        Me.Command43.BackColor = System.Drawing.SystemColors.Control
        Me.Command43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command43.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command43.Location = New System.Drawing.Point(8, 632)
        Me.Command43.Name = "Command43"
        Me.Command43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command43.Size = New System.Drawing.Size(168, 25)
        Me.Command43.TabIndex = 18
        Me.Command43.Text = "CloseAcrobat"
        Me.Command43.UseVisualStyleBackColor = False
        '
        'Command42
        '
        Me.Command42.BackColor = System.Drawing.SystemColors.Control
        Me.Command42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command42.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command42.Location = New System.Drawing.Point(8, 24)
        Me.Command42.Name = "Command42"
        Me.Command42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command42.Size = New System.Drawing.Size(168, 25)
        Me.Command42.TabIndex = 0
        Me.Command42.Text = "Document Properties"
        Me.Command42.UseVisualStyleBackColor = False
        '
        'Command41
        '
        Me.Command41.BackColor = System.Drawing.SystemColors.Control
        Me.Command41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command41.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command41.Location = New System.Drawing.Point(8, 472)
        Me.Command41.Name = "Command41"
        Me.Command41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command41.Size = New System.Drawing.Size(168, 25)
        Me.Command41.TabIndex = 13
        Me.Command41.Text = "CreateChildBookmark"
        Me.Command41.UseVisualStyleBackColor = False
        '
        'Command40
        '
        Me.Command40.BackColor = System.Drawing.SystemColors.Control
        Me.Command40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command40.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command40.Location = New System.Drawing.Point(8, 440)
        Me.Command40.Name = "Command40"
        Me.Command40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command40.Size = New System.Drawing.Size(168, 25)
        Me.Command40.TabIndex = 12
        Me.Command40.Text = "RemoveBookmark"
        Me.Command40.UseVisualStyleBackColor = False
        '
        'Command39
        '
        Me.Command39.BackColor = System.Drawing.SystemColors.Control
        Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command39.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command39.Location = New System.Drawing.Point(8, 408)
        Me.Command39.Name = "Command39"
        Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command39.Size = New System.Drawing.Size(168, 25)
        Me.Command39.TabIndex = 11
        Me.Command39.Text = "BookmarkExists"
        Me.Command39.UseVisualStyleBackColor = False
        '
        'Command38
        '
        Me.Command38.BackColor = System.Drawing.SystemColors.Control
        Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command38.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command38.Location = New System.Drawing.Point(8, 376)
        Me.Command38.Name = "Command38"
        Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command38.Size = New System.Drawing.Size(168, 25)
        Me.Command38.TabIndex = 10
        Me.Command38.Text = "SetBookmarkAction"
        Me.Command38.UseVisualStyleBackColor = False
        '
        'Command37
        '
        Me.Command37.BackColor = System.Drawing.SystemColors.Control
        Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command37.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command37.Location = New System.Drawing.Point(8, 344)
        Me.Command37.Name = "Command37"
        Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command37.Size = New System.Drawing.Size(168, 25)
        Me.Command37.TabIndex = 9
        Me.Command37.Text = "SetBookmarkName"
        Me.Command37.UseVisualStyleBackColor = False
        '
        'Command36
        '
        Me.Command36.BackColor = System.Drawing.SystemColors.Control
        Me.Command36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command36.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command36.Location = New System.Drawing.Point(8, 312)
        Me.Command36.Name = "Command36"
        Me.Command36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command36.Size = New System.Drawing.Size(168, 25)
        Me.Command36.TabIndex = 8
        Me.Command36.Text = "SetBookmarkStyle"
        Me.Command36.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Location = New System.Drawing.Point(8, 280)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(168, 25)
        Me.Command35.TabIndex = 7
        Me.Command35.Text = "SetBookmarkColor"
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Command34
        '
        Me.Command34.BackColor = System.Drawing.SystemColors.Control
        Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command34.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command34.Location = New System.Drawing.Point(8, 120)
        Me.Command34.Name = "Command34"
        Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command34.Size = New System.Drawing.Size(168, 25)
        Me.Command34.TabIndex = 2
        Me.Command34.Text = "CreateBookmarksFromArray2"
        Me.Command34.UseVisualStyleBackColor = False
        '
        'Command33
        '
        Me.Command33.BackColor = System.Drawing.SystemColors.Control
        Me.Command33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command33.Location = New System.Drawing.Point(8, 88)
        Me.Command33.Name = "Command33"
        Me.Command33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command33.Size = New System.Drawing.Size(168, 25)
        Me.Command33.TabIndex = 1
        Me.Command33.Text = "CreateBookmarksFromArray"
        Me.Command33.UseVisualStyleBackColor = False
        '
        'Command31
        '
        Me.Command31.BackColor = System.Drawing.SystemColors.Control
        Me.Command31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command31.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command31.Location = New System.Drawing.Point(32, 608)
        Me.Command31.Name = "Command31"
        Me.Command31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command31.Size = New System.Drawing.Size(289, 33)
        Me.Command31.TabIndex = 16
        Me.Command31.Text = "Add a page header/footer to a PDF file"
        Me.Command31.UseVisualStyleBackColor = False
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Location = New System.Drawing.Point(336, 568)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(289, 33)
        Me.Command30.TabIndex = 32
        Me.Command30.Text = "Reduce the size of a PDF file"
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Command29
        '
        Me.Command29.BackColor = System.Drawing.SystemColors.Control
        Me.Command29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command29.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command29.Location = New System.Drawing.Point(32, 648)
        Me.Command29.Name = "Command29"
        Me.Command29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command29.Size = New System.Drawing.Size(592, 33)
        Me.Command29.TabIndex = 17
        Me.Command29.Text = "Go to www.vendor.example to download other fine products"
        Me.Command29.UseVisualStyleBackColor = False
        '
        'Command27
        '
        Me.Command27.BackColor = System.Drawing.SystemColors.Control
        Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command27.Location = New System.Drawing.Point(336, 528)
        Me.Command27.Name = "Command27"
        Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command27.Size = New System.Drawing.Size(289, 33)
        Me.Command27.TabIndex = 31
        Me.Command27.Text = "Create a PDF file from an AutoCAD drawing"
        Me.Command27.UseVisualStyleBackColor = False
        '
        'Command26
        '
        Me.Command26.BackColor = System.Drawing.SystemColors.Control
        Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command26.Location = New System.Drawing.Point(336, 488)
        Me.Command26.Name = "Command26"
        Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command26.Size = New System.Drawing.Size(289, 33)
        Me.Command26.TabIndex = 30
        Me.Command26.Text = "Create a PDF file from a Crystal Report"
        Me.Command26.UseVisualStyleBackColor = False
        '
        'chkSecurity
        '
        Me.chkSecurity.BackColor = System.Drawing.SystemColors.Control
        Me.chkSecurity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSecurity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSecurity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSecurity.Location = New System.Drawing.Point(32, 8)
        Me.chkSecurity.Name = "chkSecurity"
        Me.chkSecurity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSecurity.Size = New System.Drawing.Size(264, 17)
        Me.chkSecurity.TabIndex = 0
        Me.chkSecurity.Text = "Apply Security Settings (from Adobe PDF Printer)"
        Me.chkSecurity.UseVisualStyleBackColor = False
        '
        'Command28
        '
        Me.Command28.BackColor = System.Drawing.SystemColors.Control
        Me.Command28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command28.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command28.Location = New System.Drawing.Point(336, 448)
        Me.Command28.Name = "Command28"
        Me.Command28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command28.Size = New System.Drawing.Size(289, 33)
        Me.Command28.TabIndex = 29
        Me.Command28.Text = "CreatePDFfromWebPage function for creating PDFs from web pages"
        Me.Command28.UseVisualStyleBackColor = False
        '
        'Command25
        '
        Me.Command25.BackColor = System.Drawing.SystemColors.Control
        Me.Command25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command25.Location = New System.Drawing.Point(336, 408)
        Me.Command25.Name = "Command25"
        Me.Command25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command25.Size = New System.Drawing.Size(289, 33)
        Me.Command25.TabIndex = 28
        Me.Command25.Text = "The  CreatePDF function for creating PDFs from almost any file type"
        Me.Command25.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Location = New System.Drawing.Point(32, 528)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(289, 33)
        Me.Command23.TabIndex = 14
        Me.Command23.Text = "Create a PDF file from an Access report"
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Command22
        '
        Me.Command22.BackColor = System.Drawing.SystemColors.Control
        Me.Command22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command22.Location = New System.Drawing.Point(336, 368)
        Me.Command22.Name = "Command22"
        Me.Command22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command22.Size = New System.Drawing.Size(289, 33)
        Me.Command22.TabIndex = 27
        Me.Command22.Text = "Save PDF file as different file type"
        Me.Command22.UseVisualStyleBackColor = False
        '
        'Command21
        '
        Me.Command21.BackColor = System.Drawing.SystemColors.Control
        Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command21.Location = New System.Drawing.Point(336, 288)
        Me.Command21.Name = "Command21"
        Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command21.Size = New System.Drawing.Size(288, 33)
        Me.Command21.TabIndex = 25
        Me.Command21.Text = "Print a PDF file"
        Me.Command21.UseVisualStyleBackColor = False
        '
        'Command20
        '
        Me.Command20.BackColor = System.Drawing.SystemColors.Control
        Me.Command20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command20.Location = New System.Drawing.Point(336, 208)
        Me.Command20.Name = "Command20"
        Me.Command20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command20.Size = New System.Drawing.Size(289, 33)
        Me.Command20.TabIndex = 23
        Me.Command20.Text = "Create a single PDF file from multiple PDF files - demo4"
        Me.Command20.UseVisualStyleBackColor = False
        '
        'Command19
        '
        Me.Command19.BackColor = System.Drawing.SystemColors.Control
        Me.Command19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command19.Location = New System.Drawing.Point(336, 168)
        Me.Command19.Name = "Command19"
        Me.Command19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command19.Size = New System.Drawing.Size(289, 33)
        Me.Command19.TabIndex = 22
        Me.Command19.Text = "Create a single PDF file from multiple PDF files - demo3"
        Me.Command19.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Location = New System.Drawing.Point(336, 128)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(289, 33)
        Me.Command18.TabIndex = 21
        Me.Command18.Text = "Create a single PDF file from multiple PDF files - demo2"
        Me.Command18.UseVisualStyleBackColor = False
        '
        'Command17
        '
        Me.Command17.BackColor = System.Drawing.SystemColors.Control
        Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command17.Location = New System.Drawing.Point(336, 88)
        Me.Command17.Name = "Command17"
        Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command17.Size = New System.Drawing.Size(289, 33)
        Me.Command17.TabIndex = 20
        Me.Command17.Text = "Create a single PDF file from multiple PDF files - demo1"
        Me.Command17.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Location = New System.Drawing.Point(32, 248)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(289, 33)
        Me.Command16.TabIndex = 7
        Me.Command16.Text = "Create a PDF file from an image file"
        Me.Command16.UseVisualStyleBackColor = False
        '
        'Command15
        '
        Me.Command15.BackColor = System.Drawing.SystemColors.Control
        Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command15.Location = New System.Drawing.Point(336, 248)
        Me.Command15.Name = "Command15"
        Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command15.Size = New System.Drawing.Size(289, 33)
        Me.Command15.TabIndex = 24
        Me.Command15.Text = "Create a PDF file from a Visio document"
        Me.Command15.UseVisualStyleBackColor = False
        '
        'Command14
        '
        Me.Command14.BackColor = System.Drawing.SystemColors.Control
        Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command14.Location = New System.Drawing.Point(336, 48)
        Me.Command14.Name = "Command14"
        Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command14.Size = New System.Drawing.Size(289, 33)
        Me.Command14.TabIndex = 19
        Me.Command14.Text = "Create a PDF file from multiple Excel PostScript (PS) files"
        Me.Command14.UseVisualStyleBackColor = False
        '
        'Command12
        '
        Me.Command12.BackColor = System.Drawing.SystemColors.Control
        Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command12.Location = New System.Drawing.Point(32, 568)
        Me.Command12.Name = "Command12"
        Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command12.Size = New System.Drawing.Size(289, 33)
        Me.Command12.TabIndex = 15
        Me.Command12.Text = "Create a single PDF file from multiple Excel worksheets"
        Me.Command12.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Location = New System.Drawing.Point(32, 408)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(289, 33)
        Me.Command11.TabIndex = 11
        Me.Command11.Text = "Create a PDF file from a Publisher file"
        Me.Command11.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Location = New System.Drawing.Point(32, 208)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(289, 33)
        Me.Command10.TabIndex = 6
        Me.Command10.Text = "Create a PDF file from a PowerPoint file"
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Location = New System.Drawing.Point(32, 368)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(289, 33)
        Me.Command9.TabIndex = 10
        Me.Command9.Text = "Create a PostScript (PS) file from a text file"
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Location = New System.Drawing.Point(32, 168)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(289, 33)
        Me.Command8.TabIndex = 5
        Me.Command8.Text = "Create a PDF file from a text file"
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Location = New System.Drawing.Point(32, 488)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(289, 33)
        Me.Command7.TabIndex = 13
        Me.Command7.Text = "Create a single PDF file from multiple PostScript (PS) files"
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(32, 448)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(289, 33)
        Me.Command6.TabIndex = 12
        Me.Command6.Text = "Create a PDF file from a PostScript (PS) file"
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(32, 328)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(289, 33)
        Me.Command5.TabIndex = 9
        Me.Command5.Text = "Create a PostScript (PS) file from a Word document"
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(32, 288)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(289, 33)
        Me.Command4.TabIndex = 8
        Me.Command4.Text = "Create a PostScript (PS) file from an Excel Worksheet"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(336, 608)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(289, 33)
        Me.Command3.TabIndex = 33
        Me.Command3.Text = "Order PDF Maker Class .NET now!"
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(32, 128)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(289, 33)
        Me.Command2.TabIndex = 4
        Me.Command2.Text = "Create a PDF file from a Word document"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(32, 88)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(289, 33)
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "Create a PDF file from an Excel worksheet"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(288, 25)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Creating PDF files using the NewDocument Object"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(336, 328)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(288, 32)
        Me.Button5.TabIndex = 26
        Me.Button5.Text = "Create thumbnail image of PDF"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(336, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(288, 32)
        Me.Button6.TabIndex = 18
        Me.Button6.Text = "Open a PDF file from a File Stream"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(32, 55)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(288, 25)
        Me.Button7.TabIndex = 2
        Me.Button7.Text = "Create PDF form letters from database"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1005, 687)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Command74)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Command50)
        Me.Controls.Add(Me.Command51)
        Me.Controls.Add(Me.Command24)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command32)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command31)
        Me.Controls.Add(Me.Command30)
        Me.Controls.Add(Me.Command29)
        Me.Controls.Add(Me.Command27)
        Me.Controls.Add(Me.Command26)
        Me.Controls.Add(Me.chkSecurity)
        Me.Controls.Add(Me.Command28)
        Me.Controls.Add(Me.Command25)
        Me.Controls.Add(Me.Command23)
        Me.Controls.Add(Me.Command22)
        Me.Controls.Add(Me.Command21)
        Me.Controls.Add(Me.Command20)
        Me.Controls.Add(Me.Command19)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.Command17)
        Me.Controls.Add(Me.Command16)
        Me.Controls.Add(Me.Command15)
        Me.Controls.Add(Me.Command14)
        Me.Controls.Add(Me.Command12)
        Me.Controls.Add(Me.Command11)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
