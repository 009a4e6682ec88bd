<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.CheckPlaceQuate = New System.Windows.Forms.CheckBox()
        Me.lblEg2 = New System.Windows.Forms.Label()
        Me.CheckCopysingleLine = New System.Windows.Forms.CheckBox()
        Me.lblEg1 = New System.Windows.Forms.Label()
        Me.txtPreview = New System.Windows.Forms.TextBox()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckPlaceQuate
        '
        Me.CheckPlaceQuate.AutoSize = True
        Me.CheckPlaceQuate.Location = New System.Drawing.Point(12, 24)
        Me.CheckPlaceQuate.Name = "CheckPlaceQuate"
        Me.CheckPlaceQuate.Size = New System.Drawing.Size(165, 17)
        Me.CheckPlaceQuate.TabIndex = 0
        Me.CheckPlaceQuate.Text = "Place paths in Double Quote "
        Me.CheckPlaceQuate.UseVisualStyleBackColor = True
        '
        'lblEg2
        '
        Me.lblEg2.Location = New System.Drawing.Point(340, 48)
        Me.lblEg2.Name = "lblEg2"
        Me.lblEg2.Size = New System.Drawing.Size(181, 51)
        Me.lblEg2.TabIndex = 1
        Me.lblEg2.Text = "E.G. Path1,Path2,........PathN"
        '
        'CheckCopysingleLine
        '
        Me.CheckCopysingleLine.AutoSize = True
        Me.CheckCopysingleLine.Location = New System.Drawing.Point(12, 47)
        Me.CheckCopysingleLine.Name = "CheckCopysingleLine"
        Me.CheckCopysingleLine.Size = New System.Drawing.Size(278, 17)
        Me.CheckCopysingleLine.TabIndex = 2
        Me.CheckCopysingleLine.Text = "Copy paths single line and seperate them with comma"
        Me.CheckCopysingleLine.UseVisualStyleBackColor = True
        '
        'lblEg1
        '
        Me.lblEg1.AutoSize = True
        Me.lblEg1.Location = New System.Drawing.Point(340, 24)
        Me.lblEg1.Name = "lblEg1"
        Me.lblEg1.Size = New System.Drawing.Size(45, 13)
        Me.lblEg1.TabIndex = 3
        Me.lblEg1.Text = """Path1"""
        '
        'txtPreview
        '
        Me.txtPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPreview.Location = New System.Drawing.Point(12, 104)
        Me.txtPreview.Multiline = True
        Me.txtPreview.Name = "txtPreview"
        Me.txtPreview.ReadOnly = True
        Me.txtPreview.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPreview.Size = New System.Drawing.Size(499, 139)
        Me.txtPreview.TabIndex = 4
        '
        'lblPreview
        '
        Me.lblPreview.AutoSize = True
        Me.lblPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPreview.Location = New System.Drawing.Point(12, 86)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(102, 13)
        Me.lblPreview.TabIndex = 5
        Me.lblPreview.Text = "Preview Settings"
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 256)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.txtPreview)
        Me.Controls.Add(Me.lblEg1)
        Me.Controls.Add(Me.CheckCopysingleLine)
        Me.Controls.Add(Me.lblEg2)
        Me.Controls.Add(Me.CheckPlaceQuate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckPlaceQuate As System.Windows.Forms.CheckBox
    Friend WithEvents lblEg2 As System.Windows.Forms.Label
    Friend WithEvents CheckCopysingleLine As System.Windows.Forms.CheckBox
    Friend WithEvents lblEg1 As System.Windows.Forms.Label
    Friend WithEvents txtPreview As System.Windows.Forms.TextBox
    Friend WithEvents lblPreview As System.Windows.Forms.Label
End Class
