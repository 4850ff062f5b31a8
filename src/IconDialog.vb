''' <summary>
''' アイコンを含むファイルとアイコンのインデックスを選ぶダイアログです。
''' </summary>
Public Class IconDialog

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(sender As System.Object, e As System.EventArgs) Handles cancelAndCloseButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub browseButton_Click(sender As System.Object, e As System.EventArgs) Handles browseButton.Click
        ' The open dialog is seeded with the current text, so browsing starts from the file
        ' already chosen.
        Me.openIconFileDialog.FileName = Me.fileNameBox.Text

        ' Only an OK result replaces the text; cancelling keeps the file name as it was. The new
        ' text raises TextChanged, which updates the OK button.
        If Me.openIconFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Me.fileNameBox.Text = Me.openIconFileDialog.FileName
        End If
    End Sub

    Private Sub fileNameBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles fileNameBox.TextChanged
        ' An empty file name cannot be set as an icon.
        Me.okButton.Enabled = Me.fileNameBox.Text.Length > 0
    End Sub

    ''' <summary>
    ''' アイコンを含むファイル名です。
    ''' </summary>
    Public Property FileName As String
        Get
            ' The value is whatever the text box holds, including a hand-typed path; no check is
            ' made here that the file exists.
            Return Me.fileNameBox.Text
        End Get
        Set(value As String)
            Me.fileNameBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' ファイル中のアイコンのインデックスです。
    ''' </summary>
    Public Property IconIndex As Integer
        Get
            ' The index comes from the numeric box's value, converted with CInt.
            Return CInt(Me.iconIndexBox.Value)
        End Get
        Set(value As Integer)
            Me.iconIndexBox.Value = value
        End Set
    End Property

End Class
