<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IconDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IconDialog))
        Me.fileNameLabel = New System.Windows.Forms.Label()
        Me.fileNameBox = New System.Windows.Forms.TextBox()
        Me.browseButton = New System.Windows.Forms.Button()
        Me.iconIndexLabel = New System.Windows.Forms.Label()
        Me.iconIndexBox = New System.Windows.Forms.NumericUpDown()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancelAndCloseButton = New System.Windows.Forms.Button()
        Me.openIconFileDialog = New System.Windows.Forms.OpenFileDialog()
        CType(Me.iconIndexBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fileNameLabel
        '
        resources.ApplyResources(Me.fileNameLabel, "fileNameLabel")
        Me.fileNameLabel.Name = "fileNameLabel"
        '
        'fileNameBox
        '
        resources.ApplyResources(Me.fileNameBox, "fileNameBox")
        Me.fileNameBox.Name = "fileNameBox"
        '
        'browseButton
        '
        resources.ApplyResources(Me.browseButton, "browseButton")
        Me.browseButton.Name = "browseButton"
        Me.browseButton.UseVisualStyleBackColor = True
        '
        'iconIndexLabel
        '
        resources.ApplyResources(Me.iconIndexLabel, "iconIndexLabel")
        Me.iconIndexLabel.Name = "iconIndexLabel"
        '
        'iconIndexBox
        '
        resources.ApplyResources(Me.iconIndexBox, "iconIndexBox")
        Me.iconIndexBox.Maximum = New Decimal(Integer.MaxValue)
        Me.iconIndexBox.Minimum = New Decimal(Integer.MinValue)
        Me.iconIndexBox.Name = "iconIndexBox"
        '
        'okButton
        '
        resources.ApplyResources(Me.okButton, "okButton")
        Me.okButton.Enabled = False
        Me.okButton.Name = "okButton"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancelAndCloseButton
        '
        resources.ApplyResources(Me.cancelAndCloseButton, "cancelAndCloseButton")
        Me.cancelAndCloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelAndCloseButton.Name = "cancelAndCloseButton"
        Me.cancelAndCloseButton.UseVisualStyleBackColor = True
        '
        'openIconFileDialog
        '
        resources.ApplyResources(Me.openIconFileDialog, "openIconFileDialog")
        '
        'IconDialog
        '
        Me.AcceptButton = Me.okButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cancelAndCloseButton
        Me.Controls.Add(Me.cancelAndCloseButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.iconIndexBox)
        Me.Controls.Add(Me.iconIndexLabel)
        Me.Controls.Add(Me.browseButton)
        Me.Controls.Add(Me.fileNameBox)
        Me.Controls.Add(Me.fileNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "IconDialog"
        CType(Me.iconIndexBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fileNameLabel As System.Windows.Forms.Label
    Friend WithEvents fileNameBox As System.Windows.Forms.TextBox
    Friend WithEvents browseButton As System.Windows.Forms.Button
    Friend WithEvents iconIndexLabel As System.Windows.Forms.Label
    Friend WithEvents iconIndexBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancelAndCloseButton As System.Windows.Forms.Button
    Friend WithEvents openIconFileDialog As System.Windows.Forms.OpenFileDialog
End Class
