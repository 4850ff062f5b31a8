''' <summary>
''' ファイルに含まれるアイコンの大きいアイコンと小さいアイコンを保持します。
''' </summary>
Public Class LargeSmallIcon
    Implements IDisposable

    ''' <summary>
    ''' ネイティブメソッドの定義を管理します。
    ''' </summary>
    Private Class NativeMethods

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' ファイルから大きいアイコンと小さいアイコンを取り出します。
        ''' </summary>
        Public Declare Auto Function ExtractIconEx Lib "shell32.dll" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As Integer

        ''' <summary>
        ''' アイコンのハンドルを破棄します。
        ''' </summary>
        Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    End Class

    'コンストラクタ
    Public Sub New(ByVal fileName As String, ByVal iconIndex As Integer)
        ' Both handles start at zero, so the Finally block can tell which ones ExtractIconEx
        ' filled in.
        Dim largeHandle As IntPtr = IntPtr.Zero
        Dim smallHandle As IntPtr = IntPtr.Zero

        ' The file name and index are kept even when the file holds no icon.
        Me.fileNameValue = fileName
        Me.iconIndexValue = iconIndex

        Try
            ' One icon is requested at the given index. The return value is not read; success is
            ' judged by whether each handle is non-zero.
            NativeMethods.ExtractIconEx(fileName, iconIndex, largeHandle, smallHandle, 1)
            ' If copying either icon throws, the Finally block still destroys both native handles.
            Me.largeIconValue = CopyIcon(largeHandle)
            Me.smallIconValue = CopyIcon(smallHandle)
        Finally
            ' The native handles are destroyed once their copies exist, so this object holds only
            ' managed Icon instances.
            If largeHandle <> IntPtr.Zero Then
                NativeMethods.DestroyIcon(largeHandle)
            End If
            If smallHandle <> IntPtr.Zero Then
                NativeMethods.DestroyIcon(smallHandle)
            End If
        End Try
    End Sub

    ' ハンドルのアイコンを複製する ( ハンドルが無い時は Nothing )
    Private Shared Function CopyIcon(ByVal handle As IntPtr) As System.Drawing.Icon
        ' A zero handle means no icon of that size was extracted, as happens for a file with no
        ' icons; the matching property then stays Nothing.
        If handle = IntPtr.Zero Then
            Return Nothing
        End If

        ' Icon.FromHandle does not take ownership of the handle. The clone is an Icon that
        ' outlives the DestroyIcon call, and disposing the wrapper leaves the handle for the
        ' caller to destroy.
        Using handleIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(handle)
            Return DirectCast(handleIcon.Clone(), System.Drawing.Icon)
        End Using
    End Function

    'ファイル名
    Private fileNameValue As String
    Public ReadOnly Property FileName As String
        Get
            Return Me.fileNameValue
        End Get
    End Property

    'アイコンインデックス
    Private iconIndexValue As Integer
    Public ReadOnly Property IconIndex As Integer
        Get
            Return Me.iconIndexValue
        End Get
    End Property

    '大きいアイコン ( 無い時は Nothing )
    Private largeIconValue As System.Drawing.Icon
    Public ReadOnly Property LargeIcon As System.Drawing.Icon
        Get
            Return Me.largeIconValue
        End Get
    End Property

    '小さいアイコン ( 無い時は Nothing )
    Private smallIconValue As System.Drawing.Icon
    Public ReadOnly Property SmallIcon As System.Drawing.Icon
        Get
            Return Me.smallIconValue
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each field is set to Nothing after it is disposed, so a second call to Dispose does
        ' nothing.
        If Me.largeIconValue IsNot Nothing Then
            Me.largeIconValue.Dispose()
            Me.largeIconValue = Nothing
        End If
        If Me.smallIconValue IsNot Nothing Then
            Me.smallIconValue.Dispose()
            Me.smallIconValue = Nothing
        End If
    End Sub
End Class
