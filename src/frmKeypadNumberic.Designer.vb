<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKeypadNumberic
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
        Me.but16 = New System.Windows.Forms.Button()
        Me.but17 = New System.Windows.Forms.Button()
        Me.but18 = New System.Windows.Forms.Button()
        Me.but19 = New System.Windows.Forms.Button()
        Me.but20 = New System.Windows.Forms.Button()
        Me.but21 = New System.Windows.Forms.Button()
        Me.but22 = New System.Windows.Forms.Button()
        Me.but23 = New System.Windows.Forms.Button()
        Me.but24 = New System.Windows.Forms.Button()
        Me.but25 = New System.Windows.Forms.Button()
        Me.butBackspace = New System.Windows.Forms.Button()
        Me.butEnter = New System.Windows.Forms.Button()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.butDelete = New System.Windows.Forms.Button()
        Me.but65 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'but16
        '
        Me.but16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but16.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but16.Location = New System.Drawing.Point(9, 226)
        Me.but16.Margin = New System.Windows.Forms.Padding(0)
        Me.but16.Name = "but16"
        Me.but16.Size = New System.Drawing.Size(80, 80)
        Me.but16.TabIndex = 17
        Me.but16.Tag = "16"
        Me.but16.Text = "1"
        Me.but16.UseVisualStyleBackColor = True
        '
        'but17
        '
        Me.but17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but17.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but17.Location = New System.Drawing.Point(89, 226)
        Me.but17.Margin = New System.Windows.Forms.Padding(0)
        Me.but17.Name = "but17"
        Me.but17.Size = New System.Drawing.Size(80, 80)
        Me.but17.TabIndex = 18
        Me.but17.Tag = "17"
        Me.but17.Text = "2"
        Me.but17.UseVisualStyleBackColor = True
        '
        'but18
        '
        Me.but18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but18.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but18.Location = New System.Drawing.Point(169, 226)
        Me.but18.Margin = New System.Windows.Forms.Padding(0)
        Me.but18.Name = "but18"
        Me.but18.Size = New System.Drawing.Size(80, 80)
        Me.but18.TabIndex = 19
        Me.but18.Tag = "18"
        Me.but18.Text = "3"
        Me.but18.UseVisualStyleBackColor = True
        '
        'but19
        '
        Me.but19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but19.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but19.Location = New System.Drawing.Point(9, 146)
        Me.but19.Margin = New System.Windows.Forms.Padding(0)
        Me.but19.Name = "but19"
        Me.but19.Size = New System.Drawing.Size(80, 80)
        Me.but19.TabIndex = 20
        Me.but19.Tag = "19"
        Me.but19.Text = "4"
        Me.but19.UseVisualStyleBackColor = True
        '
        'but20
        '
        Me.but20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but20.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but20.Location = New System.Drawing.Point(89, 146)
        Me.but20.Margin = New System.Windows.Forms.Padding(0)
        Me.but20.Name = "but20"
        Me.but20.Size = New System.Drawing.Size(80, 80)
        Me.but20.TabIndex = 21
        Me.but20.Tag = "20"
        Me.but20.Text = "5"
        Me.but20.UseVisualStyleBackColor = True
        '
        'but21
        '
        Me.but21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but21.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but21.Location = New System.Drawing.Point(169, 146)
        Me.but21.Margin = New System.Windows.Forms.Padding(0)
        Me.but21.Name = "but21"
        Me.but21.Size = New System.Drawing.Size(80, 80)
        Me.but21.TabIndex = 22
        Me.but21.Tag = "21"
        Me.but21.Text = "6"
        Me.but21.UseVisualStyleBackColor = True
        '
        'but22
        '
        Me.but22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but22.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but22.Location = New System.Drawing.Point(9, 66)
        Me.but22.Margin = New System.Windows.Forms.Padding(0)
        Me.but22.Name = "but22"
        Me.but22.Size = New System.Drawing.Size(80, 80)
        Me.but22.TabIndex = 23
        Me.but22.Tag = "22"
        Me.but22.Text = "7"
        Me.but22.UseVisualStyleBackColor = True
        '
        'but23
        '
        Me.but23.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but23.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but23.Location = New System.Drawing.Point(89, 66)
        Me.but23.Margin = New System.Windows.Forms.Padding(0)
        Me.but23.Name = "but23"
        Me.but23.Size = New System.Drawing.Size(80, 80)
        Me.but23.TabIndex = 24
        Me.but23.Tag = "23"
        Me.but23.Text = "8"
        Me.but23.UseVisualStyleBackColor = True
        '
        'but24
        '
        Me.but24.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but24.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but24.Location = New System.Drawing.Point(169, 66)
        Me.but24.Margin = New System.Windows.Forms.Padding(0)
        Me.but24.Name = "but24"
        Me.but24.Size = New System.Drawing.Size(80, 80)
        Me.but24.TabIndex = 25
        Me.but24.Tag = "24"
        Me.but24.Text = "9"
        Me.but24.UseVisualStyleBackColor = True
        '
        'but25
        '
        Me.but25.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but25.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but25.Location = New System.Drawing.Point(9, 306)
        Me.but25.Margin = New System.Windows.Forms.Padding(0)
        Me.but25.Name = "but25"
        Me.but25.Size = New System.Drawing.Size(160, 80)
        Me.but25.TabIndex = 26
        Me.but25.Tag = "25"
        Me.but25.Text = "0"
        Me.but25.UseVisualStyleBackColor = True
        '
        'butBackspace
        '
        Me.butBackspace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butBackspace.Location = New System.Drawing.Point(249, 66)
        Me.butBackspace.Margin = New System.Windows.Forms.Padding(0)
        Me.butBackspace.Name = "butBackspace"
        Me.butBackspace.Size = New System.Drawing.Size(80, 80)
        Me.butBackspace.TabIndex = 29
        Me.butBackspace.Tag = "28"
        Me.butBackspace.Text = "←"
        Me.butBackspace.UseVisualStyleBackColor = True
        '
        'butEnter
        '
        Me.butEnter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butEnter.Location = New System.Drawing.Point(249, 226)
        Me.butEnter.Margin = New System.Windows.Forms.Padding(0)
        Me.butEnter.Name = "butEnter"
        Me.butEnter.Size = New System.Drawing.Size(80, 160)
        Me.butEnter.TabIndex = 56
        Me.butEnter.Tag = "55"
        Me.butEnter.Text = "↩ Enter"
        Me.butEnter.UseVisualStyleBackColor = True
        '
        'txtText
        '
        Me.txtText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtText.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(9, 12)
        Me.txtText.Margin = New System.Windows.Forms.Padding(0)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(320, 44)
        Me.txtText.TabIndex = 0
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.Location = New System.Drawing.Point(12, 134)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(319, 29)
        Me.lblPrompt.TabIndex = 94
        '
        'butDelete
        '
        Me.butDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butDelete.Location = New System.Drawing.Point(249, 146)
        Me.butDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.Size = New System.Drawing.Size(80, 80)
        Me.butDelete.TabIndex = 15
        Me.butDelete.Tag = "14"
        Me.butDelete.Text = "Del"
        Me.butDelete.UseVisualStyleBackColor = True
        '
        'but65
        '
        Me.but65.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but65.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but65.Location = New System.Drawing.Point(169, 306)
        Me.but65.Margin = New System.Windows.Forms.Padding(0)
        Me.but65.Name = "but65"
        Me.but65.Size = New System.Drawing.Size(80, 80)
        Me.but65.TabIndex = 66
        Me.but65.Tag = "65"
        Me.but65.Text = "."
        Me.but65.UseVisualStyleBackColor = True
        '
        'frmKeypadNumberic
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(339, 395)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.butDelete)
        Me.Controls.Add(Me.but65)
        Me.Controls.Add(Me.butEnter)
        Me.Controls.Add(Me.butBackspace)
        Me.Controls.Add(Me.but25)
        Me.Controls.Add(Me.but24)
        Me.Controls.Add(Me.but23)
        Me.Controls.Add(Me.but22)
        Me.Controls.Add(Me.but21)
        Me.Controls.Add(Me.but20)
        Me.Controls.Add(Me.but19)
        Me.Controls.Add(Me.but18)
        Me.Controls.Add(Me.but17)
        Me.Controls.Add(Me.but16)
        Me.Controls.Add(Me.lblPrompt)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKeypadNumberic"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Keyboard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents but16 As System.Windows.Forms.Button
    Friend WithEvents but17 As System.Windows.Forms.Button
    Friend WithEvents but18 As System.Windows.Forms.Button
    Friend WithEvents but19 As System.Windows.Forms.Button
    Friend WithEvents but20 As System.Windows.Forms.Button
    Friend WithEvents but21 As System.Windows.Forms.Button
    Friend WithEvents but22 As System.Windows.Forms.Button
    Friend WithEvents but23 As System.Windows.Forms.Button
    Friend WithEvents but24 As System.Windows.Forms.Button
    Friend WithEvents but25 As System.Windows.Forms.Button
    Friend WithEvents butBackspace As System.Windows.Forms.Button
    Friend WithEvents butEnter As System.Windows.Forms.Button
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents butDelete As System.Windows.Forms.Button
    Friend WithEvents but65 As System.Windows.Forms.Button
End Class
