' Stand-in for MSXML2.DOMDocument (Microsoft XML Core Services): .NET's XmlDocument does the work,
' and VB's case-blind names let loadXML, documentElement, createElement, ... reach its members.
Namespace MSXML2
Public Class DOMDocument
    Inherits System.Xml.XmlDocument
End Class
End Namespace
