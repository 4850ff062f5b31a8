'拡張子に対する既定値のアイコン
' 既定値のアイコンの拡張子は変えることができないため読み取り専用とする
Public Class FileConnectedIcon
    Implements IDisposable

    ''' <summary>
    ''' Set after the first Dispose so that later calls skip releasing the icon.
    ''' </summary>
    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The icon is released only when disposing is True; with False, no managed objects are
        ' touched.
        If Not Me.disposedValue Then
            If disposing Then
                '既定値のアイコンの破棄
                If defaultIconValue IsNot Nothing Then
                    defaultIconValue.Dispose()
                    defaultIconValue = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    'コンストラクタ
    Public Sub New(ByVal [extension] As String)
        ' The extension must be non-empty and given without its leading dot, for example "txt"
        ' rather than ".txt"; it cannot change after construction.
        If String.IsNullOrEmpty([extension]) Then
            Throw New ArgumentException("引数 extension に Nothing ( C# では null 参照 ) および String.Empty は指定できません。", "extension")
        End If

        If [extension].StartsWith(".") Then
            Throw New ArgumentException("拡張子は ""."" を含みません。", "extension")
        End If

        Me.extensionValue = [extension]
    End Sub

    'プロパティ
    Private extensionValue As String

    '拡張子
    Public ReadOnly Property Extension As String
        Get
            Return Me.extensionValue
        End Get
    End Property

    'プログラム名
    Private programNameValue As String
    Public Property ProgramName As String
        Get
            Return programNameValue
        End Get
        Set(ByVal value As String)
            programNameValue = value
        End Set
    End Property

    'プログラムの説明
    Private programExplanationValue As String
    Public Property ProgramExplanation As String
        Get
            Return programExplanationValue
        End Get
        Set(ByVal value As String)
            programExplanationValue = value
        End Set
    End Property

    'デフォルトアイコンテキスト
    Private defualtIconTextValue As String

    Public Property DefaultIconText As String
        Get
            Return defualtIconTextValue
        End Get
        Set(ByVal value As String)
            ' Assigning the same text keeps the current icon instead of rebuilding it.
            If Me.defualtIconTextValue = value Then
                Return
            End If

            ' The old icon is disposed before the text changes, so an empty or Nothing value
            ' leaves DefaultIcon as Nothing.
            If Me.defaultIconValue IsNot Nothing Then
                Me.defaultIconValue.Dispose()
                Me.defaultIconValue = Nothing
            End If
            Me.defualtIconTextValue = value

            '書式は "<ファイル名>,<アイコンインデックス>" もしくは "<ファイル名>"
            If Not String.IsNullOrEmpty(value) Then
                ' "icons.dll,3" splits into file "icons.dll" and index 3. "icons.dll" alone, or
                ' "icons.dll,x", gives index 0, because the index starts at 0 and TryParse also
                ' yields 0 on failure; text after a second comma is ignored.
                Dim splits As String() = value.Split(New Char() {","c})
                Dim defaultIconFileName As String = splits(0)
                Dim defaultIconIndex As Integer
                If splits.Length >= 2 AndAlso _
                    Integer.TryParse(splits(1), defaultIconIndex) = False Then
                    defaultIconIndex = 0
                End If
                'フォルダパスを含む場合でも情報を保つため、そのまま設定する
                Me.defaultIconValue = New LargeSmallIcon(defaultIconFileName, defaultIconIndex)
            End If
        End Set
    End Property

    Private defaultIconValue As LargeSmallIcon
    Public ReadOnly Property DefaultIcon As LargeSmallIcon
        Get
            Return defaultIconValue
        End Get
    End Property
End Class
