' Lists every file extension registered under HKEY_CLASSES_ROOT that has an associated program,
' and lets the user change that program's DefaultIcon. Load scans the registry once and builds two
' dictionaries at the same time: one keyed by extension and one keyed by list row. Every handler
' uses the row dictionary to go from the selected row to its FileConnectedIcon. An icon chosen in
' IconDialog, or an entry picked in HistoryForm, goes through ChangeDefaultIcon. That method
' writes the registry, notifies the shell, refreshes the row image and preview, and records the
' old and new icon through dataManager.
Option Strict On
Option Explicit On

Imports Net.Talnotra.FileDefaultIconChanger.Files
Imports Microsoft.Win32

''' <summary>
''' メインフォーム
''' </summary>
Public Class MainForm

	''' <summary>
	''' ネイティブメソッドの定義を管理します。
	''' </summary>
	Private Class NativeMethods

		''' <summary>
		''' The private constructor keeps the class from being instantiated, so it only holds shared
		''' declarations.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' 通知の種類を指定します。
		''' </summary>
		Public Enum ShcneEventsID As Integer
			''' <summary>
			''' ファイルの関連づけが変更されました。( Windows 95 以降 )
			''' </summary>
			SHCNE_ASSOCCHANGED = &H8000000
		End Enum

		''' <summary>
		''' イベントの指定フラグを指定します。
		''' </summary>
		<Flags()> Public Enum ShcneFlags As Integer
			''' <summary>
			''' Only SHCNF_FLUSH is passed in the shown call, and both item pointers are IntPtr.Zero
			''' because an association change carries no items.
			''' </summary>
			SHCNF_IDLIST = &H0
			SHCNF_FLUSH = &H1000
			SHCNF_FLUSHNOWAIT = &H2000
		End Enum

		''' <summary>
		''' Windows シェルの通知を送信します。
		''' </summary>
		Public Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventsID As NativeMethods.ShcneEventsID, ByVal uFlags As NativeMethods.ShcneFlags, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
	End Class

	''' <summary>
	''' ファイルと関連づけられたアイコンのリスト
	''' </summary>
	Private fileConnectedIcons As New Dictionary(Of String, FileConnectedIcon)()
	''' <summary>
	''' リスト項目と関連づけられている FileConnectedIcon オブジェクトの対応表
	''' </summary>
	Private listItemToFIleConnectedIconMapping As New Dictionary(Of ListViewItem, FileConnectedIcon)()

	''' <summary>
	''' アイコン設定ダイアログです。
	''' </summary>
	Private dialog As New IconDialog()

	''' <summary>
	''' このオブジェクトのファイルのデータを読み込んで保守します。
	''' </summary>
	Private WithEvents dataManager As New DataFileManager()

	''' <summary>
	''' この MainForm オブジェクトの表示言語を管理します。
	''' </summary>
	Private languageManager As New LanguageManager(Me)

	''' <summary>
	''' TextChanged イベントが、多重実行されるのを防ぎます。
	''' </summary>
	Private textChangedNow As Boolean = False

	''' <summary>
	''' Runs the registry scan on the UI thread, so the controls stay locked until the loop ends.
	''' </summary>
	Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		Dim keyNames() As String
		Dim index As Integer
		Dim key As String
		Dim extension As String
		Dim connectedIcon As FileConnectedIcon
		Dim item As ListViewItem
		Dim programKey As RegistryKey
		Dim programName As Object
		Dim programExplanation As Object
		Dim defaultIconKey As RegistryKey
		Dim defaultIconText As Object

		Me.ColumnHeader1.Name = "ColumnHeader1"
		Me.ColumnHeader2.Name = "ColumnHeader2"
		Me.ColumnHeader3.Name = "ColumnHeader3"

		' The language is applied before Show so that the first paint already uses it.
		Me.languageManager.UserLanguage = My.Settings.UserLanguage

		Me.changeIconButton.Enabled = False
		Me.historyButton.Enabled = False
		' The wait cursor, the disabled buttons and DoEvents let the form paint itself before the
		' long registry loop starts.
		Me.Cursor = Cursors.WaitCursor
		Me.closeButton.Enabled = False
		Me.Show()
		Application.DoEvents()

		' The data file has to be loaded before any history check, because
		' RefreshHistoryButtonEnabled asks dataManager.Contains.
		Me.dataManager.Initialize()
		Me.dataManager.LoadOrCreateNew()

		keyNames = My.Computer.Registry.ClassesRoot.GetSubKeyNames()

		For index = 0 To keyNames.Length - 1
			key = keyNames(index)

			' The bare "." key is skipped, and keys without a leading dot (program IDs and the
			' like) are ignored by the inner test.
			If key <> "." Then

				If key.StartsWith(".") Then
					' For example, ".txt" gives the extension "txt", which is used as both the row
					' text and the dictionary key.
					extension = key.Substring(1)
					connectedIcon = New FileConnectedIcon(extension)
					item = New ListViewItem(extension)
					programKey = My.Computer.Registry.ClassesRoot.OpenSubKey(key)

					' The unnamed default value of the extension key holds the program ID, for
					' example "txtfile". The ValueCount check skips keys that have no values at
					' all.
					If programKey.ValueCount > 0 Then
						programName = programKey.GetValue(String.Empty)

						If programName IsNot Nothing Then
							connectedIcon.ProgramName = programName.ToString()
						End If
					End If
					programKey.Close
					programKey = Nothing

					' A second lookup opens HKCR\<program ID> for its description and DefaultIcon.
					' Any exception is swallowed, so an unreadable key just leaves those fields
					' empty.
					If Not String.IsNullOrEmpty(connectedIcon.ProgramName) Then
						Try
							programKey = My.Computer.Registry.ClassesRoot.OpenSubKey( connectedIcon.ProgramName )

							If programKey IsNot Nothing Then

								If programKey.ValueCount > 0 Then
									programExplanation = programKey.GetValue(String.Empty)

									If programExplanation IsNot Nothing Then
										connectedIcon.ProgramExplanation = programExplanation.ToString()
									End If
								End If

								defaultIconKey = Nothing
								Try
									defaultIconKey = programKey.OpenSubKey("DefaultIcon", False)

									If defaultIconKey IsNot Nothing Then

										If defaultIconKey.ValueCount > 0 Then
											defaultIconText = defaultIconKey.GetValue(String.Empty)

											If defaultIconText IsNot Nothing Then
												connectedIcon.DefaultIconText = defaultIconText.ToString()
											End If
										End If
									End If
								Catch
								Finally
									' The DefaultIcon key is closed in Finally so that it is
									' released even when reading its value throws.
									If defaultIconKey IsNot Nothing Then
										defaultIconKey.Close()
									End If
								End Try
							End If
						Catch
						Finally
							If programKey IsNot Nothing Then
								programKey.Close()
								programKey = Nothing
							End If
						End Try
					End If

					' With no description, the second column falls back to the extension plus "
					' ファイル", for example "txt ファイル".
					If String.IsNullOrEmpty(connectedIcon.ProgramExplanation) Then
						item.SubItems.Add(connectedIcon.Extension & " ファイル")
					Else
						item.SubItems.Add(connectedIcon.ProgramExplanation)
					End If
					item.SubItems.Add(connectedIcon.ProgramName)

					' The small icon is stored in the image list under the extension, and the
					' row's ImageKey points to it. A row without an icon shows no image.
					If connectedIcon.DefaultIcon IsNot Nothing AndAlso connectedIcon.DefaultIcon.SmallIcon IsNot Nothing Then
						Me.icons.Images.Add(connectedIcon.Extension, connectedIcon.DefaultIcon.SmallIcon)
						item.ImageKey = connectedIcon.Extension
					End If

					' Rows are kept only when a program ID was found and the extension is not ico
					' or exe. The two dictionaries and the list are filled together, so they stay
					' in step.
					If Not String.IsNullOrEmpty( connectedIcon.ProgramName ) AndAlso Not Me.IsInvalidExtension( connectedIcon.Extension ) Then
						Me.fileConnectedIcons.Add( extension, connectedIcon )
						Me.iconsList.Items.Add( item )
						Me.listItemToFIleConnectedIconMapping.Add( item, connectedIcon )
					End If
				End If

			End If
		Next

		Me.Cursor = Cursors.Default
		Me.closeButton.Enabled = True
	End Sub

	''' <summary>
	''' Closing saves the history data and the settings, including the chosen user language.
	''' </summary>
	Private Sub MainForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Me.dataManager.Save()
		My.Settings.Save()
	End Sub

	Private Sub closeButton_Click(sender As System.Object, e As System.EventArgs) Handles closeButton.Click
		Me.Close()
	End Sub

	Private Sub iconsList_ItemSelectionChanged(sender As System.Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles iconsList.ItemSelectionChanged
		Dim selectedItem As ListViewItem
		Dim description As System.Text.StringBuilder
		Dim connectedIcon As FileConnectedIcon
		Dim previousPreview As System.Drawing.Image

		' ItemSelectionChanged fires for both deselection and selection, so the button state is
		' recomputed from the current SelectedItems rather than from e.
		Me.changeIconButton.Enabled = Me.iconsList.SelectedItems.Count() > 0
		Me.RefreshHistoryButtonEnabled()
		Me.targetExplanation.Text = String.Empty
		' The old preview bitmap is detached first and then disposed, so the PictureBox never
		' holds a disposed image.
		previousPreview = Me.largeIconPreveiw.Image
		Me.largeIconPreveiw.Image = Nothing
		If previousPreview IsNot Nothing Then previousPreview.Dispose()

		Try
			If Me.iconsList.SelectedItems.Count() > 0 Then
				selectedItem = Me.iconsList.SelectedItems.Item(0)
				description = New System.Text.StringBuilder("." & selectedItem.Text)
				' SubItems hold the extension, the description and the program, so index 1 is the
				' description. For example, this gives ".txt ( Text Document ) ".
				If selectedItem.SubItems.Count() > 2 AndAlso Not String.IsNullOrEmpty(selectedItem.SubItems.Item(1).Text) Then
					description.Append(" ( ")
					description.Append(selectedItem.SubItems.Item(1).Text)
					description.Append(" ) ")
				End If
				Me.targetExplanation.Text = description.ToString()

				If Me.listItemToFIleConnectedIconMapping.ContainsKey(selectedItem) Then
					connectedIcon = Me.listItemToFIleConnectedIconMapping.Item(selectedItem)

					If connectedIcon.DefaultIcon IsNot Nothing AndAlso connectedIcon.DefaultIcon.LargeIcon IsNot Nothing Then
						' The large icon is drawn into a new 32x32 bitmap that the preview owns
						' until the next selection disposes it.
						Me.largeIconPreveiw.Image = New System.Drawing.Bitmap(32, 32)
						Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Me.largeIconPreveiw.Image)
							g.DrawIcon(connectedIcon.DefaultIcon.LargeIcon, 0, 0)
						End Using
					End If

				End If
			End If
		Catch
			Me.largeIconPreveiw.Image = Nothing
		End Try
	End Sub

	Private Sub changeIconButton_Click(sender As System.Object, e As System.EventArgs) Handles changeIconButton.Click
		Dim selectedItem As ListViewItem
		Dim connectedIcon As FileConnectedIcon

		If Me.iconsList.SelectedItems.Count() = 0 Then
			Return
		End If

		selectedItem = Me.iconsList.SelectedItems.Item(0)

		If Me.listItemToFIleConnectedIconMapping.ContainsKey(selectedItem) Then
			connectedIcon = Me.listItemToFIleConnectedIconMapping.Item(selectedItem)

			If String.IsNullOrEmpty(connectedIcon.ProgramName) Then
				MsgBox("ファイルの関連づけが作成されていないため、アイコンを設定できません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
			ElseIf Me.IsInvalidExtension(connectedIcon.Extension) Then
				MsgBox("拡張子 ." & connectedIcon.Extension & " のアイコンを変更することは出来ません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
			Else
				' The dialog is prefilled with the current icon file and index, or cleared to
				' nothing and 0 when the type has no icon.
				If connectedIcon.DefaultIcon IsNot Nothing Then
					Me.dialog.FileName = connectedIcon.DefaultIcon.FileName
					Me.dialog.IconIndex = connectedIcon.DefaultIcon.IconIndex
				Else
					Me.dialog.FileName = Nothing
					Me.dialog.IconIndex = 0
				End If
				' Only an OK result applies the choice; cancelling leaves the registry untouched.
				If Me.dialog.ShowDialog(Me)  = Windows.Forms.DialogResult.OK Then

					Me.ChangeDefaultIcon(Me.dialog.FileName, Me.dialog.IconIndex)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' ファイルと関連づけされたアイコンを変更します。
	''' </summary>
	''' <param name="fileName">変更したいアイコンを含むファイル</param>
	''' <param name="iconIndex">変更したいアイコンの使われているファイル中のインデクス番号( 0 から始まります )</param>
	Private Sub ChangeDefaultIcon( fileName As String, iconIndex As Integer)
		' Works on whatever row is selected when it is called, both from the change button and
		' from the history dialog.
		Dim selectedItem As ListViewItem
		Dim connectedIcon As FileConnectedIcon
		Dim defaultIconText As String
		Dim oldFileName As String
		Dim oldIconIndex As Integer

		' The preconditions are a non-empty file name, a selected row and a row that is in the
		' mapping; otherwise it throws.
		If String.IsNullOrEmpty( fileName ) Then
			Throw New ArgumentException("引数 fileName に Nothing ( C# では null 参照 ) および String.Empty は指定できません。", "fileName")
		End If

		If Me.iconsList.SelectedItems.Count() = 0 Then
			Throw New InvalidOperationException("リスト項目が選択されていません。アイコンの関連づけ処理を継続できません。")
		End If

		selectedItem = Me.iconsList.SelectedItems( 0 )

		If Not (Me.listItemToFIleConnectedIconMapping.ContainsKey( selectedItem ) ) Then
			Throw New InvalidOperationException("リスト項目に対応するアイコンの関連づけは初期化されていません。アイコンの関連づけ処理を継続できません。")
		End If

		connectedIcon = Me.listItemToFIleConnectedIconMapping.Item( selectedItem )
		defaultIconText = Nothing

		oldFileName = Nothing
		oldIconIndex = 0

		If connectedIcon.DefaultIcon IsNot Nothing then
			oldFileName = connectedIcon.DefaultIcon.FileName
			oldIconIndex = connectedIcon.DefaultIcon.IconIndex
		End If

		' The registry is written only when the file or the index differs. Picking the same file
		' and index does nothing and adds no history.
		If oldFileName <> fileName OrElse oldIconIndex <> iconIndex Then
			' Builds the DefaultIcon "file,index" format; for example, file "shell32.dll" with
			' index 4 becomes "shell32.dll,4".
			defaultIconText = fileName & "," & iconIndex

			' 変更が必要な場合にのみ設定を変更する。

			Dim success As Boolean = False
			Dim programKey As RegistryKey = Nothing
			Dim defaultIconKey As RegistryKey = Nothing

			Try
				' Opens the program ID key with write access. Lacking rights raises an exception,
				' which the Catch reports.
				programKey = My.Computer.Registry.ClassesRoot.OpenSubKey( connectedIcon.ProgramName, True )

				If programKey Is Nothing Then
					MsgBox("ファイルの関連づけが作成されていないため、アイコンを設定できません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
					' Exit Try still runs Finally, and success stays False, so nothing after the
					' Try changes.
					Exit Try
				End If

				defaultIconKey = programKey.OpenSubKey("DefaultIcon", True)

				If defaultIconKey Is Nothing Then
					' A program ID without a DefaultIcon subkey gets one created.
					defaultIconKey = programKey.CreateSubKey("DefaultIcon")
				End If

				If defaultIconKey Is Nothing Then
					MsgBox("ファイルに関連づけれたプログラムの情報に DefaultIcon を登録できないため、アイコンを設定できません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
					Exit Try
				End If

				defaultIconKey.SetValue( String.Empty, defaultIconText )

				' 関連づけの変更を通知する。
				NativeMethods.SHChangeNotify( NativeMethods.ShcneEventsID.SHCNE_ASSOCCHANGED, NativeMethods.ShcneFlags.SHCNF_FLUSH, IntPtr.Zero, IntPtr.Zero )

				success = True
			Catch ex As Exception
				MsgBox("レジストリの変更に失敗しました。" & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
				success = False
			Finally
				' Both keys are closed whether the write succeeded, stopped early or threw.
				If programKey IsNot Nothing Then
					programKey.Close()
					programKey = Nothing
				End If

				If defaultIconKey IsNot Nothing Then
					defaultIconKey.Close()
					defaultIconKey = Nothing
				End If
			End Try

			If success Then
				' The old image-list entry is renamed to the extension plus the current time. This
				' frees the extension key, so the new icon added below can take that key.
				selectedItem.ImageKey = Nothing
				If Me.icons.Images.ContainsKey(connectedIcon.Extension) Then
					Me.icons.Images.SetKeyName(Me.icons.Images.IndexOfKey(connectedIcon.Extension), connectedIcon.Extension & DateTime.Now().ToString())
				End If
				Me.largeIconPreveiw.Image = Nothing

				' アイコンの関連づけを変更した。
				connectedIcon.DefaultIconText = defaultIconText
				' The row and preview are rebuilt from connectedIcon after its DefaultIconText has
				' been replaced with the new text.
				If connectedIcon.DefaultIcon IsNot Nothing AndAlso connectedIcon.DefaultIcon.SmallIcon IsNot Nothing Then
					Me.icons.Images.Add(connectedIcon.Extension, connectedIcon.DefaultIcon.SmallIcon)
					selectedItem.ImageKey = connectedIcon.Extension
				End If
				If connectedIcon.DefaultIcon IsNot Nothing AndAlso connectedIcon.DefaultIcon.LargeIcon IsNot Nothing Then
					Me.largeIconPreveiw.Image = New System.Drawing.Bitmap(32, 32)
					Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Me.largeIconPreveiw.Image)
						g.DrawIcon(connectedIcon.DefaultIcon.LargeIcon, 0, 0)
					End Using
				End If

				' The previous icon and the new icon are both recorded for the extension. The data
				' is saved at once, and the history button is re-evaluated because this extension
				' now has history.
				Me.dataManager.AddHistoryItem( connectedIcon.Extension, oldFileName, oldIconIndex, False)
				Me.dataManager.AddHistoryItem( connectedIcon.Extension, connectedIcon.DefaultIcon.FileName, connectedIcon.DefaultIcon.IconIndex, True)
				Me.dataManager.Save()
				Me.RefreshHistoryButtonEnabled()
			End If
		End If
	End Sub

	''' <summary>
	''' 履歴ボタンの有効状態を更新します。
	''' </summary>
	Private Sub RefreshHistoryButtonEnabled()
		Try
			' The history button is enabled only when the selected row is mapped and dataManager
			' has entries for its extension. Any exception disables it.
			If Me.iconsList.SelectedItems.Count > 0 AndAlso Me.listItemToFIleConnectedIconMapping.ContainsKey(Me.iconsList.SelectedItems(0)) AndAlso Me.dataManager.Contains(Me.listItemToFIleConnectedIconMapping(Me.iconsList.SelectedItems(0)).Extension) Then
				Me.historyButton.Enabled = True
			Else
				Me.historyButton.Enabled = False
			End If
		Catch
			Me.historyButton.Enabled = False
		End Try
	End Sub

	''' <summary>
	''' Re-evaluates the history button whenever dataManager reports a change in its enabled state.
	''' </summary>
	Private Sub dataManager_EnabledChanged(sender As Object, e As EventArgs) Handles dataManager.EnabledChanged
		Me.RefreshHistoryButtonEnabled()
	End Sub

	Private Sub historyButton_Click(sender As Object, e As EventArgs) Handles historyButton.Click
		Dim selectedItem As ListViewItem
		Dim connectedIcon As FileConnectedIcon

		Try
			' Repeats the same test as RefreshHistoryButtonEnabled before opening the dialog.
			' Errors from the dialog or from ChangeDefaultIcon are shown as a message.
			If (Me.iconsList.SelectedItems.Count > 0 AndAlso Me.listItemToFIleConnectedIconMapping.ContainsKey(Me.iconsList.SelectedItems(0)) AndAlso Me.dataManager.Contains(Me.listItemToFIleConnectedIconMapping(Me.iconsList.SelectedItems(0)).Extension)) Then
				selectedItem = Me.iconsList.SelectedItems(0)

				Using f As New HistoryForm()
					connectedIcon = Me.listItemToFIleConnectedIconMapping(selectedItem)
					' The history stored for this extension is shown, and the chosen entry is
					' re-applied through ChangeDefaultIcon.
					f.History = Me.dataManager.DataFile.History(connectedIcon.Extension)

					If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
						Me.ChangeDefaultIcon(f.SelectedIcon.FileName, f.SelectedIcon.IconIndex)
					End If
				End Using
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
		End Try
	End Sub

	''' <summary>
	''' 変更が無効な拡張子かどうかを取得します。
	''' </summary>
	''' <param name="extension">例 exe</param>
	''' <returns>変更できない拡張子なら True 、変更できる拡張子なら False 。</returns>
	Private Function IsInvalidExtension( extension As String) As Boolean
		' The comparison is exact and case-sensitive, so only the lowercase "ico" and "exe" are
		' refused.
		Select Case extension
			Case "ico", "exe"

				Return True
			Case Else

				Return False
		End Select
	End Function

	''' <summary>
	''' リンク「表示言語を変更」クリック時の処理をします。
	''' </summary>
	Private Sub changeOption_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs ) Handles changeOption.LinkClicked
		' The chosen language replaces the current one only on OK, and it is stored in
		' My.Settings, which is saved when the form closes.
		Using f As New OptionForm()
			f.SelectedLanguage = Me.languageManager.UserLanguage

			If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				Me.Size = New System.Drawing.Size(762, 399)
				Me.languageManager.UserLanguage = f.SelectedLanguage
				My.Settings.UserLanguage = Me.languageManager.UserLanguage
			End If
		End Using
	End Sub

	''' <summary>
	''' フォームの Text プロパティの追加・変更を検知して、アプリのバージョン表記を追加します。
	''' </summary>
	''' <param name="sender">イベントを送出させたオブジェクト</param>
	''' <param name="e">イベント引数</param>
	Private Sub MainForm_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
		' Setting Me.Text inside this handler raises TextChanged again. The flag stops that nested
		' call, so the " ( ver.… )" suffix is appended once per outside change of the text.
		If Not (Me.textChangedNow) Then
			Me.textChangedNow = True
			Me.Text = Me.Text & " ( ver." & Application.ProductVersion & " )"
			Me.textChangedNow = False
		End If
	End Sub
End Class
