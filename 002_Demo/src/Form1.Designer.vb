Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(280, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Create Excel Workbook of Block Attribute Values"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(16, 41)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(280, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Create Excel Workbook of Block Values"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(16, 70)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(280, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Create HTML File"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(16, 99)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(280, 23)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "Create CSV (Text) File"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(16, 128)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(280, 23)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "Populate a ListView Control"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(16, 368)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(520, 152)
        Me.DataGrid1.TabIndex = 6
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(16, 157)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(280, 23)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "Populate a DataGrid Control"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(16, 216)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(480, 136)
        Me.ListView1.TabIndex = 8
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(327, 518)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(207, 21)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "Update Block Attribute Values"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(16, 184)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(280, 26)
        Me.Button8.TabIndex = 10
        Me.Button8.Text = "Find and Replace Block Attribute Values"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(307, 13)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(228, 21)
        Me.Button9.TabIndex = 11
        Me.Button9.Text = "Find and Replace Text Values"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(307, 40)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(228, 23)
        Me.Button10.TabIndex = 12
        Me.Button10.Text = "FindAndReplaceBlockAttributes()"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(308, 70)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(228, 23)
        Me.Button11.TabIndex = 13
        Me.Button11.Text = "FindAndReplaceText()"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(308, 100)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(226, 21)
        Me.Button12.TabIndex = 14
        Me.Button12.Text = "Set Layer State"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(306, 128)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(226, 21)
        Me.Button13.TabIndex = 15
        Me.Button13.Text = "Create DXF File"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(306, 160)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(226, 21)
        Me.Button14.TabIndex = 16
        Me.Button14.Text = "CreateBlockAttributeArray()"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(306, 187)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(226, 21)
        Me.Button15.TabIndex = 17
        Me.Button15.Text = "Delete Object"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button16.Location = New System.Drawing.Point(74, 526)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(102, 23)
        Me.Button16.TabIndex = 18
        Me.Button16.Text = "Buy Now"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 551)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DWG Data Miner .NET Demo - Visual Basic .NET"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
