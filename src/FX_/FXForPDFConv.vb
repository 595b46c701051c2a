' Exposes two COM-registered classes that forward each call to a DataOperator_G2 or
' DataOperator_GI instance in a public field. They pass the XML document, the parameter dictionary
' and the optional output file name through unchanged, and return the inner Boolean result.
Imports MSXML2
Imports Scripting
Imports FX


Namespace FX_
<ComClass()> _
Public Class FX_DataOperator_G2
    Public G2 As New DataOperator_G2

    Public Function DataGetVB6(ByRef xmlD As DOMDocument, ByRef sdicPrm As Dictionary) As Boolean
        Try
            Return G2.DataGetVB6(xmlD, sdicPrm)
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace, so callers see
            ' the inner failure unchanged; every method here follows this pattern.
            Throw
        End Try
    End Function

End Class

<ComClass()> _
Public Class FX_DataOperator_GI
    Public GI As New DataOperator_GI

    Public Function DataGetVB6(ByRef xmlD As DOMDocument, ByRef sdicPrm As Dictionary) As Boolean
        Try
            Return GI.DataGetVB6(xmlD, sdicPrm)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function Encrypt_KSDXFileVB6(ByVal xmldoc As DOMDocument, Optional ByRef outputfileName As String = "") As Boolean
        Try
            Return GI.Encrypt_KSDXFileVB6(xmldoc, outputfileName)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function Encrypt_TOMFileVB6(ByVal xmldoc As DOMDocument, Optional ByRef outputfileName As String = "") As Boolean
        Try
            Return GI.Encrypt_TOMFileVB6(xmldoc, outputfileName)
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class

End Namespace
