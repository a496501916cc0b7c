Partial Class globalSetupForm
    Inherits boursiScrollerFormPlugin

    'La méthode substituée Dispose, pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TrackBarSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarOpacity As System.Windows.Forms.TrackBar
    Friend WithEvents LabelSpeed As System.Windows.Forms.Label
    Friend WithEvents LabelOpacity As System.Windows.Forms.Label
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents TextBoxColorOk As System.Windows.Forms.TextBox
    Friend WithEvents LabelColorOk As System.Windows.Forms.Label
    Friend WithEvents LabelColorNeutral As System.Windows.Forms.Label
    Friend WithEvents TextBoxColorNeutral As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxColorAlert As System.Windows.Forms.TextBox
    Friend WithEvents LabelColorAlert As System.Windows.Forms.Label
    Friend WithEvents LabelBackColor As System.Windows.Forms.Label
    Friend WithEvents TextBoxBackColor As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxVarImg As System.Windows.Forms.CheckBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Private Sub InitializeComponent()
        Me.TrackBarSpeed = New System.Windows.Forms.TrackBar()
        Me.TrackBarOpacity = New System.Windows.Forms.TrackBar()
        Me.LabelSpeed = New System.Windows.Forms.Label()
        Me.LabelOpacity = New System.Windows.Forms.Label()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.TextBoxColorOk = New System.Windows.Forms.TextBox()
        Me.LabelColorOk = New System.Windows.Forms.Label()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.LabelColorNeutral = New System.Windows.Forms.Label()
        Me.TextBoxColorNeutral = New System.Windows.Forms.TextBox()
        Me.TextBoxColorAlert = New System.Windows.Forms.TextBox()
        Me.LabelColorAlert = New System.Windows.Forms.Label()
        Me.LabelBackColor = New System.Windows.Forms.Label()
        Me.TextBoxBackColor = New System.Windows.Forms.TextBox()
        Me.CheckBoxVarImg = New System.Windows.Forms.CheckBox()
        CType(Me.TrackBarSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrackBarSpeed
        '
        Me.TrackBarSpeed.Location = New System.Drawing.Point(80, 7)
        Me.TrackBarSpeed.Maximum = 100
        Me.TrackBarSpeed.Minimum = -100
        Me.TrackBarSpeed.Name = "TrackBarSpeed"
        Me.TrackBarSpeed.Size = New System.Drawing.Size(256, 45)
        Me.TrackBarSpeed.TabIndex = 0
        Me.TrackBarSpeed.TickFrequency = 100
        Me.TrackBarSpeed.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'TrackBarOpacity
        '
        Me.TrackBarOpacity.Location = New System.Drawing.Point(80, 55)
        Me.TrackBarOpacity.Maximum = 100
        Me.TrackBarOpacity.Minimum = 10
        Me.TrackBarOpacity.Name = "TrackBarOpacity"
        Me.TrackBarOpacity.Size = New System.Drawing.Size(96, 45)
        Me.TrackBarOpacity.TabIndex = 2
        Me.TrackBarOpacity.TickFrequency = 100
        Me.TrackBarOpacity.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.TrackBarOpacity.Value = 10
        '
        'LabelSpeed
        '
        Me.LabelSpeed.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpeed.Location = New System.Drawing.Point(0, 15)
        Me.LabelSpeed.Name = "LabelSpeed"
        Me.LabelSpeed.Size = New System.Drawing.Size(80, 25)
        Me.LabelSpeed.TabIndex = 1
        Me.LabelSpeed.Text = "Speed"
        Me.LabelSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOpacity
        '
        Me.LabelOpacity.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOpacity.Location = New System.Drawing.Point(0, 63)
        Me.LabelOpacity.Name = "LabelOpacity"
        Me.LabelOpacity.Size = New System.Drawing.Size(80, 25)
        Me.LabelOpacity.TabIndex = 1
        Me.LabelOpacity.Text = "Opacity"
        Me.LabelOpacity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonSave
        '
        Me.ButtonSave.Enabled = False
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSave.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.Location = New System.Drawing.Point(8, 120)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(120, 25)
        Me.ButtonSave.TabIndex = 6
        '
        'TextBoxColorOk
        '
        Me.TextBoxColorOk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxColorOk.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxColorOk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxColorOk.Location = New System.Drawing.Point(184, 84)
        Me.TextBoxColorOk.Name = "TextBoxColorOk"
        Me.TextBoxColorOk.Size = New System.Drawing.Size(72, 23)
        Me.TextBoxColorOk.TabIndex = 3
        Me.TextBoxColorOk.Text = ""
        '
        'LabelColorOk
        '
        Me.LabelColorOk.BackColor = System.Drawing.Color.Transparent
        Me.LabelColorOk.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelColorOk.Location = New System.Drawing.Point(184, 60)
        Me.LabelColorOk.Name = "LabelColorOk"
        Me.LabelColorOk.Size = New System.Drawing.Size(72, 24)
        Me.LabelColorOk.TabIndex = 12
        Me.LabelColorOk.Text = "Color"
        '
        'LabelColorNeutral
        '
        Me.LabelColorNeutral.BackColor = System.Drawing.Color.Transparent
        Me.LabelColorNeutral.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelColorNeutral.Location = New System.Drawing.Point(264, 60)
        Me.LabelColorNeutral.Name = "LabelColorNeutral"
        Me.LabelColorNeutral.Size = New System.Drawing.Size(72, 24)
        Me.LabelColorNeutral.TabIndex = 12
        Me.LabelColorNeutral.Text = "Color"
        '
        'TextBoxColorNeutral
        '
        Me.TextBoxColorNeutral.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxColorNeutral.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxColorNeutral.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxColorNeutral.Location = New System.Drawing.Point(264, 84)
        Me.TextBoxColorNeutral.Name = "TextBoxColorNeutral"
        Me.TextBoxColorNeutral.Size = New System.Drawing.Size(72, 23)
        Me.TextBoxColorNeutral.TabIndex = 4
        Me.TextBoxColorNeutral.Text = ""
        '
        'TextBoxColorAlert
        '
        Me.TextBoxColorAlert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxColorAlert.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxColorAlert.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxColorAlert.Location = New System.Drawing.Point(344, 84)
        Me.TextBoxColorAlert.Name = "TextBoxColorAlert"
        Me.TextBoxColorAlert.Size = New System.Drawing.Size(72, 23)
        Me.TextBoxColorAlert.TabIndex = 5
        Me.TextBoxColorAlert.Text = ""
        '
        'LabelColorAlert
        '
        Me.LabelColorAlert.BackColor = System.Drawing.Color.Transparent
        Me.LabelColorAlert.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelColorAlert.Location = New System.Drawing.Point(344, 60)
        Me.LabelColorAlert.Name = "LabelColorAlert"
        Me.LabelColorAlert.Size = New System.Drawing.Size(72, 24)
        Me.LabelColorAlert.TabIndex = 12
        Me.LabelColorAlert.Text = "Color"
        '
        'LabelBackColor
        '
        Me.LabelBackColor.BackColor = System.Drawing.Color.Transparent
        Me.LabelBackColor.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBackColor.Location = New System.Drawing.Point(344, 7)
        Me.LabelBackColor.Name = "LabelBackColor"
        Me.LabelBackColor.Size = New System.Drawing.Size(72, 24)
        Me.LabelBackColor.TabIndex = 12
        Me.LabelBackColor.Text = "Color"
        '
        'TextBoxBackColor
        '
        Me.TextBoxBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxBackColor.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxBackColor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxBackColor.Location = New System.Drawing.Point(344, 31)
        Me.TextBoxBackColor.Name = "TextBoxBackColor"
        Me.TextBoxBackColor.Size = New System.Drawing.Size(72, 23)
        Me.TextBoxBackColor.TabIndex = 1
        Me.TextBoxBackColor.Text = ""
        '
        'CheckBoxVarImg
        '
        Me.CheckBoxVarImg.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxVarImg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxVarImg.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxVarImg.Location = New System.Drawing.Point(160, 118)
        Me.CheckBoxVarImg.Name = "CheckBoxVarImg"
        Me.CheckBoxVarImg.Size = New System.Drawing.Size(256, 26)
        Me.CheckBoxVarImg.TabIndex = 13
        Me.CheckBoxVarImg.Text = "Images"
        '
        'globalSetup
        '
        Me.Controls.Add(Me.LabelColorNeutral)
        Me.Controls.Add(Me.CheckBoxVarImg)
        Me.Controls.Add(Me.TextBoxColorOk)
        Me.Controls.Add(Me.LabelColorOk)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.LabelSpeed)
        Me.Controls.Add(Me.TrackBarSpeed)
        Me.Controls.Add(Me.TrackBarOpacity)
        Me.Controls.Add(Me.LabelOpacity)
        Me.Controls.Add(Me.TextBoxColorNeutral)
        Me.Controls.Add(Me.TextBoxColorAlert)
        Me.Controls.Add(Me.LabelColorAlert)
        Me.Controls.Add(Me.LabelBackColor)
        Me.Controls.Add(Me.TextBoxBackColor)
        Me.Name = "globalSetup"
        Me.Size = New System.Drawing.Size(424, 152)
        CType(Me.TrackBarSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
