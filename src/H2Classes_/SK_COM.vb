' Exposes COM-callable wrapper classes marked ComClass, so COM clients receive generated class
' interfaces. Each wrapper builds its inner objects in a parameterless constructor and forwards
' every public method to one of them, returning that object's result unchanged. Parameters are
' declared ByRef, so if an inner method replaces a Scripting.Dictionary reference or a string, the
' new value flows back to the COM caller. Exceptions are rethrown untouched, and COM interop
' reports them to the caller as a failing HRESULT.
Imports System.Runtime.InteropServices
Imports SkInterface_GI_1_1_21.H2Classes_
Imports SkInterface_GI_1_1_21.H2_
Namespace H2Classes_

#Region "クラス"

    '○ WebKen.
    <ComClass()> _
    Public Class H2Classes_WebKen
        'クラスを生成する.
        Public WebKen As H2Classes.WebKen.WebKensetuBukka

        ''' <summary>
        ''' COM activation needs this public parameterless constructor. One inner object is created
        ''' per wrapper instance and shared by all of its methods.
        ''' </summary>
        Sub New()
            ' WebKenのオブジェクトを生成.
            WebKen = New H2Classes.WebKen.WebKensetuBukka()
        End Sub
#Region "Func_ePass1000Chk"  '2009.01.23
        Public Function ePass1000Chk() As Boolean

            ' The bare Throw rethrows the same exception object, keeping its stack trace. The
            ' Catch adds no handling of its own.
            Try
                Return WebKen.ePass1000Chk
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region

#Region "Get_ePass_HashKey"  '2009.01.23
        Public Function Get_ePass_HashKey() As String

            Try
                Return WebKen.Get_ePass_HashKey
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region

#Region "Get_ePass_SerialNumber"  '2009.01.23
        Public Function Get_ePass_SerialNumber() As String


            Try
                Return WebKen.Get_ePass_SerialNumber
            Catch ex As Exception
                Throw

            End Try

        End Function


#End Region

#Region "GetWebKenTankaData"  '2010.06.17
        '１．ウェブけん設物価掲載内容を取得する【SK232】(共通)
        Public Function GetWebKenTankaData(ByRef dicKey As Scripting.Dictionary, ByRef ErrorMessage As String) As Boolean

            Try
                ' dicKey and ErrorMessage pass through ByRef, so any value the inner method
                ' assigns to ErrorMessage reaches the caller along with the Boolean result.
                Return WebKen.GetWebKenTankaData(dicKey, ErrorMessage)
            Catch ex As Exception
                Throw

            End Try

        End Function


#End Region
    End Class
#End Region

End Namespace

Namespace H2_

#Region "クラス"
    '○ 明細選択 SK700.
    <ComClass()> _
    Public Class H2_Sentaku
        'クラスを生成する.
        Public Sentaku As H2.Sentaku.ItiranhyoYobidashi

        Sub New()
            Sentaku = New H2.Sentaku.ItiranhyoYobidashi()
        End Sub
#Region "GetItiranhyoLinkMeisai"
        ''' <summary>
        ''' The Integer array comes straight from the inner call, so Nothing or an empty array is
        ''' passed on as it is.
        ''' </summary>
        Public Function GetItiranhyoLinkMeisai(ByRef sdicPrm As Scripting.Dictionary) As Integer()

            Try
                Return Sentaku.GetItiranhyoLinkMeisai(sdicPrm)
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region

#Region "GetTankaTyosei"
        '代価選択
        Public Function GetTankaTyosei(ByRef sdicPrm As Scripting.Dictionary) As Integer

            Try
                ' Assigning to the function name sets the return value. If the inner call throws,
                ' the Catch rethrows before any value is returned.
                GetTankaTyosei = Sentaku.GetTankaTyosei(sdicPrm)
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region

#Region "GetKeihiTyosei"
        '経費選択
        Public Function GetKeihiTyosei(ByRef sdicPrm As Scripting.Dictionary) As Integer

            Try
                GetKeihiTyosei = Sentaku.GetKeihiTyosei(sdicPrm)
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region

    End Class
#End Region

#Region "クラス"

    '○ 代価表作成 SK500.
    <ComClass()> _
    Public Class H2_Tankahyo
        'クラスを生成する.
        Public Tankahyo As H2.Tankahyo.H2_SP_Yobidashi

        Sub New()
            Tankahyo = New H2.Tankahyo.H2_SP_Yobidashi()
        End Sub
#Region "Renkei"
        Public Function Renkei(ByRef strMode As String, ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try
                Return Tankahyo.Renkei(strMode, sdicPrm)
            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region
    End Class
#End Region

#Region "クラス"

    ''' <summary>
    ''' Holds two inner objects, and each method goes to one of them. Show_Innsatu and
    ''' Show_KiniriView go to Sekisan_Innsatu. Show_Kihon, Show_PDFFilePaths,
    ''' Show_MeisaiPropertyPopUp and Show_SekoPackageSettei go to Sekisan_Kihon.
    ''' </summary>
    <ComClass()> _
    Public Class H2_Sekisan

        'クラスを生成する.

        Public Sekisan_Kihon As H2.Sekisan.VB6_Kihon
        Public Sekisan_Innsatu As H2.Sekisan.VB6_Innsatu

        Sub New()

            ' Both objects are built together here, so either group of methods works on a fresh
            ' wrapper without a prior setup call.
            Sekisan_Kihon = New H2.Sekisan.VB6_Kihon()
            Sekisan_Innsatu = New H2.Sekisan.VB6_Innsatu

        End Sub

#Region "Show_Kihon"  '2009.01.23
        Public Function Show_Kihon(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Sekisan_Kihon.Show_Kihon(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region

#Region "Show_Innsatu"  '2009.01.23
        Public Function Show_Innsatu(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Sekisan_Innsatu.Show_Innsatu(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region

#Region "Show_KiniriView"  '2009.01.23
        Public Function Show_KiniriView(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                ' Goes to Sekisan_Innsatu rather than Sekisan_Kihon. Pointing it at the other
                ' field would change which object's state it uses.
                Return Sekisan_Innsatu.Show_KiniriView(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region

#Region "PDF印刷用PDFパス取得画面表示"  ' 2011/03/02 
        Public Function Show_PDFFilePaths(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Sekisan_Kihon.Show_PDFFilePaths(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region

#Region "Show_MeisaiPropertyPopUp"
        Public Function Show_MeisaiPropertyPopUp(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Sekisan_Kihon.Show_MeisaiPropertyPopUp(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region
        '積算条件設定、セコンド連携追加 2023/09/27 速報テロップ
#Region "Show_SekoPackageSettei"
        Public Function Show_SekoPackageSettei(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Sekisan_Kihon.Show_SekoPackageSettei(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function

#End Region


    End Class

#End Region

#Region "クラス"

    ''' <summary>
    ''' Show_HasuuSyori and Calc_HasuuSyori both forward to the same Kihon_KikaiSetubi instance, so
    ''' any state it keeps between the two calls is shared within one wrapper.
    ''' </summary>
    <ComClass()> _
    Public Class H2_Kihon
        'クラスを生成する.
        Public Kihon_KikaiSetubi As H2.Kihon.VB6_KikaiSetubi

        Sub New()
            Kihon_KikaiSetubi = New H2.Kihon.VB6_KikaiSetubi()
        End Sub
#Region "Func_HasuuSyori"  '2012-11-02
        Public Function Show_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Kihon_KikaiSetubi.Show_HasuuSyori(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region
#Region "Func_HasuuSyori"  '2012-11-02
        ''' <summary>
        ''' Shares its region name with the method above. Only the method name differs, and sdicPrm
        ''' is forwarded ByRef to the matching inner method.
        ''' </summary>
        Public Function Calc_HasuuSyori(ByRef sdicPrm As Scripting.Dictionary) As Boolean

            Try

                Return Kihon_KikaiSetubi.Calc_HasuuSyori(sdicPrm)

            Catch ex As Exception
                Throw

            End Try

        End Function
#End Region
    End Class
#End Region

End Namespace
