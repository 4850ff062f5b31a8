' Declares a contract for types that load and save themselves through XML streams.
Imports System.Xml

Namespace Files
Public Interface IXmlData
    Sub Read(reader As XmlReader)
    Sub Write(writer As XmlWriter)
End Interface
End Namespace
