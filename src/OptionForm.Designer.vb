<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptionForm))
        Me.changeForcibly = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancelAndCloseButton = New System.Windows.Forms.Button()
        Me.LanguageDropDownList1 = New Net.Talnotra.FileDefaultIconChanger.LanguageDropDownList()
        Me.SuspendLayout()
        '
        'changeForcibly
        '
        resources.ApplyResources(Me.changeForcibly, "changeForcibly")
        Me.changeForcibly.Name = "changeForcibly"
        Me.changeForcibly.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'okButton
        '
        resources.ApplyResources(Me.okButton, "okButton")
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
        'LanguageDropDownList1
        '
        Me.LanguageDropDownList1.FormattingEnabled = True
        resources.ApplyResources(Me.LanguageDropDownList1, "LanguageDropDownList1")
        Me.LanguageDropDownList1.Name = "LanguageDropDownList1"
        '
        'OptionForm
        '
        Me.AcceptButton = Me.okButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cancelAndCloseButton
        Me.Controls.Add(Me.LanguageDropDownList1)
        Me.Controls.Add(Me.cancelAndCloseButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.changeForcibly)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "OptionForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents changeForcibly As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancelAndCloseButton As System.Windows.Forms.Button
    Friend WithEvents LanguageDropDownList1 As Net.Talnotra.FileDefaultIconChanger.LanguageDropDownList
End Class
