Partial Class dataAlertForm

    'Form overrides dispose to clean up the component list.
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
        Me.ListBoxData = New System.Windows.Forms.ListBox
        Me.CheckBoxAlertUp = New System.Windows.Forms.CheckBox
        Me.CheckBoxAlertDown = New System.Windows.Forms.CheckBox
        Me.CheckBoxAlertPopup = New System.Windows.Forms.CheckBox
        Me.ButtonSave = New System.Windows.Forms.Button
        Me.TextBoxUp = New System.Windows.Forms.TextBox
        Me.TextBoxDown = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        'ListBoxData
        Me.ListBoxData.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxData.ItemHeight = 18
        Me.ListBoxData.Location = New System.Drawing.Point(0, 4)
        Me.ListBoxData.Name = "ListBoxData"
        Me.ListBoxData.Size = New System.Drawing.Size(144, 148)
        Me.ListBoxData.Sorted = True
        Me.ListBoxData.TabIndex = 0
        'CheckBoxAlertUp
        Me.CheckBoxAlertUp.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxAlertUp.Enabled = False
        Me.CheckBoxAlertUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxAlertUp.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAlertUp.Location = New System.Drawing.Point(152, 7)
        Me.CheckBoxAlertUp.Name = "CheckBoxAlertUp"
        Me.CheckBoxAlertUp.Size = New System.Drawing.Size(264, 17)
        Me.CheckBoxAlertUp.TabIndex = 1
        'CheckBoxAlertDown
        Me.CheckBoxAlertDown.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxAlertDown.Enabled = False
        Me.CheckBoxAlertDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxAlertDown.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAlertDown.Location = New System.Drawing.Point(152, 60)
        Me.CheckBoxAlertDown.Name = "CheckBoxAlertDown"
        Me.CheckBoxAlertDown.Size = New System.Drawing.Size(264, 16)
        Me.CheckBoxAlertDown.TabIndex = 1
        'CheckBoxAlertPopup
        Me.CheckBoxAlertPopup.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxAlertPopup.Enabled = False
        Me.CheckBoxAlertPopup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxAlertPopup.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAlertPopup.Location = New System.Drawing.Point(152, 119)
        Me.CheckBoxAlertPopup.Name = "CheckBoxAlertPopup"
        Me.CheckBoxAlertPopup.Size = New System.Drawing.Size(160, 32)
        Me.CheckBoxAlertPopup.TabIndex = 1
        'ButtonSave
        Me.ButtonSave.Enabled = False
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSave.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.Location = New System.Drawing.Point(320, 126)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(96, 26)
        Me.ButtonSave.TabIndex = 2
        'TextBoxUp
        Me.TextBoxUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxUp.Enabled = False
        Me.TextBoxUp.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxUp.Location = New System.Drawing.Point(152, 28)
        Me.TextBoxUp.Name = "TextBoxUp"
        Me.TextBoxUp.Size = New System.Drawing.Size(96, 23)
        Me.TextBoxUp.TabIndex = 3
        Me.TextBoxUp.Text = ""
        'TextBoxDown
        Me.TextBoxDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxDown.Enabled = False
        Me.TextBoxDown.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxDown.Location = New System.Drawing.Point(152, 80)
        Me.TextBoxDown.Name = "TextBoxDown"
        Me.TextBoxDown.Size = New System.Drawing.Size(96, 23)
        Me.TextBoxDown.TabIndex = 3
        Me.TextBoxDown.Text = ""
        'dataAlert
        Me.Controls.Add(Me.TextBoxUp)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.CheckBoxAlertUp)
        Me.Controls.Add(Me.ListBoxData)
        Me.Controls.Add(Me.CheckBoxAlertDown)
        Me.Controls.Add(Me.CheckBoxAlertPopup)
        Me.Controls.Add(Me.TextBoxDown)
        Me.Name = "dataAlert"
        Me.Size = New System.Drawing.Size(424, 160)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBoxData As System.Windows.Forms.ListBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents CheckBoxAlertUp As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlertDown As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxDown As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUp As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxAlertPopup As System.Windows.Forms.CheckBox

End Class
