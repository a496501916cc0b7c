Partial Class myRealGainForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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
    'Do not modify the following code with the Code Editor
    Friend WithEvents LabelPrice As System.Windows.Forms.Label
    Friend WithEvents TextBoxPrice As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxThreshold As System.Windows.Forms.TextBox
    Friend WithEvents LabelThreshold As System.Windows.Forms.Label
    Friend WithEvents RadioButtonSimplePrice As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonThresholdPrice As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPercentage As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxPattern As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPercentage As System.Windows.Forms.TextBox
    Friend WithEvents LabelPercentage As System.Windows.Forms.Label
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents LabelPattern As System.Windows.Forms.Label
    Friend WithEvents LabelMinimum As System.Windows.Forms.Label
    Friend WithEvents TextBoxMinimum As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelPrice = New System.Windows.Forms.Label
        Me.TextBoxPrice = New System.Windows.Forms.TextBox
        Me.TextBoxThreshold = New System.Windows.Forms.TextBox
        Me.LabelThreshold = New System.Windows.Forms.Label
        Me.RadioButtonSimplePrice = New System.Windows.Forms.RadioButton
        Me.RadioButtonThresholdPrice = New System.Windows.Forms.RadioButton
        Me.RadioButtonPercentage = New System.Windows.Forms.RadioButton
        Me.TextBoxPattern = New System.Windows.Forms.TextBox
        Me.TextBoxPercentage = New System.Windows.Forms.TextBox
        Me.LabelPercentage = New System.Windows.Forms.Label
        Me.ButtonSave = New System.Windows.Forms.Button
        Me.LabelPattern = New System.Windows.Forms.Label
        Me.LabelMinimum = New System.Windows.Forms.Label
        Me.TextBoxMinimum = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'LabelPrice
        '
        Me.LabelPrice.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrice.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrice.Location = New System.Drawing.Point(8, 8)
        Me.LabelPrice.Name = "LabelPrice"
        Me.LabelPrice.Size = New System.Drawing.Size(136, 22)
        Me.LabelPrice.TabIndex = 9
        Me.LabelPrice.Text = "price"
        '
        'TextBoxPrice
        '
        Me.TextBoxPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPrice.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPrice.Location = New System.Drawing.Point(8, 32)
        Me.TextBoxPrice.Name = "TextBoxPrice"
        Me.TextBoxPrice.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxPrice.TabIndex = 1
        Me.TextBoxPrice.Text = ""
        '
        'TextBoxThreshold
        '
        Me.TextBoxThreshold.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxThreshold.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxThreshold.Location = New System.Drawing.Point(144, 32)
        Me.TextBoxThreshold.Name = "TextBoxThreshold"
        Me.TextBoxThreshold.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxThreshold.TabIndex = 1
        Me.TextBoxThreshold.Text = ""
        '
        'LabelThreshold
        '
        Me.LabelThreshold.BackColor = System.Drawing.Color.Transparent
        Me.LabelThreshold.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelThreshold.Location = New System.Drawing.Point(144, 8)
        Me.LabelThreshold.Name = "LabelThreshold"
        Me.LabelThreshold.Size = New System.Drawing.Size(128, 22)
        Me.LabelThreshold.TabIndex = 9
        Me.LabelThreshold.Text = "threshold"
        '
        'RadioButtonSimplePrice
        '
        Me.RadioButtonSimplePrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButtonSimplePrice.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonSimplePrice.Location = New System.Drawing.Point(8, 56)
        Me.RadioButtonSimplePrice.Name = "RadioButtonSimplePrice"
        Me.RadioButtonSimplePrice.Size = New System.Drawing.Size(272, 18)
        Me.RadioButtonSimplePrice.TabIndex = 10
        Me.RadioButtonSimplePrice.Text = "simple price"
        '
        'RadioButtonThresholdPrice
        '
        Me.RadioButtonThresholdPrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButtonThresholdPrice.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonThresholdPrice.Location = New System.Drawing.Point(8, 80)
        Me.RadioButtonThresholdPrice.Name = "RadioButtonThresholdPrice"
        Me.RadioButtonThresholdPrice.Size = New System.Drawing.Size(272, 18)
        Me.RadioButtonThresholdPrice.TabIndex = 10
        Me.RadioButtonThresholdPrice.Text = "threshold"
        '
        'RadioButtonPercentage
        '
        Me.RadioButtonPercentage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButtonPercentage.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPercentage.Location = New System.Drawing.Point(8, 104)
        Me.RadioButtonPercentage.Name = "RadioButtonPercentage"
        Me.RadioButtonPercentage.Size = New System.Drawing.Size(272, 18)
        Me.RadioButtonPercentage.TabIndex = 10
        Me.RadioButtonPercentage.Text = "percentage"
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPattern.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPattern.Location = New System.Drawing.Point(280, 136)
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxPattern.TabIndex = 1
        Me.TextBoxPattern.Text = ""
        '
        'TextBoxPercentage
        '
        Me.TextBoxPercentage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPercentage.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPercentage.Location = New System.Drawing.Point(280, 32)
        Me.TextBoxPercentage.Name = "TextBoxPercentage"
        Me.TextBoxPercentage.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxPercentage.TabIndex = 1
        Me.TextBoxPercentage.Text = ""
        '
        'LabelPercentage
        '
        Me.LabelPercentage.BackColor = System.Drawing.Color.Transparent
        Me.LabelPercentage.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPercentage.Location = New System.Drawing.Point(280, 8)
        Me.LabelPercentage.Name = "LabelPercentage"
        Me.LabelPercentage.Size = New System.Drawing.Size(120, 22)
        Me.LabelPercentage.TabIndex = 9
        Me.LabelPercentage.Text = "percentage"
        '
        'ButtonSave
        '
        Me.ButtonSave.Enabled = False
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSave.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.Location = New System.Drawing.Point(8, 128)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(120, 25)
        Me.ButtonSave.TabIndex = 12
        '
        'LabelPattern
        '
        Me.LabelPattern.BackColor = System.Drawing.Color.Transparent
        Me.LabelPattern.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPattern.Location = New System.Drawing.Point(280, 112)
        Me.LabelPattern.Name = "LabelPattern"
        Me.LabelPattern.Size = New System.Drawing.Size(96, 22)
        Me.LabelPattern.TabIndex = 9
        Me.LabelPattern.Text = "pattern"
        '
        'LabelMinimum
        '
        Me.LabelMinimum.BackColor = System.Drawing.Color.Transparent
        Me.LabelMinimum.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMinimum.Location = New System.Drawing.Point(280, 56)
        Me.LabelMinimum.Name = "LabelMinimum"
        Me.LabelMinimum.Size = New System.Drawing.Size(96, 22)
        Me.LabelMinimum.TabIndex = 9
        Me.LabelMinimum.Text = "minimum"
        '
        'TextBoxMinimum
        '
        Me.TextBoxMinimum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxMinimum.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMinimum.Location = New System.Drawing.Point(280, 80)
        Me.TextBoxMinimum.Name = "TextBoxMinimum"
        Me.TextBoxMinimum.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxMinimum.TabIndex = 1
        Me.TextBoxMinimum.Text = ""
        '
        'myRealGainForm
        '
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.RadioButtonSimplePrice)
        Me.Controls.Add(Me.LabelPrice)
        Me.Controls.Add(Me.TextBoxPrice)
        Me.Controls.Add(Me.TextBoxThreshold)
        Me.Controls.Add(Me.LabelThreshold)
        Me.Controls.Add(Me.RadioButtonThresholdPrice)
        Me.Controls.Add(Me.RadioButtonPercentage)
        Me.Controls.Add(Me.TextBoxPattern)
        Me.Controls.Add(Me.TextBoxPercentage)
        Me.Controls.Add(Me.LabelPercentage)
        Me.Controls.Add(Me.LabelPattern)
        Me.Controls.Add(Me.LabelMinimum)
        Me.Controls.Add(Me.TextBoxMinimum)
        Me.Name = "myRealGainForm"
        Me.Size = New System.Drawing.Size(408, 192)
        Me.ResumeLayout(False)

    End Sub

End Class
