Namespace Global.H2.Sentaku

#Region "選択"
Public Class ItiranhyoYobidashi
    '明細選択.
    Public Function GetItiranhyoLinkMeisai(ByRef sdicPrm As Scripting.Dictionary) As Integer()
        ' Several rows can be picked. The keys of the picked rows are returned, or an empty array
        ' on cancel.
        Return ListForm.Run("明細選択", sdicPrm, True)
    End Function

    '代価選択.
    Public Function GetTankaTyosei(ByRef sdicPrm As Scripting.Dictionary) As Integer
        ' Only one row can be picked. FirstOrDefault turns cancel or no pick into 0, so a key of 0
        ' can't be told apart from no choice.
        Return ListForm.Run("代価選択", sdicPrm, False).FirstOrDefault()
    End Function

    '経費選択.
    Public Function GetKeihiTyosei(ByRef sdicPrm As Scripting.Dictionary) As Integer
        Return ListForm.Run("経費選択", sdicPrm, False).FirstOrDefault()
    End Function
End Class
#End Region

End Namespace
