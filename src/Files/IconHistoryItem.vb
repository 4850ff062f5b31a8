Imports System.Xml

Namespace Files
    ' 履歴の項目 ( アイコンのファイル名とインデックス、更新日時 ) の定義クラス
    <Serializable()> _
    Public Class IconHistoryItem
        Implements System.ICloneable
        Implements IXmlData

        '複製する
        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is enough to give an independent item here: the String field is
            ' immutable and the other two fields are value types.
            Return Me.MemberwiseClone()
        End Function

        ' The reader stands on an IconHistoryItem element and is left after it.
        Public Sub Read(ByVal reader As System.Xml.XmlReader) Implements IXmlData.Read
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' A missing fileName attribute gives Nothing, as written for a type that had no icon.
            fileNameValue = reader.GetAttribute("fileName")
            ' Both iconIndex and updateDate are read from every element, and Write always emits
            ' both of them.
            iconIndexValue = XmlConvert.ToInt32(reader.GetAttribute("iconIndex"))
            ' RoundtripKind keeps the DateTimeKind that Write recorded, so a Local or Utc date
            ' reads back with the same kind and compares equal to the original.
            updateDateValue = XmlConvert.ToDateTime(reader.GetAttribute("updateDate"), XmlDateTimeSerializationMode.RoundtripKind)

            ' All attributes must be read before this call. Skip then moves past the whole
            ' element, including any content, and leaves the reader on the next node for the
            ' caller's loop.
            reader.Skip()
        End Sub

        Public Sub Write(ByVal writer As System.Xml.XmlWriter) Implements IXmlData.Write
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement("IconHistoryItem")
            ' The attribute is left out when the file name is Nothing, so Read gives back Nothing
            ' rather than an empty string.
            If fileNameValue IsNot Nothing Then
                writer.WriteAttributeString("fileName", fileNameValue)
            End If
            ' The index is written as a plain signed integer, so a negative index is stored as is.
            writer.WriteAttributeString("iconIndex", XmlConvert.ToString(iconIndexValue))
            writer.WriteAttributeString("updateDate", XmlConvert.ToString(updateDateValue, XmlDateTimeSerializationMode.RoundtripKind))
            writer.WriteEndElement()
        End Sub

        'プロパティ

        'アイコンを含むファイル名
        Private fileNameValue As String
        Public Property FileName As String
            Get
                Return Me.fileNameValue
            End Get
            Set(ByVal value As String)
                Me.fileNameValue = value
            End Set
        End Property

        'アイコンインデックス
        Private iconIndexValue As Integer
        Public Property IconIndex As Integer
            Get
                Return Me.iconIndexValue
            End Get
            Set(ByVal value As Integer)
                Me.iconIndexValue = value
            End Set
        End Property

        '更新日時
        Private updateDateValue As DateTime
        Public Property UpdateDate As DateTime
            Get
                Return Me.updateDateValue
            End Get
            Set(ByVal value As DateTime)
                Me.updateDateValue = value
            End Set
        End Property
    End Class
End Namespace
