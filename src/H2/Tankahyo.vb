Namespace Global.H2.Tankahyo

#Region "代価表作成"
Public Class H2_SP_Yobidashi
    Public Function Renkei(ByRef strMode As String, ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' The mode ends the title, so "新規" gives "代価表作成 新規"; strMode itself is not changed.
        Return PrmForm.Run("代価表作成 " & strMode, sdicPrm)
    End Function
End Class
#End Region

End Namespace
