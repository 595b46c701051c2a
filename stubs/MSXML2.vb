' Stand-in for MSXML's DOMDocument: XmlDocument, whose members VB's case-blind names reach (loadXML, ...).
Namespace MSXML2
Public Class DOMDocument
    Inherits System.Xml.XmlDocument
End Class
End Namespace
