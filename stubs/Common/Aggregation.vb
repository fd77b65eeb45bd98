' Stand-in for the suite's aggregation dialog. ShowDialog runs the query that the parameters
' describe on the stand-in database (no window is shown) and fills gudtOutTable_1 with the columns
' its callers read: the product list (gPara明細(15)), the stock per store on a date (gPara取得(10)), or
' else the purchases and sales over the dates. Index hints pass as comments. The grouping numbers
' (intGroup, intTotal41) and the other switches are taken as given and not used, but for gblnTanaJanFlag,
' which keeps to the products of this terminal's stock-count work rows.
Namespace Frm集計明細

    Public Structure udtPara基本
        Public intGroup As Integer
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public Class mFrm集計明細
        Inherits Form

        Public gcnnMate As OracleConnection
        Public gintDataTableNo, gintBaraType, gintTanaDate As Integer
        Public gblnFrmDisp, gblnTanaJanFlag, gblnCancel As Boolean
        Public gPara基本(40) As udtPara基本     '1 取引日付, 3 店舗, 6 部門, 7 仕入先, 8 メーカー, 29 季節, 35 最初仕入日
        Public gPara取得(70) As udtPara取得
        Public gPara明細(30) As udtPara明細
        Public gParaヒント(10) As udtParaヒント '0 syohn, 4 urtzm, 6 sitzm, 8 idotz, 10 zaitz
        Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean
        Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
        Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
        Public mstrSQL_Where As String = ""
        Public gudtOutTable_1 As New DataTable

        Private mcmd As OracleCommand
        ''' <summary>The parameters of the last product condition (mstrSQL_Where), for the work rows.</summary>
        Friend Shared mdicSQL_Para As New Dictionary(Of String, Object)

        Public Sub New()
            subPara_new()
        End Sub

        ''' <summary>Clears every parameter, free list and result.</summary>
        Public Sub subPara_new()
            ReDim gPara基本(40), gPara取得(70), gPara明細(30), gParaヒント(10)
            mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
            mudtTENPO_SET = {} : mudtBUMON_SET = {} : mudtSIIRE_SET = {} : mudtMAKER_SET = {} : mudtKISETU_SET = {}
            mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
            gintDataTableNo = 0 : gintBaraType = 0 : gintTanaDate = 0
            gblnFrmDisp = False : gblnTanaJanFlag = False : gblnCancel = False
            mstrSQL_Where = ""
        End Sub

        ''' <summary>A condition on a column: the free list when blnFree, else the From..To range when the flag is set.</summary>
        Private Function fncWhere(ByVal strCol As String, ByVal intPara As Integer, ByVal blnFree As Boolean, ByVal intList() As Integer) As String
            Dim strName As String = "p" & intPara
            If blnFree Then
                mcmd.Parameters(strName) = intList
                Return " AND " & strCol & " = ANY(:" & strName & ")"
            ElseIf gPara基本(intPara).blnWhereFlag Then
                mcmd.Parameters(strName & "f") = gPara基本(intPara).lngFrom
                mcmd.Parameters(strName & "t") = gPara基本(intPara).lngTo
                Return " AND " & strCol & " BETWEEN :" & strName & "f AND :" & strName & "t"
            End If
            Return ""
        End Function

        ''' <summary>Runs the query; gblnCancel is True when it fails.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            Dim strSQL As String
            Dim strTenpo As String
            Dim strDate As String = ""
            Dim strWhere As String
            With clsCommDB.mclsCommDB.mobjStart.Xml初期設定
                mcmd = New OracleCommand With {.Connection = gcnnMate}
                mcmd.Parameters("k") = CInt(.Xml会社)
                mstrSQL_Where = "s.kaisya = :k" & fncWhere("s.bumon", 6, mblnBumonFree, mudtBUMON_SET) &
                    fncWhere("s.siire", 7, mblnSiireFree, mudtSIIRE_SET) & fncWhere("s.maker", 8, mblnMakerFree, mudtMAKER_SET) &
                    fncWhere("s.kiset", 29, mblnKisetuFree, mudtKISETU_SET) & fncWhere("s.sdate", 35, False, Nothing)
                mdicSQL_Para = New Dictionary(Of String, Object)(mcmd.Parameters)
                strWhere = mstrSQL_Where
                If gblnTanaJanFlag Then
                    mcmd.Parameters("wt") = CInt(.Xml店舗)
                    mcmd.Parameters("wn") = CInt(.Xml端末)
                    strWhere &= " AND (s.maker, s.hinban) IN (SELECT maker, hinban FROM tanakan_wk WHERE kaisya = :k AND tenpo = :wt AND tnmtno = :wn)"
                End If
            End With
            strTenpo = fncWhere("tenpo", 3, mblnTenpoFree, mudtTENPO_SET)

            If gPara明細(15).blnGetFlag Then
                '商品一覧
                strSQL = "SELECT " & gParaヒント(0).strHinto & " s.bumon AS TENPOJAN_KOSU, s.maker AS TENPOJAN_COUNT, s.hinban AS TENPOJAN_HINBAN, " &
                         "s.name AS TENPOJAN_NAME, s.gedai AS TENPOJAN_URKEI, s.jodai AS TENPOJAN_DKEI, s.sdate AS TENPOJAN_UKEI_S " &
                         "FROM syohn s WHERE " & strWhere & " ORDER BY s.bumon, s.maker, s.hinban"
            ElseIf gPara取得(10).blnGetFlag Then
                '店舗別在庫：その日以前の最後の棚卸数にその後の移動数を足す
                mcmd.Parameters("d") = gPara基本(1).lngTo
                strSQL = "WITH snap AS (SELECT " & gParaヒント(10).strHinto & " DISTINCT ON (tenpo, maker, hinban) tenpo, maker, hinban, date, kosu FROM zaitz " &
                         "WHERE kaisya = :k AND date <= :d" & strTenpo & " ORDER BY tenpo, maker, hinban, date DESC), " &
                         "st AS (SELECT tenpo, maker, hinban, kosu FROM snap UNION ALL " &
                         "SELECT " & gParaヒント(8).strHinto & " i.tenpo, i.maker, i.hinban, i.kosu FROM idotz i LEFT JOIN snap n USING (tenpo, maker, hinban) " &
                         "WHERE i.kaisya = :k AND i.date <= :d AND i.date > COALESCE(n.date, 0)" & strTenpo.Replace("tenpo", "i.tenpo") & ") " &
                         "SELECT st.tenpo AS GTENPO, s.bumon AS GBUMON, s.maker AS GMAKER, s.hinban AS GHINBAN, " &
                         "SUM(st.kosu) AS TOT1_KOSU, SUM(st.kosu) * s.jodai AS TOT1_UKEI " &
                         "FROM st JOIN syohn s ON s.maker = st.maker AND s.hinban = st.hinban WHERE " & strWhere &
                         " GROUP BY st.tenpo, s.bumon, s.maker, s.hinban, s.jodai ORDER BY 1, 2, 3, 4"
            Else
                '期間の仕入・売上
                If gPara基本(1).blnWhereFlag Then
                    mcmd.Parameters("df") = gPara基本(1).lngFrom
                    mcmd.Parameters("dt") = gPara基本(1).lngTo
                    strDate = " AND date BETWEEN :df AND :dt"
                End If
                strSQL = "WITH u AS (SELECT " & gParaヒント(4).strHinto & " maker, hinban, SUM(kosu) AS kosu, SUM(urkei) AS urkei, SUM(nebik) AS nebik " &
                         "FROM urtzm WHERE kaisya = :k" & strDate & strTenpo & " GROUP BY maker, hinban), " &
                         "r AS (SELECT " & gParaヒント(6).strHinto & " maker, hinban, SUM(CASE WHEN kbn = 1 THEN kosu ELSE 0 END) AS sk, " &
                         "SUM(CASE WHEN kbn = 2 THEN kosu ELSE 0 END) AS hk FROM sitzm WHERE kaisya = :k" & strDate & strTenpo & " GROUP BY maker, hinban) " &
                         "SELECT s.bumon AS GBUMON, s.maker AS GMAKER, s.hinban AS GHINBAN, " &
                         "COALESCE(r.sk, 0) AS SIR_KOSU, COALESCE(r.hk, 0) AS SIR_H_KOSU, COALESCE(r.sk - r.hk, 0) AS SIRALL_KOSU, " &
                         "COALESCE(r.sk - r.hk, 0) * s.gedai AS SIRALL_DKEI, COALESCE(r.sk - r.hk, 0) * s.jodai AS SIRALL_UKEI, " &
                         "COALESCE(u.kosu, 0) AS URIALL_KOSU, COALESCE(u.kosu, 0) * s.gedai AS URIALL_DKEI, COALESCE(u.kosu, 0) * s.jodai AS URIALL_UKEI, " &
                         "COALESCE(u.urkei, 0) AS URIALL_URKEI, COALESCE(u.nebik, 0) AS URI_N_UNEBIK " &
                         "FROM syohn s LEFT JOIN u ON u.maker = s.maker AND u.hinban = s.hinban LEFT JOIN r ON r.maker = s.maker AND r.hinban = s.hinban " &
                         "WHERE " & strWhere & " AND (u.hinban IS NOT NULL OR r.hinban IS NOT NULL) ORDER BY 1, 2, 3"
            End If

            Try
                mcmd.CommandText = strSQL
                gudtOutTable_1 = New DataTable
                Using rdr As OracleDataReader = mcmd.ExecuteReader()
                    rdr.Fill(gudtOutTable_1)
                End Using
                gblnCancel = False
                Return DialogResult.OK
            Catch ex As Exception
                clsCommDB.mclsCommDB.mobjStart.psbログ出力ERR("Frm集計明細", strSQL & " " & ex.Message, Nothing)
                gblnCancel = True
                Return DialogResult.Cancel
            End Try
        End Function
    End Class

End Namespace
