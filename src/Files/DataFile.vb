' Holds the contents of the history data file in memory and converts it to and from XML; the
' contents are the product version, the file format version and a dictionary of IconHistory
' entries keyed by extension. FromFile creates an XmlReader, optionally validating against a
' schema, and hands it to Read. Read walks the document element and builds each IconHistory from
' its element, while Write produces the same structure in the namespace that FromFile registers
' the schema under. Save wraps Write with a timestamped backup of the previous file, which is
' restored if writing fails, and Clone copies the histories into a separate instance.
Imports System.Xml
Imports System.IO

Namespace Files
    ' データファイル (data.xml) の定義クラス
    <Serializable()> _
    Public Class DataFile
        Implements System.ICloneable
        Implements IXmlData

        'コンストラクタ
        Public Sub New()
            'ProductVersion 値を設定しておかないと、XSD Validate 処理で エラー となる。
            productVersionValue = New Version()
        End Sub

        '複製する
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Only ProductVersion and the histories are copied, each history through its own
            ' Clone, so editing the copy leaves this instance unchanged; the copy's FileVersion
            ' keeps the field default of 1.0.0.0.
            Dim result As New DataFile()

            '値を複製する
            result.productVersionValue = DirectCast(Me.productVersionValue.Clone(), Version)

            '履歴を複製する
            For Each pair As KeyValuePair(Of String, IconHistory) In Me.historyValue
                result.historyValue.Add(pair.Key, DirectCast(pair.Value.Clone(), IconHistory))
            Next

            Return result
        End Function

        Public Sub Read(ByVal reader As System.Xml.XmlReader) Implements IXmlData.Read
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' The first Read moves onto the first node of the document and Skip moves past it, so
            ' the loop starts near the document element.
            reader.Read()  'start document
            reader.Skip()  'whitespace
            'ドキュメント(末尾)に達するまで、ループする
            While reader.EOF = False
                reader.Skip()  'whitespace

                ' Only the element named FileDefaultIconChangerDataFile is interpreted; the Skip
                ' at the top of the loop steps over other nodes.
                If reader.Name = "FileDefaultIconChangerDataFile" Then    'document element の場合
                    Dim documentElementReader As XmlReader

                    'XMLドキュメント バージョン情報
                    Dim fileVersion As String = reader.GetAttribute("fileVersion")
                    If Not String.IsNullOrEmpty(fileVersion) Then
                        fileVersionValue = New Version(fileVersion)
                    End If

                    ' The subtree reader confines reading to the document element and its
                    ' descendants, so the inner loops cannot run past its end tag.
                    documentElementReader = reader.ReadSubtree()

                    documentElementReader.ReadStartElement("FileDefaultIconChangerDataFile")

                    While documentElementReader.EOF = False
                        If documentElementReader.Name = "Application" Then 'Application 要素の場合
                            ' IsEmptyElement must be read before ReadStartElement moves the
                            ' reader. A self-closing Application element has no end tag to
                            ' consume, and a non-empty one is expected to hold nothing before its
                            ' end tag.
                            Dim isEmptyElement As Boolean = documentElementReader.IsEmptyElement

                            'アプリケーションバージョン情報
                            productVersionValue = New Version(documentElementReader.GetAttribute("productVersion"))

                            documentElementReader.ReadStartElement("Application")

                            If isEmptyElement Then
                            Else
                                'Application 要素の終了タグを読み込む
                                documentElementReader.ReadEndElement()
                            End If
                        ElseIf documentElementReader.Name = "IconHistories" Then 'IconHistories 要素の場合
                            Dim iconHistoriesElementReader As XmlReader
                            Dim isEmptyElement As Boolean = documentElementReader.IsEmptyElement

                            iconHistoriesElementReader = documentElementReader.ReadSubtree()
                            iconHistoriesElementReader.ReadStartElement("IconHistories")

                            While iconHistoriesElementReader.EOF = False
                                If iconHistoriesElementReader.Name = "IconHistory" Then 'IconHistory 要素の場合
                                    ' A history element that fails to parse is dropped and loading
                                    ' goes on. Entries that parse are added by their Extension,
                                    ' and two entries with the same extension make Add throw.
                                    Dim iconHistoryData As IconHistory
                                    Try
                                        'データ取得する
                                        iconHistoryData = New IconHistory(iconHistoriesElementReader)
                                    Catch
                                        iconHistoryData = Nothing
                                    End Try

                                    If iconHistoryData IsNot Nothing Then
                                        Me.History.Add(iconHistoryData.Extension, iconHistoryData)
                                    End If
                                Else
                                    ' Unknown children of IconHistories are skipped together with
                                    ' their contents.
                                    iconHistoriesElementReader.Skip()
                                End If
                            End While

                            If isEmptyElement Then
                                '空の要素の場合は終了タグが存在しないので
                                '単に ReadStartElement("IconHistories") を呼び出す場合と意味が異なる
                                documentElementReader.ReadStartElement("IconHistories")
                                ' Both branches leave the loop over the document element's
                                ' children, so elements after IconHistories are not read.
                                Exit While
                            Else
                                documentElementReader.ReadEndElement()
                                Exit While
                            End If
                        Else
                            ' Children other than Application and IconHistories are skipped
                            ' together with their contents.
                            documentElementReader.Skip()
                        End If
                    End While

                    reader.ReadEndElement()
                End If
            End While
        End Sub

        Public Sub Write(ByVal writer As System.Xml.XmlWriter) Implements IXmlData.Write
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartDocument()

            ' The document element uses the same namespace that FromFile registers the schema
            ' under.
            writer.WriteStartElement("FileDefaultIconChangerDataFile", "http://talnotra.net/xsd/FileDefaultIconChangerDataFile.xsd")

            writer.WriteAttributeString("fileVersion", fileVersionValue.ToString())

            writer.WriteStartElement("Application")
            writer.WriteAttributeString("productVersion", productVersionValue.ToString())
            writer.WriteEndElement()

            writer.WriteStartElement("IconHistories")
            ' Each history writes its own element, in the dictionary's enumeration order.
            For Each pair As KeyValuePair(Of String, IconHistory) In historyValue
                pair.Value.Write(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteEndDocument()
        End Sub

        'プロパティ

        Private productVersionValue As Version
        Public Property ProductVersion As Version
            Get
                Return Me.productVersionValue
            End Get
            Set(ByVal value As Version)
                Me.productVersionValue = value
            End Set
        End Property

        'データファイルの ファイルフォーマットバージョン
        Private fileVersionValue As Version = New Version(1, 0, 0, 0)
        Public Property FileVersion As Version
            Get
                Return Me.fileVersionValue
            End Get
            Set(ByVal value As Version)
                Me.fileVersionValue = value
            End Set
        End Property

        '履歴
        Private historyValue As Dictionary(Of String, IconHistory) = New Dictionary(Of String, IconHistory)()
        ''' <summary>
        ''' The setter is private, so callers change entries in place but cannot replace the
        ''' dictionary itself.
        ''' </summary>
        Public Property History As Dictionary(Of String, IconHistory)
            Get
                Return Me.historyValue
            End Get
            Private Set(ByVal value As Dictionary(Of String, IconHistory))
                Me.historyValue = value
            End Set
        End Property

        'メソッド

        Public Shared Function FromFile(ByVal fileName As String, Optional ByVal xsdFileName As String = Nothing) As DataFile
            ' Both files are checked before opening, so the exception names the argument that is
            ' wrong; a missing schema is an error only when a schema name is given.
            If String.IsNullOrEmpty(fileName) Then
                Throw New ArgumentException("引数 fileName に Nothing ( C# では null 参照 ) および String.Empty は指定できません。", "fileName")
            End If

            If File.Exists(fileName) = False Then
                Throw New ArgumentException("データファイルが見つかりません。", "fileName")
            End If

            If String.IsNullOrEmpty(xsdFileName) = False Then
                If File.Exists(xsdFileName) = False Then
                    Throw New ArgumentException("スキーマファイル ( XSDファイル ) が見つかりません。", "xsdFileName")
                End If
            End If

            Dim result As DataFile
            Dim settings As XmlReaderSettings = New XmlReaderSettings()

            ' Without a schema the reader does not validate. With one, validation errors are
            ' raised as exceptions while Read pulls nodes, and they leave FromFile without a
            ' result.
            If String.IsNullOrEmpty(xsdFileName) = False Then
                settings.Schemas.Add("http://talnotra.net/xsd/FileDefaultIconChangerDataFile.xsd", xsdFileName)
                settings.ValidationType = ValidationType.Schema
            End If

            Using xreader As XmlReader = System.Xml.XmlReader.Create(fileName, settings)
                result = New DataFile()
                result.Read(xreader)
            End Using

            Return result
        End Function

        'データファイルを保存する
        Public Sub Save(ByVal fileName As String)
            If String.IsNullOrEmpty(fileName) Then
                Throw New ArgumentException("引数 fileName に Nothing ( C# では null 参照 ) および String.Empty は指定できません。", "fileName")
            End If

            Dim backupFileName As String = Nothing

            If File.Exists(fileName) Then
                'ファイルが既に存在している時にはバックアップを作成し、削除する
                Try
                    ' The old file is renamed to its own name followed by a _yyyyMMdd_HHmmss
                    ' timestamp and ".backup". If the rename fails, the old file is deleted
                    ' instead, leaving nothing to restore.
                    backupFileName = fileName & DateTime.Now.ToString("_yyyyMMdd_HHmmss") & ".backup"
                    File.Move(fileName, backupFileName)
                Catch
                    backupFileName = Nothing
                    File.Delete(fileName)
                End Try
            End If

            'ファイルの保存を行う
            Try
                Dim settings As New XmlWriterSettings()
                settings.Indent = True

                ' End Using disposes the writer, so the file is closed before the backup is
                ' deleted or moved back.
                Using result As XmlWriter = XmlWriter.Create(fileName, settings)
                    Me.Write(result)
                    result.Flush()
                    result.Close()
                End Using

                'バックアップファイルの削除を行う
                Try
                    ' The backup is deleted only after the new file has been written completely,
                    ' and failing to delete it does not fail the save.
                    If (String.IsNullOrEmpty(backupFileName) = False) Then
                        File.Delete(backupFileName)
                    End If
                Catch
                    '削除に失敗したら 何もしない
                End Try
            Catch
                '例外が発生した時にはバックアップを復元する
                Try
                    ' The partly written file is deleted first, or the move fails. Restore failures
                    ' are swallowed so the original exception from the write is the one rethrown.
                    If String.IsNullOrEmpty(backupFileName) = False Then
                        File.Delete(fileName)
                        File.Move(backupFileName, fileName)
                    End If
                Catch
                    '復元出来ない可能性もある。
                End Try

                '例外を再スロー
                Throw
            End Try

        End Sub
    End Class
End Namespace
