' Exposes a COM-registered wrapper that forwards T400 user import and delete calls to an MDB_T400
' instance.
Imports SK.GI
Imports SK.GI.readPDF
Imports MSXML2

Imports Scripting

Namespace PDFConv_

<ComClass()> _
Public Class PDFConv_MDB_T400
    Public PDFT400 As New MDB_T400
    Public Function UserT400Import(ByRef AppPath As String, ByRef id As String) As Boolean
        Try
            Return PDFT400.UserT400Import(AppPath, id)
        Catch ex As Exception
            ' Any exception becomes a False result, so COM callers receive a Boolean instead of an
            ' error.
            Return False
        End Try
    End Function

    Public Function UserT400Delete() As Boolean
        Try
            Return PDFT400.UserT400Delete()
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

End Namespace
