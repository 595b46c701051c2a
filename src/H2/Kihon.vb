Namespace Global.H2.Kihon

#Region "端数処理"
Public Class VB6_KikaiSetubi
    ''' <summary>
    ''' The parameters are edited in the grid and written back only on OK.
    ''' </summary>
    Public Function Show_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Return PrmForm.Run("端数処理", sdicPrm)
    End Function

    ' Value を HasuuKbn (0 切り捨て, 1 四捨五入, 2 切り上げ) で小数 Keta 桁に丸める.
    Public Function Calc_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' A non-numeric Value returns False and leaves Result unset.
        If Not IsNumeric(sdicPrm("Value")) Then Return False
        Dim v = CDec(sdicPrm("Value")), p = CDec(10 ^ CInt(sdicPrm("Keta"))), x = Math.Abs(v) * p
        Select Case CInt(sdicPrm("HasuuKbn"))
            ' x is never negative, so halves round away from zero once the sign is restored: Value
            ' -2.345 with Keta 2 gives 234.5, then 235, then -2.35.
            Case 1 : x = Decimal.Floor(x + 0.5D)
            Case 2 : x = Decimal.Ceiling(x)
            Case Else : x = Decimal.Truncate(x)
        End Select
        sdicPrm("Result") = Math.Sign(v) * x / p
        Return True
    End Function
End Class
#End Region

End Namespace
