Imports System.Xml

Namespace Files
    ' 一つの拡張子に対するアイコンの履歴の定義クラス
    <Serializable()> _
    Public Class IconHistory
        Inherits List(Of IconHistoryItem)
        Implements System.ICloneable
        Implements IXmlData

        'コンストラクタ
        Public Sub New()
        End Sub

        ' The reader stands on an IconHistory element and is left after it.
        Public Sub New(ByVal reader As XmlReader)
            Me.Read(reader)
        End Sub

        '複製する
        Public Function Clone() As Object Implements ICloneable.Clone
            ' The copy gets the same extension and a clone of each item, so changing an item in
            ' the copy never changes an item in this history.
            Dim result As New IconHistory()

            result.extensionValue = Me.extensionValue

            '項目を複製する
            For Each item As IconHistoryItem In Me
                result.Add(DirectCast(item.Clone(), IconHistoryItem))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Items read are added after any items the list already holds. The constructor that takes
        ''' a reader starts from an empty list, so there the list matches the file.
        ''' </summary>
        Public Sub Read(ByVal reader As System.Xml.XmlReader) Implements IXmlData.Read
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' IsEmptyElement must be taken before ReadStartElement moves past the start tag. An
            ' empty IconHistory element has no end tag, so ReadEndElement is called only in the
            ' other branch.
            Dim isEmptyElement As Boolean = reader.IsEmptyElement

            ' The attribute is read while the reader still stands on the start tag. If the
            ' attribute is missing, the extension is left as Nothing.
            extensionValue = reader.GetAttribute("extension")

            reader.ReadStartElement("IconHistory")

            If isEmptyElement Then
            Else
                'IconHistoryItem 要素を読み込む
                While reader.MoveToContent() = XmlNodeType.Element
                    ' Child elements with any other name are skipped whole, so they do not stop
                    ' the loop. MoveToContent passes over whitespace and comments, and the loop
                    ' ends when it reaches the end tag.
                    If reader.Name = "IconHistoryItem" Then
                        Dim item As New IconHistoryItem()
                        item.Read(reader)
                        Me.Add(item)
                    Else
                        reader.Skip()
                    End If
                End While

                'IconHistory 要素の終了タグを読み込む
                reader.ReadEndElement()
            End If
        End Sub

        Public Sub Write(ByVal writer As System.Xml.XmlWriter) Implements IXmlData.Write
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement("IconHistory")
            writer.WriteAttributeString("extension", extensionValue)
            ' Items are written in list order, and Read adds them back in that same order, so the
            ' order of the history survives a save.
            For Each item As IconHistoryItem In Me
                item.Write(writer)
            Next
            writer.WriteEndElement()
        End Sub

        'プロパティ

        '拡張子
        Private extensionValue As String
        Public Property Extension As String
            Get
                Return Me.extensionValue
            End Get
            Set(ByVal value As String)
                Me.extensionValue = value
            End Set
        End Property
    End Class
End Namespace
