Imports System.Globalization

''' <summary>
''' プログラムがリソースを持つ表示言語を選ぶドロップダウンリストです。
''' </summary>
Public Class LanguageDropDownList
    Inherits ComboBox

    ''' <summary>
    ''' リソースを持つ表示言語のカルチャ名
    ''' </summary>
    Private Shared ReadOnly languages() As String = {"ja-JP", "en-US"}

    ''' <summary>
    ''' 表示言語を、それぞれの言語で表した名前で並べます。
    ''' </summary>
    Public Sub InitializeOriginalComponent()
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' NativeName shows each language's name written in that language, whatever the current UI
        ' language is.
        Me.DisplayMember = "NativeName"
        ' The list is cleared first, so calling this again does not add duplicate entries.
        Me.Items.Clear()

        For Each language As String In languages
            Me.Items.Add(New CultureInfo(language))
        Next
    End Sub

    ''' <summary>
    ''' 選択された言語のカルチャ名です。選択されていない時は String.Empty です。
    ''' </summary>
    Public Property SelectedLanguage As String
        Get
            If Me.SelectedItem Is Nothing Then
                Return String.Empty
            End If

            Return DirectCast(Me.SelectedItem, CultureInfo).Name
        End Get
        Set(ByVal value As String)
            ' The items hold the cultures in the same order as languages, so the array index is
            ' also the item index. An unknown name gives -1, which clears the selection. The list
            ' must be filled before this is set.
            Me.SelectedIndex = Array.IndexOf(languages, value)
        End Set
    End Property
End Class
