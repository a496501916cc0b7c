Partial Class dataEditForm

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
        Me.LabelName = New System.Windows.Forms.Label
        Me.TextBoxName = New System.Windows.Forms.TextBox
        Me.LabelCode = New System.Windows.Forms.Label
        Me.TextBoxCode = New System.Windows.Forms.TextBox
        Me.LabelType = New System.Windows.Forms.Label
        Me.ComboBoxType = New System.Windows.Forms.ComboBox
        Me.LabelCurrency = New System.Windows.Forms.Label
        Me.TextBoxCurrency = New System.Windows.Forms.TextBox
        Me.LabelValue = New System.Windows.Forms.Label
        Me.TextBoxValue = New System.Windows.Forms.TextBox
        Me.LabelQt = New System.Windows.Forms.Label
        Me.TextBoxQty = New System.Windows.Forms.TextBox
        Me.LabelFont = New System.Windows.Forms.Label
        Me.FontComboBoxFont = New fontComboBox
        Me.LabelColor = New System.Windows.Forms.Label
        Me.TextBoxColor = New System.Windows.Forms.TextBox
        Me.CheckBoxDisable = New System.Windows.Forms.CheckBox
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.ButtonSave = New System.Windows.Forms.Button
        Me.ButtonDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        'LabelName
        Me.LabelName.BackColor = System.Drawing.Color.Transparent
        Me.LabelName.Location = New System.Drawing.Point(0, 4)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(70, 20)
        Me.LabelName.TabIndex = 0
        'TextBoxName
        Me.TextBoxName.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxName.Location = New System.Drawing.Point(72, 2)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(144, 23)
        Me.TextBoxName.TabIndex = 1
        'LabelCode
        Me.LabelCode.BackColor = System.Drawing.Color.Transparent
        Me.LabelCode.Location = New System.Drawing.Point(0, 30)
        Me.LabelCode.Name = "LabelCode"
        Me.LabelCode.Size = New System.Drawing.Size(70, 20)
        Me.LabelCode.TabIndex = 2
        'TextBoxCode
        Me.TextBoxCode.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxCode.Location = New System.Drawing.Point(72, 28)
        Me.TextBoxCode.Name = "TextBoxCode"
        Me.TextBoxCode.Size = New System.Drawing.Size(144, 23)
        Me.TextBoxCode.TabIndex = 3
        'LabelType
        Me.LabelType.BackColor = System.Drawing.Color.Transparent
        Me.LabelType.Location = New System.Drawing.Point(0, 56)
        Me.LabelType.Name = "LabelType"
        Me.LabelType.Size = New System.Drawing.Size(70, 20)
        Me.LabelType.TabIndex = 4
        'ComboBoxType
        Me.ComboBoxType.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.Location = New System.Drawing.Point(72, 54)
        Me.ComboBoxType.Name = "ComboBoxType"
        Me.ComboBoxType.Size = New System.Drawing.Size(144, 23)
        Me.ComboBoxType.TabIndex = 5
        'LabelCurrency
        Me.LabelCurrency.BackColor = System.Drawing.Color.Transparent
        Me.LabelCurrency.Location = New System.Drawing.Point(0, 82)
        Me.LabelCurrency.Name = "LabelCurrency"
        Me.LabelCurrency.Size = New System.Drawing.Size(70, 20)
        Me.LabelCurrency.TabIndex = 6
        'TextBoxCurrency
        Me.TextBoxCurrency.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCurrency.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxCurrency.Location = New System.Drawing.Point(72, 80)
        Me.TextBoxCurrency.Name = "TextBoxCurrency"
        Me.TextBoxCurrency.Size = New System.Drawing.Size(144, 23)
        Me.TextBoxCurrency.TabIndex = 7
        'LabelValue
        Me.LabelValue.BackColor = System.Drawing.Color.Transparent
        Me.LabelValue.Location = New System.Drawing.Point(0, 108)
        Me.LabelValue.Name = "LabelValue"
        Me.LabelValue.Size = New System.Drawing.Size(70, 20)
        Me.LabelValue.TabIndex = 8
        'TextBoxValue
        Me.TextBoxValue.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxValue.Location = New System.Drawing.Point(72, 106)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(144, 23)
        Me.TextBoxValue.TabIndex = 9
        'LabelQt
        Me.LabelQt.BackColor = System.Drawing.Color.Transparent
        Me.LabelQt.Location = New System.Drawing.Point(224, 4)
        Me.LabelQt.Name = "LabelQt"
        Me.LabelQt.Size = New System.Drawing.Size(70, 20)
        Me.LabelQt.TabIndex = 10
        'TextBoxQty
        Me.TextBoxQty.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxQty.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxQty.Location = New System.Drawing.Point(296, 2)
        Me.TextBoxQty.Name = "TextBoxQty"
        Me.TextBoxQty.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxQty.TabIndex = 11
        'LabelFont
        Me.LabelFont.BackColor = System.Drawing.Color.Transparent
        Me.LabelFont.Location = New System.Drawing.Point(224, 30)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.Size = New System.Drawing.Size(70, 20)
        Me.LabelFont.TabIndex = 12
        'FontComboBoxFont
        Me.FontComboBoxFont.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontComboBoxFont.Location = New System.Drawing.Point(296, 28)
        Me.FontComboBoxFont.Name = "FontComboBoxFont"
        Me.FontComboBoxFont.Size = New System.Drawing.Size(128, 23)
        Me.FontComboBoxFont.TabIndex = 13
        'LabelColor
        Me.LabelColor.BackColor = System.Drawing.Color.Transparent
        Me.LabelColor.Location = New System.Drawing.Point(224, 56)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.Size = New System.Drawing.Size(70, 20)
        Me.LabelColor.TabIndex = 14
        'TextBoxColor
        Me.TextBoxColor.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxColor.Location = New System.Drawing.Point(296, 54)
        Me.TextBoxColor.Name = "TextBoxColor"
        Me.TextBoxColor.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxColor.TabIndex = 15
        'CheckBoxDisable
        Me.CheckBoxDisable.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBoxDisable.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxDisable.Location = New System.Drawing.Point(224, 82)
        Me.CheckBoxDisable.Name = "CheckBoxDisable"
        Me.CheckBoxDisable.Size = New System.Drawing.Size(200, 20)
        Me.CheckBoxDisable.TabIndex = 16
        'ButtonApply
        Me.ButtonApply.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonApply.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonApply.Location = New System.Drawing.Point(120, 136)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(96, 26)
        Me.ButtonApply.TabIndex = 17
        'ButtonSave
        Me.ButtonSave.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSave.Location = New System.Drawing.Point(224, 136)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(96, 26)
        Me.ButtonSave.TabIndex = 18
        'ButtonDelete
        Me.ButtonDelete.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonDelete.Location = New System.Drawing.Point(328, 136)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(96, 26)
        Me.ButtonDelete.TabIndex = 19
        'dataEditForm
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TextBoxName)
        Me.Controls.Add(Me.LabelCode)
        Me.Controls.Add(Me.TextBoxCode)
        Me.Controls.Add(Me.LabelType)
        Me.Controls.Add(Me.ComboBoxType)
        Me.Controls.Add(Me.LabelCurrency)
        Me.Controls.Add(Me.TextBoxCurrency)
        Me.Controls.Add(Me.LabelValue)
        Me.Controls.Add(Me.TextBoxValue)
        Me.Controls.Add(Me.LabelQt)
        Me.Controls.Add(Me.TextBoxQty)
        Me.Controls.Add(Me.LabelFont)
        Me.Controls.Add(Me.FontComboBoxFont)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.TextBoxColor)
        Me.Controls.Add(Me.CheckBoxDisable)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonDelete)
        Me.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "dataEditForm"
        Me.Size = New System.Drawing.Size(424, 164)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents LabelCode As System.Windows.Forms.Label
    Friend WithEvents TextBoxCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents ComboBoxType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCurrency As System.Windows.Forms.Label
    Friend WithEvents TextBoxCurrency As System.Windows.Forms.TextBox
    Friend WithEvents LabelValue As System.Windows.Forms.Label
    Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox
    Friend WithEvents LabelQt As System.Windows.Forms.Label
    Friend WithEvents TextBoxQty As System.Windows.Forms.TextBox
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents FontComboBoxFont As fontComboBox
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents TextBoxColor As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDisable As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button

End Class
