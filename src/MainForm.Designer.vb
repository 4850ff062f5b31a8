<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If

			If fileConnectedIcons IsNot Nothing Then
				Dim item As KeyValuePair(Of String, FileConnectedIcon)

				For Each item In fileConnectedIcons
					item.Value.Dispose()
				Next
				fileConnectedIcons = Nothing
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
           Me.components = New System.ComponentModel.Container()
           Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
           Me.message = New System.Windows.Forms.Label()
           Me.explanation = New System.Windows.Forms.Label()
           Me.iconsList = New System.Windows.Forms.ListView()
           Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
           Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
           Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
           Me.icons = New System.Windows.Forms.ImageList(Me.components)
           Me.changeIconButton = New System.Windows.Forms.Button()
           Me.closeButton = New System.Windows.Forms.Button()
           Me.largeIconPreveiw = New System.Windows.Forms.PictureBox()
           Me.targetExplanation = New System.Windows.Forms.Label()
           Me.historyButton = New System.Windows.Forms.Button()
           Me.changeOption = New System.Windows.Forms.LinkLabel()
           CType(Me.largeIconPreveiw, System.ComponentModel.ISupportInitialize).BeginInit()
           Me.SuspendLayout()
           '
           'message
           '
           Me.message.AccessibleDescription = Nothing
           Me.message.AccessibleName = Nothing
           resources.ApplyResources(Me.message, "message")
           Me.message.Font = Nothing
           Me.message.ForeColor = System.Drawing.SystemColors.HotTrack
           Me.message.Name = "message"
           '
           'explanation
           '
           Me.explanation.AccessibleDescription = Nothing
           Me.explanation.AccessibleName = Nothing
           resources.ApplyResources(Me.explanation, "explanation")
           Me.explanation.Font = Nothing
           Me.explanation.Name = "explanation"
           '
           'iconsList
           '
           Me.iconsList.AccessibleDescription = Nothing
           Me.iconsList.AccessibleName = Nothing
           resources.ApplyResources(Me.iconsList, "iconsList")
           Me.iconsList.BackgroundImage = Nothing
           Me.iconsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
           Me.iconsList.Font = Nothing
           Me.iconsList.FullRowSelect = True
           Me.iconsList.HideSelection = False
           Me.iconsList.MultiSelect = False
           Me.iconsList.Name = "iconsList"
           Me.iconsList.SmallImageList = Me.icons
           Me.iconsList.UseCompatibleStateImageBehavior = False
           Me.iconsList.View = System.Windows.Forms.View.Details
           '
           'ColumnHeader1
           '
           resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
           '
           'ColumnHeader2
           '
           resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
           '
           'ColumnHeader3
           '
           resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
           '
           'icons
           '
           Me.icons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
           resources.ApplyResources(Me.icons, "icons")
           Me.icons.TransparentColor = System.Drawing.Color.Transparent
           '
           'changeIconButton
           '
           Me.changeIconButton.AccessibleDescription = Nothing
           Me.changeIconButton.AccessibleName = Nothing
           resources.ApplyResources(Me.changeIconButton, "changeIconButton")
           Me.changeIconButton.BackgroundImage = Nothing
           Me.changeIconButton.Font = Nothing
           Me.changeIconButton.Name = "changeIconButton"
           Me.changeIconButton.UseVisualStyleBackColor = True
           '
           'closeButton
           '
           Me.closeButton.AccessibleDescription = Nothing
           Me.closeButton.AccessibleName = Nothing
           resources.ApplyResources(Me.closeButton, "closeButton")
           Me.closeButton.BackgroundImage = Nothing
           Me.closeButton.Font = Nothing
           Me.closeButton.Name = "closeButton"
           Me.closeButton.UseVisualStyleBackColor = True
           '
           'largeIconPreveiw
           '
           Me.largeIconPreveiw.AccessibleDescription = Nothing
           Me.largeIconPreveiw.AccessibleName = Nothing
           resources.ApplyResources(Me.largeIconPreveiw, "largeIconPreveiw")
           Me.largeIconPreveiw.BackgroundImage = Nothing
           Me.largeIconPreveiw.Font = Nothing
           Me.largeIconPreveiw.ImageLocation = Nothing
           Me.largeIconPreveiw.Name = "largeIconPreveiw"
           Me.largeIconPreveiw.TabStop = False
           '
           'targetExplanation
           '
           Me.targetExplanation.AccessibleDescription = Nothing
           Me.targetExplanation.AccessibleName = Nothing
           resources.ApplyResources(Me.targetExplanation, "targetExplanation")
           Me.targetExplanation.Font = Nothing
           Me.targetExplanation.Name = "targetExplanation"
           '
           'historyButton
           '
           Me.historyButton.AccessibleDescription = Nothing
           Me.historyButton.AccessibleName = Nothing
           resources.ApplyResources(Me.historyButton, "historyButton")
           Me.historyButton.BackgroundImage = Nothing
           Me.historyButton.Font = Nothing
           Me.historyButton.Name = "historyButton"
           Me.historyButton.UseVisualStyleBackColor = True
           '
           'changeOption
           '
           Me.changeOption.AccessibleDescription = Nothing
           Me.changeOption.AccessibleName = Nothing
           Me.changeOption.ActiveLinkColor = System.Drawing.SystemColors.HotTrack
           resources.ApplyResources(Me.changeOption, "changeOption")
           Me.changeOption.Font = Nothing
           Me.changeOption.LinkColor = System.Drawing.SystemColors.HotTrack
           Me.changeOption.Name = "changeOption"
           Me.changeOption.TabStop = True
           Me.changeOption.VisitedLinkColor = System.Drawing.SystemColors.HotTrack
           '
           'MainForm
           '
           Me.AccessibleDescription = Nothing
           Me.AccessibleName = Nothing
           resources.ApplyResources(Me, "$this")
           Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
           Me.BackColor = System.Drawing.Color.White
           Me.BackgroundImage = Nothing
           Me.Controls.Add(Me.changeOption)
           Me.Controls.Add(Me.historyButton)
           Me.Controls.Add(Me.targetExplanation)
           Me.Controls.Add(Me.largeIconPreveiw)
           Me.Controls.Add(Me.closeButton)
           Me.Controls.Add(Me.changeIconButton)
           Me.Controls.Add(Me.iconsList)
           Me.Controls.Add(Me.explanation)
           Me.Controls.Add(Me.message)
           Me.Name = "MainForm"
           CType(Me.largeIconPreveiw, System.ComponentModel.ISupportInitialize).EndInit()
           Me.ResumeLayout(False)
           Me.PerformLayout()

       End Sub
	Friend WithEvents message As System.Windows.Forms.Label
	Friend WithEvents explanation As System.Windows.Forms.Label
	Friend WithEvents iconsList As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents changeIconButton As System.Windows.Forms.Button
	Friend WithEvents closeButton As System.Windows.Forms.Button
	Friend WithEvents icons As System.Windows.Forms.ImageList
	Friend WithEvents largeIconPreveiw As System.Windows.Forms.PictureBox
	Friend WithEvents targetExplanation As System.Windows.Forms.Label
	Friend WithEvents historyButton As System.Windows.Forms.Button
	Friend WithEvents changeOption As System.Windows.Forms.LinkLabel
End Class
