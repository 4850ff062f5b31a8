Imports Net.Talnotra.FileDefaultIconChanger.Files

''' <summary>
''' アイコンの履歴から、設定するアイコンを選ぶフォームです。
''' </summary>
Public Class HistoryForm

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(sender As System.Object, e As System.EventArgs) Handles cancelAndCloseButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub historyList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles historyList.SelectedIndexChanged
        ' OK stays enabled only while at least one row is selected.
        Me.okButton.Enabled = Me.historyList.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' 一覧に表示する履歴です。
    ''' </summary>
    Private historyValue As IconHistory
    Public Property History As IconHistory
        Get
            Return Me.historyValue
        End Get
        Set(value As IconHistory)
            ' Setting the property rebuilds the whole list. The getter returns the same object
            ' that was assigned here.
            Me.historyValue = value
            Me.historyList.Items.Clear()

            ' Assigning Nothing leaves the list empty.
            If value IsNot Nothing Then
                For Each historyItem As IconHistoryItem In value
                    Dim item As New ListViewItem(historyItem.FileName)
                    item.SubItems.Add(historyItem.IconIndex.ToString())
                    item.SubItems.Add(historyItem.UpdateDate.ToString())
                    ' The row keeps a reference to the history item itself, so SelectedIcon hands
                    ' back that same object, not a copy.
                    item.Tag = historyItem
                    Me.historyList.Items.Add(item)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' 選択された履歴の項目です。選択されていない時は Nothing です。
    ''' </summary>
    Public ReadOnly Property SelectedIcon As IconHistoryItem
        Get
            If Me.historyList.SelectedItems.Count = 0 Then
                Return Nothing
            End If

            ' When several rows are selected, the first entry in SelectedItems is returned.
            Return DirectCast(Me.historyList.SelectedItems(0).Tag, IconHistoryItem)
        End Get
    End Property

End Class
