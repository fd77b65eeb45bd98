''' <summary>
''' The program's globals: the common objects and masters, the screens, the work tables, the screen
''' definition, the settings and the state of a run. Sub Main starts mFrmSK5101.
''' </summary>
Public Module ModSK5101_Main

    Public Const gstrPGMID As String = "SK5101"

    '共通オブジェクト・マスタ
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTenpo.mclsTenpo
    Public gobjDbnri As New clsDbnri.mclsDbnri
    Public gobjBunri As New clsBunri.mclsBunri
    Public gobjBumon As New clsBumon.mclsBumon
    Public gobjTanto As New clsTanto.mclsTanto
    Public gobjSiire As New clsSiire.mclsSiire
    Public gobjMaker As New clsMaker.mclsMaker
    Public gobjSyohn As New clsSyohn.mclsSyohn
    Public gobjKmf As New clsKmf.mclsKmf
    Public gobjClass As New clsClass.mclsClass
    Public gobjSname As New clsSname.mclsSname
    Public gobjHinban As New clsHinban.mclsHinban
    Public gobjRegmf As New clsRegmf.mclsRegmf
    Public gobjSystm As New clsSystm.mclsSystm
    Public gobjPassWord As New FrmPassWord.mFrmPassWord
    Public gobj日付管理 As New cls日付管理.mcls日付管理

    '画面
    Public gFrmMs_Get As New FrmMs_Get.mFrmMs_Get
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    ''' <summary>The print-range screen's key panel, which the report drives as its progress bar.</summary>
    Public ReadOnly Property gcntFP As cntFkeyPanel86.cntFkeyPanel86
        Get
            Return gFrmプリント範囲.CntFP
        End Get
    End Property

    'DataTable
    Public gdtbMain As New DataTable
    Public gdtbTotal As New DataTable
    Public gdtbHINBAN As New DataTable
    Public gdtbWORK As New DataTable
    Public gdtbTenpo As New DataTable
    Public gdtbsname As New DataTable

    '画面定義
    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public gudt項目Data(23) As Frmプリント範囲.udt項目Data
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As Frmプリント範囲.udtCommandData

    '初期設定
    Public gstrAPL_PATH As String
    Public gintIni会社, gintIni店舗, gintIni端末 As Integer
    Public gstrIni名称, gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG As String
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord, gintIniPrintNo, gintIni検索, gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日, gintIni下代表示, gintIniTotalPage As Integer

    '実行状態
    Public gstrVER As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String = ""
    Public gintSTART_Date, gintSTART_Time As Integer
    Public gint期首, gint締日, gint処理タイプ As Integer
    Public gintRbn1_Type, gintRbn2_Type, gintRbn3_Type As Integer
    Public gintS_Date, gintE_Date, gintMainDate As Integer
    Public gintLANK As Integer
    Public gdecTotal_Urkei As Decimal
    Public gintPrintType As Integer
    Public gintBUMON_Co As Integer

    'キーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    Public Sub Main()
        Application.EnableVisualStyles()
        ' The designer disables this placeholder form, and under Mono a disabled form ignores Close,
        ' and Application.Run goes on when its form closes while a modal screen is up. So the form is
        ' enabled and shown modally, which ends when it closes; the modal print-range screen it shows
        ' takes the input all the same.
        Using frm As New mFrmSK5101
            frm.Enabled = True
            frm.ShowDialog()
        End Using
    End Sub

End Module
