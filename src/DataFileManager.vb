' Manages the single XML data file that stores icon history. Initialize works out the data folder,
' the data file and an optional schema path, then turns the manager on. LoadOrCreateNew loads the
' file or starts an empty DataFile, AddHistoryItem and Contains work on that copy in memory, and
' Save writes it back. The Enabled flag gates all of this: it starts False, and only Initialize
' sets it True. Any later failure turns it off through SetEnabledIsFalse, after which loading only
' shows a message and Save and AddHistoryItem return at once; every change of the flag raises
' EnabledChanged.
Imports System.IO

Imports Net.Talnotra.FileDefaultIconChanger.Files

' データファイル ( XMLファイル ) の管理を行う
Public Class DataFileManager

    '有効か否かを表す値
    Private enabledValue As Boolean

    ' Enabled プロパティ が変化した時に発生するイベント
    Public Event EnabledChanged As EventHandler(Of EventArgs)

    ' EnabledChanged イベントを発生させる
    Protected Sub OnEnabledChanged(Optional ByVal e As EventArgs = Nothing)
        ' Handlers always receive a non-null argument, because every caller in this class passes
        ' Nothing.
        If e Is Nothing Then
            e = EventArgs.Empty
        End If

        RaiseEvent EnabledChanged(Me, e)
    End Sub

    '有効でない理由
    Private enabledFalseReasonValue As String

    '有効か否か ReadOnly Property
    Public ReadOnly Property Enabled As Boolean
        Get
            Return enabledValue
        End Get
    End Property

    '有効を強制的に False ( 無効 ) にするメソッド
    Public Sub SetEnabledIsFalse(ByVal reason As String)
        ' Only the first failure is recorded: once disabled, later reasons are ignored, and
        ' EnabledChanged is raised only on the change from enabled to disabled.
        If enabledValue = False Then
            Return
        End If

        '無効にする
        Me.enabledValue = False
        Me.enabledFalseReasonValue = reason

        Me.OnEnabledChanged(Nothing)
    End Sub

    '有効でない理由 ( ReadOnly )
    Public ReadOnly Property EnabledFalseReason As String
        Get
            ' Callers get String.Empty rather than Nothing, both before any failure and after a
            ' successful Initialize clears the reason.
            If String.IsNullOrEmpty(Me.enabledFalseReasonValue) Then
                Return String.Empty
            End If

            Return Me.enabledFalseReasonValue
        End Get
    End Property

    'データファイル
    Private dataFileValue As DataFile
    Public ReadOnly Property DataFile As DataFile
        Get
            Return Me.dataFileValue
        End Get
    End Property

    'データフォルダ名
    Private folderNameValue As String
    Public ReadOnly Property FolderName As String
        Get
            Return Me.folderNameValue
        End Get
    End Property

    'データファイル名
    Private fileNameValue As String
    Public ReadOnly Property FileName As String
        Get
            Return Me.fileNameValue
        End Get
    End Property

    'スキーマファイル ( XSD ) のファイル名
    Private schemaFileNameValue As String
    Public ReadOnly Property SchemaFileName As String
        Get
            Return Me.schemaFileNameValue
        End Get
    End Property


    ' 初期化作業を行う
    Public Sub Initialize()
        ' Once enabled, repeated calls do nothing, so paths are computed and the event is raised
        ' only once per successful initialization.
        If Me.enabledValue Then
            Return
        End If

        Try
            'データフォルダ名 ( \Talnotra.net\FileDefaultIconChanger )
            Me.folderNameValue = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & _
                                  Path.DirectorySeparatorChar & "Talnotra.net" & Path.DirectorySeparatorChar & "FileDefaultIconChanger"

            'データファイル名 ( \Talnotra.net\FileDefaultIconChanger\data.xml )
            Me.fileNameValue = Me.folderNameValue & Path.DirectorySeparatorChar & "data.xml"

            '実行ファイルの場所を調べる
            Dim executablePath As String = Path.GetDirectoryName( _
                                            System.Windows.Forms.Application.ExecutablePath)

            'スキーマファイル名
            ' ( <実行ファイルの存在するフォルダ>\Files\FileDefaultIconChangerDataFile.xsd )
            Me.schemaFileNameValue = executablePath & Path.DirectorySeparatorChar & _
                                     "Files" & Path.DirectorySeparatorChar & "FileDefaultIconChangerDataFile.xsd"

            'フォルダが存在しない時にはフォルダを作成する
            If Directory.Exists(Me.folderNameValue) = False Then
                Directory.CreateDirectory(Me.folderNameValue)
            End If

            'スキーマファイルが存在しない時にはスキーマファイルを指定しない
            If File.Exists(Me.schemaFileNameValue) = False Then
                ' An empty schema name makes DataFile.FromFile skip schema validation, so a
                ' missing schema file turns off validation but does not stop loading.
                Me.schemaFileNameValue = String.Empty
            End If

            'ファイルは初期化ができたとして True
            Me.enabledValue = True
            Me.enabledFalseReasonValue = Nothing

            Me.OnEnabledChanged(Nothing)
        Catch ex As Exception
            ' A failure while building paths or creating the folder leaves the manager disabled
            ' with the exception message appended to the reason, and listeners are notified even
            ' if it was already disabled.
            Me.enabledValue = False
            Me.enabledFalseReasonValue = "データファイルを初期化できません。" & ex.Message
            Me.OnEnabledChanged(Nothing)
        End Try
    End Sub

    '読み込みもしくは新規作成を行う
    Public Sub LoadOrCreateNew()
        ' Needs a successful Initialize first; otherwise only a message is shown and DataFile
        ' keeps its previous value, which is Nothing on the first call.
        If Me.enabledValue = False Then
            MsgBox("履歴を使用できません。データファイルを使用できません。" & Me.enabledFalseReasonValue, MsgBoxStyle.Critical, "データロード失敗")
            Return
        End If

        ' Whichever branch creates the data, the product version is then overwritten with the
        ' running application's, so the next Save records the current version rather than the one
        ' read from disk.
        If File.Exists(Me.fileNameValue) Then
            '既に存在した場合にはデータをロードする

            Try
                ' The schema is applied only if Initialize found the schema file; a parse or
                ' validation error disables the manager, and DataFile keeps its previous value.
                Me.dataFileValue = Net.Talnotra.FileDefaultIconChanger.Files.DataFile.FromFile(Me.fileNameValue, Me.schemaFileNameValue)
            Catch ex As Exception
                Me.SetEnabledIsFalse("データファイルの読み込みが出来ません。" & ex.Message)
                MsgBox("履歴を使用できません。" & Me.enabledFalseReasonValue, MsgBoxStyle.Critical, "データロード失敗")
                Me.enabledValue = False
                Return
            End Try
        Else
            '存在しなかった場合には新規作成する
            Me.dataFileValue = New DataFile()
        End If

        '製品バージョンの設定
        Me.dataFileValue.ProductVersion = New Version(System.Windows.Forms.Application.ProductVersion)
    End Sub

    ''' <summary>
    ''' Writes DataFile to the path set by Initialize and relies on LoadOrCreateNew having created
    ''' it; any exception from the write disables further history use and is reported in a message.
    ''' </summary>
    Public Sub Save()
        If Me.enabledValue = False Then
            Return
        End If

        Try
            Me.dataFileValue.Save(Me.fileNameValue)
        Catch ex As Exception
            Me.SetEnabledIsFalse("データファイルの保存が出来ません。" & ex.Message)
            MsgBox("履歴を使用できません。" & Me.enabledFalseReasonValue, MsgBoxStyle.Critical, "データ保存失敗")
            Return
        End Try
    End Sub

    '履歴に項目を追加する
    ' extension : 対象の拡張子
    ' fileName  : 対象のファイル名
    ' iconIndex : 対象のアイコンインデックス
    ' updateIfExists : 既に登録されていた時に日付を更新するかどうか
    Public Sub AddHistoryItem(ByVal extension As String, ByVal fileName As String, ByVal iconIndex As Integer, Optional ByVal updateIfExists As Boolean = False)
        If Me.enabledValue = False Then
            Return
        End If

        Try
            Dim iconHistoryValue As IconHistory

            '対象の拡張子が登録されていない時には新規登録を行う
            If Me.dataFileValue.History.ContainsKey(extension) = False Then
                iconHistoryValue = New IconHistory()
                iconHistoryValue.Extension = extension
                Me.dataFileValue.History.Add(extension, iconHistoryValue)
            Else
                iconHistoryValue = Me.dataFileValue.History(extension)
            End If

            '既に同じものが登録されているかどうかを調べる
            Dim existsValue As Boolean = False

            '既に登録されているものには登録を行わず、更に日付を更新する
            For Each item As IconHistoryItem In iconHistoryValue
                ' An item counts as a duplicate only when both file name and icon index match. For
                ' example, adding ("a.dll", 3) when only ("a.dll", 2) exists creates a new item,
                ' while adding ("a.dll", 3) again only refreshes UpdateDate if updateIfExists is
                ' True.
                If item.FileName = fileName AndAlso item.IconIndex = iconIndex Then
                    existsValue = True
                    If updateIfExists Then
                        item.UpdateDate = DateTime.Now
                    End If
                    Exit For
                End If
            Next

            '未登録の場合には追加する
            If existsValue = False Then
                Dim item As New IconHistoryItem()
                item.FileName = fileName
                item.IconIndex = iconIndex
                item.UpdateDate = DateTime.Now

                Me.dataFileValue.History(extension).Add(item)
            End If
        Catch ex As Exception
            ' Errors from the history structures disable the manager in the same way that load and
            ' save errors do.
            Me.SetEnabledIsFalse("履歴データの更新が出来ません。" & ex.Message)
            MsgBox("履歴を使用できません。" & Me.enabledFalseReasonValue, MsgBoxStyle.Critical, "履歴更新失敗")
            Return
        End Try
    End Sub

    '指定された拡張子に対する履歴が存在するかどうかを判定する
    Public Function Contains(ByVal extension As String) As Boolean
        ' Returns False instead of throwing when the manager is disabled or nothing has been
        ' loaded yet, so it can be asked before LoadOrCreateNew has run.
        If Me.enabledValue = False OrElse Me.dataFileValue Is Nothing OrElse _
            Me.dataFileValue.History Is Nothing OrElse _
            Me.dataFileValue.History.ContainsKey(extension) = False Then

            Return False
        End If

        Return True
    End Function

End Class
