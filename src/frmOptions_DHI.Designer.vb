<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions_DHI
    Inherits ctrlVirtualCtrl_Candela.frmVirtualOptions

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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbSymmetry = New System.Windows.Forms.ComboBox
        Me.ckProjectedLux = New System.Windows.Forms.CheckBox
        Me.tbHeight = New ctrlVirtualCtrl_Candela.TextBox_PostiveInteger
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbWidth = New ctrlVirtualCtrl_Candela.TextBox_PostiveInteger
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbTargetRatio = New ctrlVirtualCtrl_Candela.TextBox_InRangeNotEqual
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.btnModify = New System.Windows.Forms.Button
        Me.lvTargetLux = New System.Windows.Forms.ListView
        Me.tbLuxValue = New ctrlVirtualCtrl_Candela.TextBox_Postive
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Symmetry :"
        '
        'cbSymmetry
        '
        Me.cbSymmetry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSymmetry.FormattingEnabled = True
        Me.cbSymmetry.Location = New System.Drawing.Point(121, 64)
        Me.cbSymmetry.Name = "cbSymmetry"
        Me.cbSymmetry.Size = New System.Drawing.Size(143, 21)
        Me.cbSymmetry.TabIndex = 37
        '
        'ckProjectedLux
        '
        Me.ckProjectedLux.AutoSize = True
        Me.ckProjectedLux.Location = New System.Drawing.Point(15, 33)
        Me.ckProjectedLux.Name = "ckProjectedLux"
        Me.ckProjectedLux.Size = New System.Drawing.Size(137, 17)
        Me.ckProjectedLux.TabIndex = 38
        Me.ckProjectedLux.Text = "Calculate projected Lux"
        Me.ckProjectedLux.UseVisualStyleBackColor = True
        '
        'tbHeight
        '
        Me.tbHeight.Location = New System.Drawing.Point(79, 21)
        Me.tbHeight.Name = "tbHeight"
        Me.tbHeight.Size = New System.Drawing.Size(146, 20)
        Me.tbHeight.TabIndex = 39
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Height :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbWidth)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.tbHeight)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 267)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(249, 84)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Map size (meters)"
        '
        'tbWidth
        '
        Me.tbWidth.Location = New System.Drawing.Point(79, 54)
        Me.tbWidth.Name = "tbWidth"
        Me.tbWidth.Size = New System.Drawing.Size(146, 20)
        Me.tbWidth.TabIndex = 42
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Width :"
        '
        'tbTargetRatio
        '
        Me.tbTargetRatio.Location = New System.Drawing.Point(121, 95)
        Me.tbTargetRatio.Name = "tbTargetRatio"
        Me.tbTargetRatio.Size = New System.Drawing.Size(119, 20)
        Me.tbTargetRatio.TabIndex = 43
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Target ratio (0~1) : "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.ListView1)
        Me.GroupBox2.Controls.Add(Me.TextBox4)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 118)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(249, 144)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Target Lux"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(21, 58)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 21)
        Me.Button3.TabIndex = 44
        Me.Button3.Text = "Add"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(21, 114)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 21)
        Me.Button2.TabIndex = 43
        Me.Button2.Text = "Delete"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(21, 87)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 21)
        Me.Button1.TabIndex = 42
        Me.Button1.Text = "Modify"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(106, 19)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(137, 119)
        Me.ListView1.TabIndex = 41
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(21, 32)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(75, 20)
        Me.TextBox4.TabIndex = 39
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.btnAdd)
        Me.GroupBox3.Controls.Add(Me.btnDel)
        Me.GroupBox3.Controls.Add(Me.btnModify)
        Me.GroupBox3.Controls.Add(Me.lvTargetLux)
        Me.GroupBox3.Controls.Add(Me.tbLuxValue)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 118)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(249, 144)
        Me.GroupBox3.TabIndex = 43
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Target Lux"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.Location = New System.Drawing.Point(92, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 13)
        Me.Label5.TabIndex = 45
        Me.Label5.Text = "→"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(15, 58)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 21)
        Me.btnAdd.TabIndex = 44
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(15, 114)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(75, 21)
        Me.btnDel.TabIndex = 43
        Me.btnDel.Text = "Delete"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Location = New System.Drawing.Point(15, 87)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 21)
        Me.btnModify.TabIndex = 42
        Me.btnModify.Text = "Modify"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'lvTargetLux
        '
        Me.lvTargetLux.FullRowSelect = True
        Me.lvTargetLux.GridLines = True
        Me.lvTargetLux.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvTargetLux.HideSelection = False
        Me.lvTargetLux.Location = New System.Drawing.Point(113, 13)
        Me.lvTargetLux.MultiSelect = False
        Me.lvTargetLux.Name = "lvTargetLux"
        Me.lvTargetLux.Size = New System.Drawing.Size(119, 126)
        Me.lvTargetLux.TabIndex = 41
        Me.lvTargetLux.UseCompatibleStateImageBehavior = False
        Me.lvTargetLux.View = System.Windows.Forms.View.Details
        '
        'tbLuxValue
        '
        Me.tbLuxValue.Location = New System.Drawing.Point(15, 29)
        Me.tbLuxValue.Name = "tbLuxValue"
        Me.tbLuxValue.Size = New System.Drawing.Size(75, 20)
        Me.tbLuxValue.TabIndex = 39
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(183, 362)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(81, 26)
        Me.btnCancel.TabIndex = 46
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(58, 362)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(81, 26)
        Me.btnApply.TabIndex = 45
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frmOptions_DHI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 396)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.tbTargetRatio)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ckProjectedLux)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbSymmetry)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmOptions_DHI"
        Me.Text = "DHI Options"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.cbSymmetry, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.ckProjectedLux, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.tbTargetRatio, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.Controls.SetChildIndex(Me.btnApply, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbSymmetry As System.Windows.Forms.ComboBox
    Friend WithEvents ckProjectedLux As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents lvTargetLux As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents tbHeight As ctrlVirtualCtrl_Candela.TextBox_PostiveInteger
    Friend WithEvents tbWidth As ctrlVirtualCtrl_Candela.TextBox_PostiveInteger
    Friend WithEvents tbTargetRatio As ctrlVirtualCtrl_Candela.TextBox_InRangeNotEqual
    Friend WithEvents tbLuxValue As ctrlVirtualCtrl_Candela.TextBox_Postive
End Class
