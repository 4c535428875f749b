' Builds grouped sum queries over the URTZT and SITZT tables on an Oracle connection, merges every
' result into one in-memory DataTable and returns a sorted copy through public fields. A caller
' resets the parameters with subPara_new, fills gPara基本, gPara取得, gPara明細 and gParaソート, sets
' gintDataTableNo and shows the form. Load opens or borrows the connection and reads settings.
' Shown then defines the table columns, runs one query per selected item 1 to 40 and closes the
' form. Every query is assembled in the shared mstrSQL_* strings, so the builders run one at a
' time in the order make, key, item, where.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

Public Class mFrm集計合計

    ''' <summary>
    ''' Selects which of gudtOutTable_1 to gudtOutTable_5 receives the finished table in Shown. Any
    ''' other value leaves all five unchanged, and the result is dropped.
    ''' </summary>
    Public gintDataTableNo As Integer   'Index
    Public gintBaraType As Integer
    ''' <summary>
    ''' When False, Shown hides the form before processing, so the aggregation runs without the
    ''' window being seen.
    ''' </summary>
    Public gblnFrmDisp As Boolean       '画面のままかどうか

    ''' <summary>
    ''' Indexed 1 to 25 by the C_ item numbers; index 0 is never read. intGroup is the item's
    ''' position in the grouping, with 0 for the first key, or 99 when the item is not grouped.
    ''' lngFrom and lngTo give an inclusive range that is applied only when blnWhereFlag is True.
    ''' </summary>
    Public gPara基本(25) As 基本項目              '基本項目の内容
    '基本項目の内容
    Public Structure 基本項目
        Dim intGroup As Integer         'Group項目
        Dim blnWhereFlag As Boolean     '抽出条件の指定
        Dim lngFrom As Long             '抽出条件　From
        Dim lngTo As Long               '抽出条件　То
    End Structure

    ''' <summary>
    ''' Indexed 1 to 50. blnGetFlag selects an item: items 1 to 40 are fetched by query, and 41 to
    ''' 49 are totals computed in the DataTable. For items 1 to 39, intTotal41 to intTotal49 give
    ''' this item's sign inside total 41 to 49: 1 adds it, any other nonzero value subtracts it, and
    ''' 0 leaves it out.
    ''' </summary>
    Public gPara取得(50) As 取得項目              '取得項目の内容
    '取得項目の内容
    Public Structure 取得項目
        Dim blnGetFlag As Boolean     '項目選択
        Dim intTotal41 As Integer     '合計式設定
        Dim intTotal42 As Integer     '合計式設定
        Dim intTotal43 As Integer     '合計式設定
        Dim intTotal44 As Integer     '合計式設定
        Dim intTotal45 As Integer     '合計式設定
        Dim intTotal46 As Integer     '合計式設定
        Dim intTotal47 As Integer     '合計式設定
        Dim intTotal48 As Integer     '合計式設定
        Dim intTotal49 As Integer     '合計式設定
    End Structure

    ''' <summary>
    ''' Indexed 1 to 30. Each flag creates a detail column for every selected 取得 item, even where
    ''' that item's builder writes no SQL column for the detail. Such columns then keep their
    ''' default 0.
    ''' </summary>
    Public gPara明細(30) As 明細項目              '明細項目の内容
    '明細項目の内容
    Public Structure 明細項目
        Dim blnGetFlag As Boolean     '項目選択
    End Structure

    ''' <summary>
    ''' Indexed 1 to 5 in priority order. strSort_Name is a DataTable column name, and intSort_Type
    ''' 1 sorts that column descending. Sorting happens in Shown only when entry 1's flag is set.
    ''' </summary>
    Public gParaソート(5) As ソート項目           'Sort項目の内容
    'Sort項目の内容
    Public Structure ソート項目
        Dim blnSort_Flag As Boolean
        Dim strSort_Name As String
        Dim intSort_Type As Integer
    End Structure

    Public gParaヒント(10) As ヒント項目           '項目ヒント
    Public Structure ヒント項目
        Dim strHinto As String
    End Structure

    ''' <summary>
    ''' Multi-selection state for stores, departments, suppliers and makers. When a *Free flag is
    ''' True, SubWhereIn_TBSM_Set turns the first *_Free_MAX entries of the matching *_SET array
    ''' into an IN list. The store and supplier lists then replace the range filter in the where
    ''' builders.
    ''' </summary>
    Public mblnTenpoFree As Boolean
    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public mstrWhereInTenpo As String
    Public mblnBumonFree As Boolean
    Public mudtBUMON_SET() As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mstrWhereInBumon As String
    Public mblnSiireFree As Boolean
    Public mudtSIIRE_SET() As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mstrWhereInSiire As String
    Public mblnMakerFree As Boolean
    Public mudtMAKER_SET() As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mstrWhereInMaker As String

    ''' <summary>
    ''' Set True by the cancel button, by a failed query and, on a forced close, by FormClosed.
    ''' subMain_Syori checks it after each item and leaves the loop, and the caller can read it
    ''' afterwards. gintRowCo below holds the row count that Shown takes after the loop, and it is
    ''' set to 0 when a query fails.
    ''' </summary>
    Public gblnCancel As Boolean
    '処理条件

    Public gintRowCo As Integer

    ''' <summary>
    ''' One result slot per gintDataTableNo value. Shown replaces the whole object, so a caller
    ''' still holding the previous reference keeps the old table.
    ''' </summary>
    Public gudtOutTable_1 As New DataTable        '集計結果を格納する配列
    Public gudtOutTable_2 As New DataTable
    Public gudtOutTable_3 As New DataTable
    Public gudtOutTable_4 As New DataTable
    Public gudtOutTable_5 As New DataTable

    ''' <summary>
    ''' The gPara基本 item numbers. C_商品 is also the last group position that subPara_new resets.
    ''' </summary>
    Private Const C_日付 As Integer = 1
    Private Const C_時間 As Integer = 2
    Private Const C_店舗 As Integer = 3
    Private Const C_大分 As Integer = 4
    Private Const C_分類 As Integer = 5
    Private Const C_部門 As Integer = 6
    Private Const C_仕入 As Integer = 7
    Private Const C_メー As Integer = 8
    Private Const C_クラ As Integer = 9
    Private Const C_商品 As Integer = 10
    Private Const C_担当 As Integer = 11
    Private Const C_顧客 As Integer = 12
    Private Const C_客層 As Integer = 13
    Private Const C_酒級 As Integer = 14
    Private Const C_予１ As Integer = 15
    Private Const C_予２ As Integer = 16
    Private Const C_予３ As Integer = 17
    Private Const C_時間帯 As Integer = 18
    Private Const C_予５ As Integer = 19
    Private Const C_予６ As Integer = 20
    '
    Public gstrName As String = "Mate_VB BUMON_OUT"   ' * プログラム名
    Public gstrVER As String = ""    ' * プログラムバージョン
    Public gstrPGMID As String = "Frm集計合計"   ' * プログラムID

    ''' <summary>
    ''' Shared helper object that supplies the Oracle connection, the server date, the settings,
    ''' logging and start/end processing. Load also hands its connection to mobjKMF.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB '共通ルーチン クラス

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer

    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String

    Public gintIni端末Level As Integer '//端末のプログラムLevel
    Public gintIni担当Level As Integer   '// 担当者のプログラムLevel

    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer '環境設定テーブル スーパーパスワード
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer

    Public gstrAPL_PATH As String

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    ''' <summary>
    ''' A caller may assign an already open connection before the form loads; Load then reuses it
    ''' instead of opening a new one. gcmdMate is reused for every query, and only its text and
    ''' connection are set each time.
    ''' </summary>
    Public gcnnMate As New OracleConnection
    Public gcmdMate As New OracleCommand

    ''' <summary>
    ''' Customer master helper used by sub顧客CCD_TO_CD to translate the customer range. It receives
    ''' its connection and helper object in Load.
    ''' </summary>
    Public mobjKMF As New clsKMF.mclsKMF

    ''' <summary>
    ''' Set when start-up or the database connection fails in Load. Shown then closes the form at
    ''' once, and FormClosed reports the run as cancelled instead of ending the common routine.
    ''' </summary>
    Dim mbln強制終了 As Boolean = False

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed therefore closes only a
    ''' connection this form owns and leaves a borrowed one open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' The accumulated result. It has one Long column per group key, which together form the
    ''' primary key, one per selected item and detail, and expression columns for totals 41 to 49.
    ''' </summary>
    Private mdtb合計 As DataTable
    ''' <summary>
    ''' Column names indexed like gPara基本, gPara明細 and gPara取得. An item-detail column is the 取得 name
    ''' followed by the 明細 name, so "URI" &amp; "_KSUU" gives URI_KSUU. The SQL aliases use the same
    ''' names, so the loaded values land in the prepared columns.
    ''' </summary>
    Private mstr基本(25) As String
    Private mstr明細(30) As String
    Private mstr取得(50) As String
    ''' <summary>
    ''' Maps a grouping position to a 基本 item number and is filled by subGROUP_Get. mintGROUP_Max is
    ''' the highest position in use and stays -1 when nothing is grouped. The key and GROUP BY loops
    ''' then run zero times.
    ''' </summary>
    Private mintGroup(25) As Integer
    Private mintGROUP_Max As Integer
    ''' <summary>
    ''' Pieces of the query being built. Each subMake_SQL_* resets them, and the key, item and where
    ''' builders append to them. The make routine then joins them as Head &amp; Item &amp; From
    ''' &amp; Where &amp; Group.
    ''' </summary>
    Private mstrSQL As String
    Private mstrSQL_Head As String
    Private mstrSQL_Item As String
    Private mstrSQL_From As String
    Private mstrSQL_From0 As String
    Private mstrSQL_From1 As String
    Private mstrSQL_From2 As String
    Private mstrSQL_Where As String
    Private mstrSQL_Where1 As String
    Private mstrSQL_Group As String
    ''' <summary>
    ''' Marks which extra tables are already in the current mstrSQL_From: index 4 is the time-band
    ''' subquery F, 5 is KMF G and 7 is TENPO I. A join that both the key builder and the where
    ''' builder need is therefore added only once.
    ''' </summary>
    Dim blnTable(10) As Boolean
    ''' <summary>
    ''' Sort string for the result view. subDtb_Key builds it from the user's sort entries followed
    ''' by every group column.
    ''' </summary>
    Dim strSORT As String

    '/// テーブル名からSQL文をを作成(URTZT23) 合計275の集計
    Private Sub subMake_SQL_URTZT23(ByVal int取得 As Integer)
        ' Item 26 reads URTZT rows with KUBN 23. The builder order matters. The key builder writes
        ' the first select column with no leading comma, and the item builder appends columns that
        ' each start with a comma. The where builder runs last, so it sees which tables the key
        ' builder already joined.
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        ' Every query starts by filtering on the company number from the settings and keeps only
        ' rows whose DELDATE is 0.
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        '
        mstrSQL_Where &= "  AND  A.KUBN   = 23 "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT23_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

#Region "/// サブ項目集計(URTZT23)"
    ''' <summary>
    ''' Only detail 5 yields a column here: the sum of DATA1, named after the item and the detail.
    ''' Every other selected detail adds nothing, and its table column stays at 0.
    ''' </summary>
    Private Sub subURTZT23_Item(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region

    '/// テーブル名からSQL文をを作成(URTZT50	光熱費 	／出損系)
    Private Sub subMake_SQL_URTZT50(ByVal int取得 As Integer)
        ' Used for items 30, 31 and 32, which read URTZT rows with KUBN 50 and DKUBN 51, 52 and 53
        ' respectively. Any other item number adds no DKUBN filter.
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        '
        mstrSQL_Where &= "  AND  A.KUBN   = 50 "
        Select Case int取得
            Case 30
                mstrSQL_Where &= "  AND  A.DKUBN   = 51 "
            Case 31
                mstrSQL_Where &= "  AND  A.DKUBN   = 52 "
            Case 32
                mstrSQL_Where &= "  AND  A.DKUBN   = 53 "
        End Select
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT50_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

#Region "/// サブ項目集計(URTZT50)"
    ''' <summary>
    ''' Only detail 1 yields a column: the sum of DATA1, with NVL turning missing values into 0
    ''' before summing.
    ''' </summary>
    Private Sub subURTZT50_Item(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region

    '/// テーブル名からSQL文をを作成(URTZT60	その他経費／出損系)
    Private Sub subMake_SQL_URTZT60(ByVal int取得 As Integer)
        ' Item 29 reads URTZT rows whose KUBN and DKUBN are both 60. The rest follows the common
        ' make, key, item, where order.
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        '
        mstrSQL_Where &= "  AND  A.KUBN   = 60 "
        mstrSQL_Where &= "  AND  A.DKUBN   = 60 "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT60_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

#Region "/// サブ項目集計(URTZT60)"
    ''' <summary>
    ''' As in the URTZT50 builder, detail 1 is the only one that produces a column, and it sums
    ''' DATA1.
    ''' </summary>
    Private Sub subURTZT60_Item(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region


#Region "/// テンダー用の項目作成(URTZT01) テンダー数"
    '/// テンダー
    Private Sub subMake_SQL_テンダー(ByVal int取得 As Integer)
        ' Item 18 reads the four KUBN values 1, 11, 2 and 12 and every DKUBN from 1 to 10 in one
        ' query. Its sums therefore run across all of them within each group.
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        '
        mstrSQL_Where &= "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
        mstrSQL_Where &= "  AND  A.DKUBN BETWEEN 1 AND 10 "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subUrtztテンダー_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

#Region "/// サブ項目集計"
    ''' <summary>
    ''' Loops over details 1 to 25 only. Detail 2 counts rows by the sign of DATA1: each positive
    ''' row adds 1, each negative row subtracts 1 and zero rows add nothing. DATA1 values 500, 300,
    ''' -200 and 0 give 2 - 1 = 1. Detail 5 is the plain sum of DATA1.
    ''' </summary>
    Private Sub subUrtztテンダー_Item(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 25
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 2  'テンダー数計　組数グループ
                        mstrSQL_Item &= " ,+ SUM(DECODE(SIGN(A.DATA1), 1, 1,0)) "   'テンダー数計　組数グループ
                        mstrSQL_Item &= "  + SUM(DECODE(SIGN(A.DATA1),-1,-1,0)) AS " & strNo 'テンダー数計　組数グループ
                    Case 5  'その他売上
                        mstrSQL_Item &= " ,  SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case Else
                End Select
            End If
        Next
    End Sub
#End Region
#End Region

#Region "/// プロシージャー"

    '/// フォームロード
    Private Sub mFrm集計_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The version shown in the title and kept in gstrVER comes from the assembly's product
        ' version.
        gstrVER = "Ver " & Me.ProductVersion
        Me.Text = "合計集計(" & Me.ProductVersion & ")"

        gstrAPL_PATH = Application.StartupPath
        ' The helper needs the application path before pfc共通開始 runs. If start-up fails, the
        ' handler sets the forced-close flag and returns, leaving the rest of Load undone.
        gobjCommDB.mstrPATH = gstrAPL_PATH
        If gobjCommDB.pfc共通開始(True) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            mbln強制終了 = True
            Exit Sub
        End If
        ' A connection the caller already opened is lent to the helper; otherwise the helper opens
        ' one and this form takes it. Either way, gobjCommDB.mcnnMate and gcnnMate end up as the
        ' same connection.
        If gcnnMate.State = ConnectionState.Closed Then   ' * データベース接続開始 *
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                mbln強制終了 = True
                Exit Sub
            End If
            gcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = gcnnMate
            mblnDBOpen = False
        End If
        ' mobjKMF must share the connection before sub顧客CCD_TO_CD runs in Shown.
        mobjKMF.mcnnMate = gobjCommDB.mcnnMate
        mobjKMF.mobjcommDB = gobjCommDB

        ' The start date and time come from the database server, not from the local clock.
        gobjCommDB.pfcGetSysdate()                 ' * Server日付取得 *
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' * Ini ファイル読込み *
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Settings are copied into fields here. The company number read just above is embedded in
        ' every query's company filter, so Load must finish before Shown builds any SQL.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord '環境設定テーブル スーパーパスワード
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索

    End Sub

#End Region
#Region "/// シフトキー押してキャンセル"
    '/// シフトキー押してキャンセル
    Private Sub mFrm集計_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Hiding happens before the forced-close check, so a form meant to run hidden never
        ' appears, even when it closes at once.
        If gblnFrmDisp = False Then Me.Visible = False

        Dim t_table As DataTable
        Dim t_view As DataView
        Dim t_row As DataRowView

        ' A failed Load only sets the flag. The form is closed here because Shown runs after Load.
        If mbln強制終了 Then
            Me.Close()
        Else

            ' The IN lists and column names must exist before any query is built. The customer
            ' range must also be converted before the where builders and the point subquery read
            ' it.
            Call SubWhereIn_TBSM_Set()
            gblnCancel = False

            ' A fresh table is created for each run, so columns and rows never carry over from an
            ' earlier showing.
            mdtb合計 = New DataTable

            Call subTableName_SET()

            Call sub顧客CCD_TO_CD()

            Call subMain_Syori()

            ' The count is taken from the unsorted table; the sorting below only reorders rows.
            gintRowCo = mdtb合計.Rows.Count

            '-----------------------------------------------------------
            '
            ' ------- データーテーブルへのインポートはソート後 
            '
            '----------------------------------------------------------
            t_table = mdtb合計.Clone
            ' The clone copies the schema, including the primary key and the total expressions,
            ' but no rows. Importing through the view then copies the rows in view order, so the
            ' new table's row order is the sorted order.
            t_view = mdtb合計.DefaultView

            ' When the first sort entry is off, the view keeps load order, even if later entries
            ' are set.
            If gParaソート(1).blnSort_Flag = False Then
                'なし
            Else
                t_view.Sort = strSORT       'Sort実行
            End If

            For Each t_row In t_view
                t_table.ImportRow(t_row.Row)
            Next


            ' Values outside 1 to 5 match no case, and the sorted copy is discarded.
            Select Case gintDataTableNo
                Case 1
                    gudtOutTable_1 = t_table      '第１データ
                Case 2
                    gudtOutTable_2 = t_table
                Case 3
                    gudtOutTable_3 = t_table
                Case 4
                    gudtOutTable_4 = t_table
                Case 5
                    gudtOutTable_5 = t_table      '第ｎデータ
            End Select

            ' The output keeps its own rows, because they were imported into the separate clone
            ' before this table is disposed.
            mdtb合計.Dispose()
        End If


        'フォームを終了

        Me.Close()


    End Sub
#End Region
#Region "/// フォームクローズ"
    '/// フォームクローズ
    Private Sub mFrm集計_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' The form closes in both paths. Only the normal path ends the helper, and the connection
        ' is closed only when Load opened it.
        If mbln強制終了 Then
            gblnCancel = True
        Else
            gobjCommDB.psb共通終了()
            If mblnDBOpen Then gobjCommDB.mcnnMate.Close()
        End If
    End Sub
#End Region
#Region "/// マトリックス 項目セット"

    '/// マトリックスセットテスト
    Private Sub subTableName_SET()

        '基本項目

        mstr基本(1) = "GDATE"
        ' Entries of blanks belong to items that have no column of their own. The names here must
        ' match the aliases the key builders write, since the loaded values are placed by column
        ' name.
        mstr基本(2) = "GTIME"
        mstr基本(3) = "GTENPO"
        mstr基本(4) = "GREGNO"
        mstr基本(5) = "      "
        mstr基本(6) = "      "
        mstr基本(7) = "GSIIRE"
        mstr基本(8) = "      "
        mstr基本(9) = "      "
        mstr基本(10) = "      "
        mstr基本(11) = "GTANTO"
        mstr基本(12) = "GKAYKU"
        mstr基本(13) = "GKYKSO"
        mstr基本(14) = "      "
        mstr基本(15) = "GREG"
        mstr基本(16) = "GDENP"
        mstr基本(17) = "      "                   '追加 2010/05/08
        mstr基本(18) = "GTZONE"
        mstr基本(19) = "      "
        mstr基本(20) = "GCHIKU"
        mstr基本(21) = "      "

        mstr基本(22) = "GDKUBN"
        mstr基本(23) = "GDATA3"
        mstr基本(24) = "GTENGRP"
        mstr基本(25) = "GTENGYO"

        '明細項目

        mstr明細(1) = "_KSUU"
        ' Each detail suffix begins with an underscore, so the item name and suffix join into one
        ' column name such as SIR_KOSU.
        mstr明細(2) = "_KOSU"
        mstr明細(3) = "_DKEI"
        mstr明細(4) = "_DKEIS"
        mstr明細(5) = "_URKEI"
        mstr明細(6) = "_NEBKM"
        mstr明細(7) = "_NEBKS"
        mstr明細(8) = "_OTAXT"
        mstr明細(9) = "_ITAXT"
        mstr明細(10) = "_HTAXT"
        mstr明細(11) = "_OTAX"
        mstr明細(12) = "_ITAX"
        mstr明細(13) = "_DKEIN"
        mstr明細(14) = "_SNEBK"
        mstr明細(15) = "_SOURYO"
        mstr明細(16) = "_ZPOINT"
        mstr明細(17) = "_APOINT"
        mstr明細(18) = "_TPOINT"
        mstr明細(19) = "_KPOINT"
        mstr明細(20) = "_RPOINT"
        mstr明細(21) = "       "
        mstr明細(22) = "_KYAKU"
        mstr明細(23) = "       "
        mstr明細(24) = "       "
        mstr明細(25) = "       "
        mstr明細(26) = "       "
        mstr明細(27) = "       "
        mstr明細(28) = "       "
        mstr明細(29) = "       "
        mstr明細(30) = "       "

        ' * 項目名
        mstr取得(1) = "URI"                '// URIAG
        ' The index numbers here are the 取得 item numbers dispatched in subMain_Syori. For example,
        ' 30 to 32 pair with DKUBN 51 to 53 in the URTZT50 builder, and 41 to 49 name the computed
        ' totals.
        mstr取得(2) = "URI_H"            '// HONTAI
        mstr取得(3) = "URI_ALL"      '// TOTAL
        mstr取得(4) = "     "           '// UCHI2
        mstr取得(5) = "URI_T1"
        mstr取得(6) = "URI_T2"
        mstr取得(7) = "URI_T3"
        mstr取得(8) = "URI_T4"
        mstr取得(9) = "URI_T5"
        mstr取得(10) = "URI_T6"
        mstr取得(11) = "URI_T7"
        mstr取得(12) = "URI_T8"
        mstr取得(13) = "URI_T9"
        mstr取得(14) = "URI_T10"
        mstr取得(15) = "     "  '//sOURYO
        mstr取得(16) = "URI_P"               'P
        mstr取得(17) = "URI_KYAKU"   '来客数
        mstr取得(18) = "URI_DKUBN"  '売上区分
        mstr取得(19) = "URI_LP"       '最終ポイント
        mstr取得(20) = "     "
        mstr取得(21) = "SIR"      'URIAGE
        mstr取得(22) = "SIR_H"     'EHONTAI
        mstr取得(23) = "SIR_N"       'NEBIKI
        mstr取得(24) = "SIR_B"           'ZARA
        mstr取得(25) = "     "
        mstr取得(26) = "NYU"
        mstr取得(27) = "HARAI"
        mstr取得(28) = "     "
        mstr取得(29) = "IRKYAKU"       '入客数
        mstr取得(30) = "KEIHI_51"     '光熱費（EA)
        mstr取得(31) = "KEIHI_52"
        mstr取得(32) = "KEIHI_53"
        mstr取得(33) = "     "
        mstr取得(34) = "     "
        mstr取得(35) = "     "
        mstr取得(36) = "     "
        mstr取得(37) = "     "
        mstr取得(38) = "     "
        mstr取得(39) = "     "
        mstr取得(40) = "     "
        mstr取得(41) = "TOT1"    '販売粗利
        mstr取得(42) = "TOT2"    '売掛金粗利
        mstr取得(43) = "TOT3"
        mstr取得(44) = "TOT4"
        mstr取得(45) = "TOT5"
        mstr取得(46) = "TOT6"
        mstr取得(47) = "TOT7"
        mstr取得(48) = "TOT8"
        mstr取得(49) = "TOT9"
        mstr取得(50) = "    "

    End Sub
#End Region

    '/// 中断
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The click only runs while subMain_Syori yields through DoEvents, and the message box
        ' waits for confirmation before the flag is set.
        MsgBox("処理中断が宣言されました.")
        gobjCommDB.psbログ出力("ユーザーキャンセルされました。")
        ' gblnCancel stops the item loop after the current item, and Shown then closes the form. Closing
        ' here would end the connection before the current item's query runs.
        gblnCancel = True
    End Sub

    '/// 
    Public Sub subPara_new()
        ' Called before the caller sets parameters. It marks every 基本 item ungrouped (99) with no
        ' filter, clears every selection, sign, sort and hint entry, sets mintGROUP_Max to -1 and
        ' empties the multi-selection sets. subGROUP_Get only ever raises mintGROUP_Max, so
        ' without this reset a maximum left from an earlier setting would remain.
        Dim int As Integer
        Dim intNo As Integer
        '基本項目

        For intNo = 1 To 25
            gPara基本(intNo).intGroup = 99
            gPara基本(intNo).blnWhereFlag = False
            gPara基本(intNo).lngFrom = 0
            gPara基本(intNo).lngTo = 0
        Next
        '明細項目
        For intNo = 1 To 30
            gPara明細(intNo).blnGetFlag = False
        Next

        '取得項目
        For intNo = 1 To 50
            gPara取得(intNo).blnGetFlag = False
            gPara取得(intNo).intTotal41 = 0
            gPara取得(intNo).intTotal42 = 0
            gPara取得(intNo).intTotal43 = 0
            gPara取得(intNo).intTotal44 = 0
            gPara取得(intNo).intTotal45 = 0
            gPara取得(intNo).intTotal46 = 0
            gPara取得(intNo).intTotal47 = 0
            gPara取得(intNo).intTotal48 = 0
            gPara取得(intNo).intTotal49 = 0
        Next

        For intNo = 1 To 5
            gParaソート(intNo).blnSort_Flag = False
            gParaソート(intNo).strSort_Name = ""
            gParaソート(intNo).intSort_Type = 0
        Next

        For intNo = 1 To 10
            gParaヒント(intNo).strHinto = ""
        Next

        For int = 1 To C_商品
            mintGroup(int) = 0
        Next

        mintGROUP_Max = -1
        Call subTable_Chk_Clear()              '/// ヒット_ｸﾘｱ     
        Call SubFree_new()
    End Sub

#Region "顧客CCDをCDに置き換えsub"
    ''' <summary>
    ''' Runs only when the customer filter is on. Each bound is looked up through mobjKMF by its CCD
    ''' value and replaced with mlngCD of entry 0. A bound whose lookup gives 0 keeps its original
    ''' value. Both bounds are written back, so later builders filter KYAKU by the converted
    ''' numbers.
    ''' </summary>
    Private Sub sub顧客CCD_TO_CD()
        Dim lngFromCD As Long
        Dim lngToCD As Long

        If gPara基本(C_顧客).blnWhereFlag = False Then
            Exit Sub
        End If

        lngFromCD = gPara基本(C_顧客).lngFrom
        lngToCD = gPara基本(C_顧客).lngTo
        With mobjKMF
            .mintKaisya = gintIni会社
            .sub顧客_Clear_All()
            .fncGetByCCD(lngFromCD)
            lngFromCD = .mudtKMF(0).mlngCD

            If (lngFromCD = 0) Then
                '///   CDが見つからなかったらCCD = 0
                lngFromCD = gPara基本(C_顧客).lngFrom
            End If


            .sub顧客_Clear_All()
            .fncGetByCCD(lngToCD)
            lngToCD = .mudtKMF(0).mlngCD

            If (lngToCD = 0) Then
                '///    CDが見つからなかったら元の値
                lngToCD = gPara基本(C_顧客).lngTo
            End If
        End With
        gPara基本(C_顧客).lngFrom = lngFromCD
        gPara基本(C_顧客).lngTo = lngToCD
    End Sub
#End Region

    ''' <summary>
    ''' Resets all four multi-selection groups to off, with empty arrays (ReDim to -1 gives zero
    ''' elements) and a count of 0. subPara_new calls it, and the caller then fills whatever arrays
    ''' and counts it needs.
    ''' </summary>
    Public Sub SubFree_new()

        ' *** 【店舗】 複数選択 ***
        mblnTenpoFree = False
        ReDim mudtTENPO_SET(-1)
        mintTENPO_Free_MAX = 0

        ' *** 【部門】 複数選択 ***
        mblnBumonFree = False
        ReDim mudtBUMON_SET(-1)
        mintBUMON_Free_MAX = 0

        ' *** 【仕入】 複数選択 ***
        mblnSiireFree = False
        ReDim mudtSIIRE_SET(-1)
        mintSIIRE_Free_MAX = 0

        ' *** 【メーカー】 複数選択 ***
        mblnMakerFree = False
        ReDim mudtMAKER_SET(-1)
        mintMAKER_Free_MAX = 0

    End Sub

    ' /// ＳＱＬ用 WHERE INのセット  TBSM_FREE
    Private Sub SubWhereIn_TBSM_Set()
        ' Turns each enabled multi-selection into an IN clause. A 0 is always placed first, so the
        ' list is never empty and every later value can start with a comma. A store count of 2
        ' with codes 3 and 5 gives " IN ( 0 ,3,5 ) ". Only the first *_Free_MAX entries are used,
        ' and a disabled group leaves its string empty.
        Dim int As Integer

        ' * 複数選択
        mstrWhereInTenpo = ""
        ' *【店舗】
        If Me.mblnTenpoFree Then
            mstrWhereInTenpo = " IN ( 0 "     ' * ゼロ追加 *

            For int = 0 To mintTENPO_Free_MAX - 1
                ' The format pattern writes the integer without separators, so codes go into the
                ' SQL as plain digits.
                mstrWhereInTenpo = mstrWhereInTenpo & "," & Format(mudtTENPO_SET(int), "####0")
            Next
            mstrWhereInTenpo = mstrWhereInTenpo & " ) "
        End If
        mstrWhereInBumon = ""
        ' *【部門】
        If Me.mblnBumonFree Then
            mstrWhereInBumon = " IN ( 0 "     ' * ゼロ追加 *

            For int = 0 To mintBUMON_Free_MAX - 1
                mstrWhereInBumon = mstrWhereInBumon & "," & Format(mudtBUMON_SET(int), "####0")
            Next
            mstrWhereInBumon = mstrWhereInBumon & " ) "
        End If

        ' *【仕入】
        mstrWhereInSiire = ""
        If Me.mblnSiireFree Then
            mstrWhereInSiire = " IN ( 0 "   ' * ゼロ追加 *

            For int = 0 To mintSIIRE_Free_MAX - 1
                mstrWhereInSiire = mstrWhereInSiire & "," & Format(mudtSIIRE_SET(int), "######0")
            Next
            mstrWhereInSiire = mstrWhereInSiire & " ) "
        End If

        ' *【メーカー】
        mstrWhereInMaker = ""
        If Me.mblnMakerFree Then
            mstrWhereInMaker = " IN ( 0 "   ' * ゼロ追加 *

            For int = 0 To mintMAKER_Free_MAX - 1
                mstrWhereInMaker = mstrWhereInMaker & "," & Format(mudtMAKER_SET(int), "########0")
            Next
            mstrWhereInMaker = mstrWhereInMaker & " ) "
        End If

    End Sub
#Region "ヒット項目数から一時ファイルのマトリックス作成"
    ''' <summary>
    ''' Order matters. The key columns and primary key come first, then the item columns, and the
    ''' total expressions last, because the expressions refer to item columns by name.
    ''' </summary>
    Private Sub subDataTable_Name()
        Call subDtb_Key()           ''基本項目から
        Call subDtb_Item()          ''項目数から
        Call subDtb_Total()         ''合計数
    End Sub

#Region " 基本項目のDataTable定義 "
    ''' <summary>
    ''' Builds strSORT from the user's sort columns, each followed by DESC when its type is 1 and
    ''' then a comma, and then every group column in position order. Sort entry URI_KSUU descending
    ''' with groups GDATE and GTENPO gives "URI_KSUU DESC  ,  GDATE,GTENPO". With mintGROUP_Max at
    ''' -1, the column array has no elements and no key is set.
    ''' </summary>
    Private Sub subDtb_Key()
        Dim dt_matrix(mintGROUP_Max) As DataColumn
        Dim int As Integer
        Dim int基本 As Integer

        strSORT = ""
        For int = 1 To 5
            If gParaソート(int).blnSort_Flag Then

                strSORT &= gParaソート(int).strSort_Name

                If gParaソート(int).intSort_Type = 1 Then
                    strSORT &= " DESC "
                End If
                strSORT &= " ,  "
            End If
        Next

        For int = 0 To mintGROUP_Max      ''Group設定数分
            '---ヒットした基本項目のColumnを順番に設定--'

            int基本 = mintGroup(int) 'Primary_Keyのデータの設定

            ' Key columns are Long with default 0, matching the NVL(...,0) that the queries put
            ' around every key expression.
            dt_matrix(int) = mdtb合計.Columns.Add(mstr基本(int基本), GetType(Long))
            mdtb合計.Columns(mstr基本(int基本)).DefaultValue = 0
            If int = 0 Then
                strSORT &= mstr基本(int基本)
            Else
                strSORT &= "," & mstr基本(int基本)
            End If

        Next
        ' With the group columns as the primary key, DataTable.Load updates an existing row that
        ' has the same keys instead of adding a second one. Several queries can therefore fill
        ' different columns of the one row per group.
        mdtb合計.PrimaryKey = dt_matrix
    End Sub
#End Region

#Region " 項目数のDataTable定義 "
    ''' <summary>
    ''' Adds one Long column, default 0, for each selected item from 1 to 50 and each selected
    ''' detail. A row that a query never touches still reads 0 in that query's columns. Items above
    ''' 40 start with an empty expression, which subDtb_Total extends.
    ''' </summary>
    Private Sub subDtb_Item()
        Dim int基本 As Integer
        Dim int明細 As Integer

        For int基本 = 1 To 50
            If gPara取得(int基本).blnGetFlag Then
                For int明細 = 1 To 30
                    If gPara明細(int明細).blnGetFlag Then
                        Dim str名称 As String = mstr取得(int基本) & mstr明細(int明細)
                        mdtb合計.Columns.Add(str名称, GetType(Long))
                        mdtb合計.Columns(str名称).DefaultValue = 0
                        ''項目41以降は合計　＋・－の計算式
                        If int基本 > 40 Then
                            mdtb合計.Columns(str名称).Expression = ""
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#Region " 合計項目のDataTable定義 "
    '計算項目をフィールドに設定
    Private Sub subDtb_Total()
        Dim int連番 As Integer
        Dim int明細 As Integer
        Dim int項目 As Integer
        Dim str名称 As String
        Dim str名称3 As String
        Dim strFLD As String = ""

        ' For each selected total 41 to 49 and each selected detail, appends +name or -name for
        ' every item 1 to 39 whose matching intTotal field is nonzero. With item 1 at intTotal41 =
        ' 1, item 21 at intTotal41 = 2 and detail 1, TOT1_KSUU gets the expression
        ' "+URI_KSUU-SIR_KSUU". Each referenced item must also be selected, because its column has
        ' to exist for the expression to be accepted.
        For int項目 = 41 To 49
            If gPara取得(int項目).blnGetFlag Then
                For int明細 = 1 To 30  ' *** 合計数量　TITLE ﾄｰﾀﾙ数量 ﾄｰﾀﾙ組数 ﾄｰﾀﾙ原価... ***
                    If gPara明細(int明細).blnGetFlag Then

                        str名称 = mstr取得(int項目) & mstr明細(int明細)
                        ' Starts from the current expression, which is empty after subDtb_Item,
                        ' and reassigns the whole string after each term. A total with no nonzero
                        ' signs keeps the empty expression.
                        strFLD = mdtb合計.Columns(str名称).Expression
                        '----------------------------------------

                        For int連番 = 1 To 39
                            ' The nine cases differ only in which intTotal field they read. A new
                            ' total slot would need its own case here and its own field in 取得項目.
                            Select Case int項目
                                Case 41
                                    If gPara取得(int連番).intTotal41 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal41 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 42
                                    If gPara取得(int連番).intTotal42 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal42 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 43
                                    If gPara取得(int連番).intTotal43 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal43 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 44
                                    If gPara取得(int連番).intTotal44 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal44 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 45
                                    If gPara取得(int連番).intTotal45 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal45 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 46
                                    If gPara取得(int連番).intTotal46 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal46 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 47
                                    If gPara取得(int連番).intTotal47 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal47 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 48
                                    If gPara取得(int連番).intTotal48 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal48 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                Case 49
                                    If gPara取得(int連番).intTotal49 Then
                                        str名称3 = mstr取得(int連番) & mstr明細(int明細)
                                        If gPara取得(int連番).intTotal49 = 1 Then
                                            strFLD &= "+" & str名称3
                                        Else
                                            strFLD &= "-" & str名称3
                                        End If
                                        mdtb合計.Columns(str名称).Expression = strFLD
                                    End If

                                    ''以上
                            End Select
                        Next
                    End If
                Next
            End If
        Next
    End Sub
#End Region
#End Region

#Region "メイン処理"
    '/// メイン処理
    Private Sub subMain_Syori()

        ' subGROUP_Get must fill mintGroup and mintGROUP_Max before the table columns and every
        ' query's key list are built from them.
        Call subGROUP_Get()             ''項目ＭＡＸ値　取得
        Call subDataTable_Name()

        pbrsyori.Maximum = 40

        Dim int順 As Integer

        ' Items run in ascending order. DoEvents lets a cancel click run between items, and the
        ' cancel flag is checked after every item, including unselected ones.
        For int順 = 1 To 40
            pbrsyori.Value = int順
            Application.DoEvents()

            If gPara取得(int順).blnGetFlag = True Then

                ' The button caption shows the number of the item being run, so a user sees where
                ' a cancel will take effect.
                btnCancel.Text = "中　止 " & Format(int順, "(#0)")
                btnCancel.Refresh()

                ' The item number decides the source: 1 to 3 are the sales summary, 5 to 14 one
                ' DKUBN each, 16 KUBN 28, 17 distinct customers, 18 tender counts, 19 the latest
                ' points, 21 to 24 SITZT, 26 and 27 KUBN 23 and 24, 29 KUBN 60, and 30 to 32 KUBN
                ' 50.
                Select Case int順
                    Case 1  'URI STR URIAGE
                        Call subMake_SQL_URTZT00(int順)
                    Case 2  'ＨＯＮ
                        Call subMake_SQL_URTZT00(int順)
                    Case 3  '{"GOKEI", "出荷トータル", "　"},
                        Call subMake_SQL_URTZT00(int順)
                    Case 4  '{"HTTOT", "出荷日ｺｰﾄﾞ" , "　"},
                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14
                        Call subMake_SQL_URTZT01(int順)
                    Case 15  'テンタ数
                    Case 16 '売上区分 P
                        Call subMake_SQL_URTZT28(int順)
                    Case 17  '顧客数
                        Call subMake_SQL_顧客数(int順)
                    Case 18
                        Call subMake_SQL_テンダー(int順)
                    Case 19  '最終Point
                        Call subMake_SQL_最終Point(int順)
                    Case 20
                    Case 21, 22, 23, 24
                        Call subMake_SQL_SITZT(int順)
                    Case 25 '在庫
                    Case 26 '発注
                        Call subMake_SQL_URTZT23(int順)
                    Case 27 '納品　出荷
                        Call subMake_SQL_URTZT24(int順)  '/// 24納品は入荷に統合
                    Case 28
                    Case 29 '　費
                        Call subMake_SQL_URTZT60(int順)
                    Case 30, 31, 32 '　費
                        Call subMake_SQL_URTZT50(int順)
                    Case 33
                    Case 34
                    Case 35
                    Case 36
                    Case 37
                    Case 38
                    Case 39 ''合計項目
                    Case 40 ''自項目
                End Select

                ' Runs the text currently in mstrSQL and merges its rows into mdtb合計.
                Call fncDATA_Get()            '/// メインデータ取得処理

            End If
            If gblnCancel = True Then
                Exit For
            End If
        Next
    End Sub
#End Region
#Region "/// 顧客マスター追加"
    '/// 顧客マスター追加
    Private Sub subKMF_Add()
        ' Oracle's (+) marks KMF as the optional side of an outer join. URTZT rows without a
        ' customer record still appear, and NVL turns the missing columns into 0.
        mstrSQL_From &= " , KMF G "
        '     
        mstrSQL_Where &= "  AND A.KAISYA = G.KAISYA(+) "
        '
        mstrSQL_Where &= "  AND A.CCD = G.CCD(+) "
        blnTable(5) = True
    End Sub
#End Region

    '/// 店舗マスター追加
    Private Sub subTENPO_ADD()
        mstrSQL_From &= " , TENPO I "
        '     
        mstrSQL_Where &= "  AND  A.KAISYA = I.KAISYA(+) "
        '
        mstrSQL_Where &= "  AND  A.TENPO  = I.CD(+) "
        blnTable(7) = True
    End Sub

#Region "/// 時間帯マスター追加"
    '/// 時間帯マスター追加
    Private Sub subTimeZone_Add()
        ' Adds the company's SNAME rows with MAIN 5 as subquery F, each with a band number (ESUB)
        ' and a range from EVALUE1 to EVALUE2. subURTZT00_Where adds the range condition that ties
        ' each URTZT row to its band.
        mstrSQL_From &= " ,( SELECT  NVL(E.SUB   ,0)   AS ESUB , NVL(E.VALUE1  ,0 ) AS EVALUE1 "
        mstrSQL_From &= "           ,NVL(E.VALUE2  ,0) AS EVALUE2 "
        mstrSQL_From &= "  FROM SNAME E "
        mstrSQL_From &= " WHERE E.KAISYA = " & gintIni会社 & " AND E.MAIN = 5 ) F "

        blnTable(4) = True
    End Sub
#End Region

    '/// テーブル追加チェック 初期化
    Private Sub subTable_Chk_Clear()
        ' Called at the start of each query, because mstrSQL_From is rebuilt and the previous
        ' query's joins are no longer in it.
        Dim intI As Integer
        For intI = 1 To 10
            blnTable(intI) = False
        Next
    End Sub

#Region "/// Groupリストの作成"
    '/// Groupリストの作成
    Private Sub subGROUP_Get()
        ' For each grouped 基本 item, records which item sits at its group position and raises
        ' mintGROUP_Max to the highest position seen. Items with intGroup 99 are ignored. When two
        ' items share a position, the later item number stays in mintGroup.
        Dim int基本 As Integer

        For int基本 = 1 To 25
            If gPara基本(int基本).intGroup <> 99 Then
                mintGroup(gPara基本(int基本).intGroup) = int基本

                If gPara基本(int基本).intGroup > mintGROUP_Max Then
                    mintGROUP_Max = gPara基本(int基本).intGroup
                End If
            End If
        Next
    End Sub
#End Region

#Region "/// ＳＱＬを実行し一時テーブル作成"

    ''データ取得
    Private Function fncDATA_Get() As Integer
        ' Runs mstrSQL on the shared connection and loads the rows into the accumulated table. It
        ' returns the table's total row count, not just this query's rows. On any error it logs
        ' the SQL, sets the cancel flag, zeroes gintRowCo and returns -1.
        Dim myReader As OracleDataReader = Nothing
        Dim int件数 As Integer

        Try
            With gcmdMate
                .CommandText = mstrSQL
                .Connection = gcnnMate
            End With

            myReader = gcmdMate.ExecuteReader

            ' The aliases in the SELECT equal the prepared column names, so each sum fills its own
            ' column of the keyed row.
            mdtb合計.Load(myReader, LoadOption.PreserveChanges)

            ' Counts all rows accumulated so far, including those from earlier items.
            int件数 = mdtb合計.Rows.Count

        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("," & gstrPGMID, mstrSQL, Nothing)
            gblnCancel = True
            gintRowCo = 0
            int件数 = -1
            ' The reader is closed here on the error path and below on the normal path; returning
            ' from the Catch skips the later Close.
            If myReader IsNot Nothing Then myReader.Close()
            Return int件数
        End Try
        myReader.Close()
        Return int件数

    End Function
#End Region

#Region "///  出荷予定ファイルより件数カウント"
    ''' <summary>
    ''' Items 21 to 24 read SITZT instead of URTZT. The steps match the URTZT builders, but they use
    ''' SITZT's own key and where builders, which support fewer group and filter items.
    ''' </summary>
    Private Sub subMake_SQL_SITZT(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "                     ''項目：完成分
        mstrSQL_Item = ""                        ''項目：完成分
        mstrSQL_From = " FROM  SITZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Group = ""                       ''グループ
        ''     
        ' 
        Call subTable_Chk_Clear()
        Call subSITZT_基本()               ' * Group 基本項目 *
        Call subSITZT_Item(int取得)        ' * Item 項目数 *
        Call subSITZT_Where()              ' ** 抽出条件 **
        '
        mstrSQL = mstrSQL_Head & mstrSQL_Item
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Writes one select column and one GROUP BY term per group position. Position 0 starts the
    ''' GROUP BY with no comma. Later positions add a comma to both lists only for items that write
    ''' a column (date, store, supplier, staff, 予２, 24, 25), so this list must stay in step with the
    ''' cases below.
    ''' </summary>
    Private Sub subSITZT_基本()
        Dim int As Integer
        Dim int順 As Integer

        For int = 0 To mintGROUP_Max
            int順 = mintGroup(int)

            If int = 0 Then
                mstrSQL_Group &= " GROUP BY  "
            Else
                If int順 = C_日付 Or int順 = C_店舗 Or int順 = C_仕入 _
                    Or int順 = C_担当 Or int順 = C_予２ Or int順 = 24 Or int順 = 25 Then
                    mstrSQL_Head &= " , "
                    mstrSQL_Group &= " , "
                End If
            End If

            Select Case int順
                Case C_日付 '日付 'DATE
                    mstrSQL_Head &= " NVL(A.S_DATE,  0 ) AS  " & mstr基本(int順)           ''項目：完成分
                    mstrSQL_Group &= " A.S_DATE "                ''グループ
                    '
                Case C_時間 '時間 'TIME
                    '
                Case C_店舗 '店舗 'TENPO
                    mstrSQL_Head &= " NVL(A.TENPO,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.TENPO "
                    '
                Case C_大分 '大分 'GRUPO
                    '
                Case C_分類 '分類 'BUNRUI
                    '
                Case C_部門 '部門 'BUMON
                    '
                Case C_仕入 '仕入 'SIIRE
                    mstrSQL_Head &= " NVL(A.SIIRE,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.SIIRE "
                    '
                Case C_メー 'メーカー 'MAKER
                    '
                Case C_クラ 'クラス 'CLASS
                    '
                Case C_商品 '商品 'SYOHIN
                    '
                Case C_担当
                    mstrSQL_Head &= " NVL(A.TANTO,  0 )  " & mstr基本(int順)
                    mstrSQL_Group &= " A.TANTO "
                    '
                Case C_顧客
                    '
                Case C_客層  '客層  'KSO
                    '
                Case C_酒級 '酒級 'SYUKYU
                    '
                Case C_予１
                    ''
                Case C_予２ '予２ 'YOBI2
                    mstrSQL_Head &= " NVL(A.DENP,   0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.DENP "
                    '
                Case C_予３ '予３ 'DUMY2
                    ''
                Case C_時間帯 '時間帯 'SIKEN
                    ''
                Case C_予５ '予５　
                    ''
                Case C_予６ '予６ 'YOBI6
                    ''
                Case 21
                Case 22
                Case 23
                Case 24
                    mstrSQL_Head &= " NVL(I.GRUP,  0 ) AS " & mstr基本(int順)
                    ' Groups on the same NVL expression that is selected, as Oracle requires for a
                    ' grouped select column. The value comes from the joined store master I.
                    mstrSQL_Group &= " NVL(I.GRUP,0) "
                    '
                    ''テーブル無ければ追加
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 25
                    mstrSQL_Head &= " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " NVL(I.GYOUTAICD,0) "
                    ''テーブル無ければ追加
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
            End Select
        Next
    End Sub

#Region "明細項目"
    '/// 項目集計（明細項目含む）
    Private Sub subSITZT_Item(ByVal int取得 As Integer)
        ' Each SITZT item fixes its KUBN filter: 21 takes 1 and 11, 22 takes 2 and 12, 23 takes 3
        ' and 24 takes 4. All four then share the same column mapping.
        If int取得 = 21 Then
            mstrSQL_Where &= "  AND A.KUBN IN ( 1 , 11 ) "
        ElseIf int取得 = 22 Then
            mstrSQL_Where &= "  AND A.KUBN IN ( 2 , 12 )"
        ElseIf int取得 = 23 Then
            mstrSQL_Where &= "  AND A.KUBN  = 3 "
        ElseIf int取得 = 24 Then
            mstrSQL_Where &= "  AND A.KUBN  = 4 "
        End If

        subItemSITZT_通常(int取得)
    End Sub

#Region " 売上項目 	通常項目"
    ''' <summary>
    ''' Maps each detail to its own SITZT column (TKOSU, TDKEI, TDKEIS, the three tax bases, TAXKIN,
    ''' TDKEIN, NEBIKI, SORYO), summed with NULL read as 0. Details without a case leave their table
    ''' column at 0.
    ''' </summary>
    Private Sub subItemSITZT_通常(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer

        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                        mstrSQL_Item &= " ,SUM(NVL(A.TKOSU  ,0 )) AS " & strNo
                    Case 3          '// 売上金額
                        mstrSQL_Item &= " ,SUM(NVL(A.TDKEI  ,0 )) AS " & strNo
                    Case 4          '// 売上消費税相当額
                        mstrSQL_Item &= " ,SUM(NVL(A.TDKEIS  ,0 )) AS " & strNo
                    Case 5          '// 売上小計
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.SZEI_TAISYO_D ,0 )) AS " & strNo
                    Case 9          '// 内税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.UZEI_TAISYO_D ,0 )) AS " & strNo
                    Case 10        '// 非課税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.HZEI_TAISYO_D ,0 )) AS " & strNo
                    Case 11        '// 外税額
                        mstrSQL_Item &= " ,SUM(NVL(A.TAXKIN ,0 )) AS " & strNo
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                        mstrSQL_Item &= " ,SUM(NVL(A.TDKEIN ,0 )) AS " & strNo
                    Case 14        '// 値引後計
                        mstrSQL_Item &= " ,SUM(NVL(A.NEBIKI ,0 )) AS " & strNo
                    Case 15        '// 送料
                        mstrSQL_Item &= " ,SUM(NVL(A.SORYO ,0 )) AS " & strNo
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region
#End Region

#Region "/// 合計項目"
    ''' <summary>
    ''' Adds SITZT filters for each 基本 item whose filter flag is on. Equal bounds give "=". From 0
    ''' with To at or above the item's all-value adds nothing: 99999999 for date, 9999 for store,
    ''' 999999 for supplier, 9999999999999 for staff, 999 for 24 and 25. Any other range gives an
    ''' inclusive BETWEEN. Store and supplier use the IN list instead when multi-selection is on.
    ''' </summary>
    Private Sub subSITZT_Where()
        Dim intNO As Integer

        For intNO = 1 To 25
            If gPara基本(intNO).blnWhereFlag = True Then

                Select Case intNO
                    Case C_日付  '日付
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.S_DATE = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 99999999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.S_DATE BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If

                    Case C_時間  '時間

                    Case C_店舗
                        If mblnTenpoFree = True Then
                            mstrSQL_Where &= "  AND  A.TENPO " & mstrWhereInTenpo
                        Else

                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  A.TENPO = " & gPara基本(intNO).lngFrom
                            ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999 Then
                                'オール指定 如何にも限らず　オール抽出
                            Else
                                mstrSQL_Where &= "  AND  A.TENPO  BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If
                    Case 4  '歳台
                    Case 5  '年齢
                    Case 6  '年代
                    Case C_仕入  '仕入
                        If mblnSiireFree = True Then
                            mstrSQL_Where &= "  AND  A.SIIRE " & mstrWhereInSiire
                        Else

                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  A.SIIRE = " & gPara基本(intNO).lngFrom
                            ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 999999 Then
                                'オール指定 如何にも限らず　オール抽出
                            Else
                                mstrSQL_Where &= "  AND  A.SIIRE BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If

                    Case 8  '出荷更正区分
                    Case 9  '相殺区分
                    Case 10  'ダミー
                    Case C_担当  '担当者
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.TANTO = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999999999999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.TANTO BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case 12  '客層
                    Case C_客層  '客層ランク
                    Case 14  'ダミー
                    Case 15 'レシート番号
                    Case 16  '伝票区分
                    Case 17  'ダミー
                    Case C_時間帯  '時間帯 
                    Case C_予５
                    Case C_予６
                    Case 21
                    Case 22
                    Case 23
                    ' For the store-master items the all-value check comes first. The TENPO join
                    ' is added only when a real filter needs it, or it is already present from the
                    ' key builder.
                    Case 24
                        If (gPara基本(intNO).lngFrom = 0) And (gPara基本(intNO).lngTo >= 999) Then
                        Else
                            '***
                            If blnTable(7) = False Then Call subTENPO_ADD()
                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  NVL(I.GRUP, 0 ) = " & gPara基本(intNO).lngFrom
                            Else
                                mstrSQL_Where &= "  AND  NVL(I.GRUP, 0 ) BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If
                    Case 25
                        'オール指定 オール抽出
                        If (gPara基本(intNO).lngFrom = 0) And (gPara基本(intNO).lngTo >= 999) Then
                        Else
                            '***
                            If blnTable(7) = False Then Call subTENPO_ADD()
                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  NVL(I.GYOUTAICD, 0 ) = " & gPara基本(intNO).lngFrom
                            Else
                                mstrSQL_Where &= "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If
                End Select
            End If
        Next
    End Sub
#End Region
#End Region

#Region "/// テーブル名からSQL文をを作成(URTZT00) ２３０"
    ''' <summary>
    ''' Items 1 to 3 read URTZT sales rows with DKUBN 0. With groups date and store and detail 1,
    ''' the query reads in outline: SELECT NVL(A.S_DATE,0) AS GDATE , NVL(A.TENPO,0) AS GTENPO
    ''' ,SUM(NVL(A.DATA1,0)) AS URI_KSUU FROM URTZT A WHERE ... GROUP BY A.S_DATE , A.TENPO.
    ''' </summary>
    Private Sub subMake_SQL_URTZT00(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Group = ""
        '
        '
        Call subTable_Chk_Clear()                           ' * テーブル ﾁｪｯｸｸﾘｳ 
        '
        Call suburtzt00_基本()                              ' * Group 基本項目 * 
        Call subURTZT00_Item(int取得)                       '項目集計(URTZT00)  opgシートのID:１０
        Call subURTZT00_Where()                             ' * Where抽出条件
        '
        mstrSQL = mstrSQL_Head & mstrSQL_Item
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' The URTZT key builder, shared by every URTZT query. Its comma list (date, time, store, 大分,
    ''' staff, customer, 客層, 予１, 予２, 予６, 22, 23, 24, 25, time band) must name exactly the items
    ''' whose case writes a column. The time band, 予６, 24 and 25 also add their joined table, each
    ''' at most once per query through blnTable.
    ''' </summary>
    Private Sub suburtzt00_基本()
        Dim int As Integer
        Dim int順 As Integer

        For int = 0 To mintGROUP_Max
            int順 = mintGroup(int)
            '
            If int = 0 Then
                mstrSQL_Group &= " GROUP BY  "
            Else
                If int順 = C_日付 Or int順 = C_時間 Or int順 = C_店舗 Or int順 = C_大分 Or int順 = C_担当 Or int順 = C_顧客 Or int順 = C_客層 Or int順 = C_予１ _
               Or int順 = C_予２ Or int順 = C_予６ Or int順 = 22 Or int順 = 23 Or int順 = 24 Or int順 = 25 Or int順 = C_時間帯 Then
                    mstrSQL_Head &= " , "
                    mstrSQL_Group &= " , "
                End If
            End If

            Select Case int順
                Case C_日付 '日付 'DATE
                    mstrSQL_Head &= " NVL(A.S_DATE,  0 ) AS  " & mstr基本(int順)           ''項目：完成分
                    mstrSQL_Group &= " A.S_DATE "                ''グループ
                    '
                Case C_時間 '時間 'TIME
                    mstrSQL_Head &= " NVL(A.UTIME,  0 ) AS  " & mstr基本(int順)           ''項目：完成分
                    mstrSQL_Group &= " A.UTIME "                ''グループ
                    '
                Case C_店舗 '店舗 'TENPO
                    mstrSQL_Head &= " NVL(A.TENPO,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.TENPO "
                    '
                Case C_大分
                    ' Items 4 (C_大分) and 15 (C_予１) both read REGNO, but under different column
                    ' names: GREGNO and GREG.
                    mstrSQL_Head &= " NVL(A.REGNO,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.REGNO "
                    '
                Case C_分類 '分類 'BUNRUI
                    '
                Case C_部門 '部門 'BUMON
                    '
                Case C_仕入 '仕入 'SIIRE
                    '
                Case C_メー 'メーカー 'MAKER
                    '
                Case C_クラ 'クラス 'CLASS
                    '
                Case C_商品 '商品 'SYOHIN
                    '
                Case C_担当
                    mstrSQL_Head &= " NVL(A.TANTO,  0 )  " & mstr基本(int順)
                    mstrSQL_Group &= " A.TANTO "
                    '
                Case C_顧客
                    mstrSQL_Head &= " NVL(A.KYAKU,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.KYAKU "
                    '
                Case C_客層  '客層  'KSO
                    mstrSQL_Head &= " NVL(A.KYKSO,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.KYKSO "
                    '
                Case C_酒級 '酒級 'SYUKYU
                    '
                Case C_予１
                    mstrSQL_Head &= " NVL(A.REGNO,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.REGNO "
                    '
                Case C_予２ '予２ 'YOBI2
                    mstrSQL_Head &= " NVL(A.DENP,   0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.DENP "

                Case C_予３
                    ''
                    '
                Case C_時間帯
                    ' The band number comes from the joined SNAME subquery F. subURTZT00_Where
                    ' adds the matching range condition whenever this item is grouped.
                    mstrSQL_Head &= " NVL(F.ESUB,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " NVL(F.ESUB ,0) "
                    If blnTable(4) = False Then
                        Call subTimeZone_Add()
                    End If

                Case C_予５
                    ''

                Case C_予６
                    mstrSQL_Head &= " NVL(G.CHIKU, 0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " G.CHIKU "
                    '
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If

                Case 21
                    ''

                Case 22 '区分
                    mstrSQL_Head &= " NVL(A.DKUBN,   0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.DKUBN "

                Case 23 '売上
                    mstrSQL_Head &= " NVL(A.DATA3,   0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " A.DATA3 "

                Case 24
                    mstrSQL_Head &= " NVL(I.GRUP,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " NVL(I.GRUP,0) "
                    '
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If

                Case 25
                    mstrSQL_Head &= " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int順)
                    mstrSQL_Group &= " NVL(I.GYOUTAICD,0) "
                    '
                    '
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' All three items filter on DKUBN 0 and differ only in KUBN: 1 takes 1 and 11, 2 takes 2 and
    ''' 12, and 3 takes all four. Any other item number adds the DKUBN filter but no columns.
    ''' </summary>
    Private Sub subURTZT00_Item(ByVal int取得 As Integer)
        ''追加
        mstrSQL_Where &= "  AND A.DKUBN  = 0 "
        ''売掛金額
        Select Case int取得
            Case 1 'URI オンライン
                mstrSQL_Where &= "  AND A.KUBN  IN ( 1 , 11 ) "
                Call subItem00_通常(int取得) '
            Case 2 'POS
                mstrSQL_Where &= "  AND A.KUBN  IN ( 2 , 12 ) "
                Call subItem00_通常(int取得) '
            Case 3
                mstrSQL_Where &= "  AND A.KUBN  IN ( 1, 2 , 11 , 12 ) "
                Call subItem00_通常(int取得) '
                '
        End Select
    End Sub

#Region " 売上項目 	通常項目"
    ''' <summary>
    ''' Detail 5 is computed in SQL as the sum of DATA3 minus the sums of DATA10 and DATA11. A row
    ''' with DATA3 1100, DATA10 100 and DATA11 0 contributes 1000. The other details map one to one:
    ''' 1 is DATA1, 2 is DATA2, 6 is DATA4, 7 is DATA6, and 8 to 12 are DATA7 to DATA11.
    ''' </summary>
    Private Sub subItem00_通常(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer

        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 2          '// 組数科目
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA2  ,0 )) AS " & strNo
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計    'TOTAL
                        mstrSQL_Item &= " ,+SUM(NVL(A.DATA3  ,0 )) "
                        mstrSQL_Item &= "  -SUM(NVL(A.DATA10 ,0 )) "
                        mstrSQL_Item &= "  -SUM(NVL(A.DATA11 ,0 )) AS " & strNo
                    Case 6          '// 値引金額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA4  ,0 )) AS " & strNo
                    Case 7          '// 売上原価
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA6  ,0 )) AS " & strNo
                    Case 8          '// 外税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA7  ,0 )) AS " & strNo
                    Case 9          '// 内税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA8  ,0 )) AS " & strNo
                    Case 10        '// 非課税対象額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA9  ,0 )) AS " & strNo
                    Case 11        '// 外税額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA10 ,0 )) AS " & strNo
                    Case 12        '// 内税額
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA11 ,0 )) AS " & strNo
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' The shared URTZT filter builder, run after the item builder. Ranges follow the same equal,
    ''' all-value and BETWEEN rule as the SITZT builder, with URTZT's own all-values (for example
    ''' 99999 for store). With both date and time filters on, the date case adds nothing and the
    ''' time case adds one combined range. A time filter alone adds no condition.
    ''' </summary>
    Private Sub subURTZT00_Where()
        Dim intNO As Integer
        Dim 値１ As Long
        Dim 値２ As Long

        For intNO = 1 To 25
            '時間帯
            If gPara基本(intNO).intGroup <> 99 And intNO = C_時間帯 Then
                ' A grouped time band needs this range condition whether or not its filter flag is
                ' set; without it, every URTZT row would pair with every band row. The join is
                ' added here if the key builder has not already added it.
                mstrSQL_Where &= "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "
                If blnTable(4) = False Then
                    Call subTimeZone_Add()
                End If
            End If
            If gPara基本(intNO).blnWhereFlag = True Then

                Select Case intNO
                    Case C_日付  '日付
                        If gPara基本(C_時間).blnWhereFlag = True Then ''一つの条件で抽出時に　スキップ
                        ElseIf gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.S_DATE = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 99999999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.S_DATE BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If

                    Case C_時間   '時間
                        If gPara基本(C_日付).blnWhereFlag = True Then
                            値１ = gPara基本(C_日付).lngFrom * 1000000 + gPara基本(intNO).lngFrom
                            値２ = gPara基本(C_日付).lngTo * 1000000 + gPara基本(intNO).lngTo
                            ' The combined value puts the date in front of a six-digit time, so
                            ' date value 12 with time 83000 gives 12083000. One BETWEEN then runs
                            ' from the first date and time to the last, rather than covering the
                            ' same hours on every day.
                            mstrSQL_Where &= "  AND  (A.S_DATE * 1000000) + A.UTIME  BETWEEN " & 値１ & " AND " & 値２
                        End If

                    Case C_店舗
                        If mblnTenpoFree = True Then
                            mstrSQL_Where &= "  AND  A.TENPO " & mstrWhereInTenpo
                        Else

                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  A.TENPO = " & gPara基本(intNO).lngFrom
                            ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 99999 Then
                                'オール指定 如何にも限らず　オール抽出
                            Else
                                mstrSQL_Where &= "  AND  A.TENPO  BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If

                    Case 4  '分類
                    Case 5  '大部門
                    Case 6  '仕入
                    Case 7  'レギュラー
                    Case 8  '店
                    Case 9  '売上区分
                    Case 10  'ダミー
                    Case C_担当  '担当者
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.TANTO = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999999999999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.TANTO BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case C_顧客  '顧客
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.KYAKU = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999999999999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.KYAKU BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case C_客層  '客層ランク
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.KYKSO = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.KYKSO BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case 14  'ダミー
                    Case 15 'レシート番号
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.REGNO = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.REGNO BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case 16  '売上区分
                    Case C_予３
                    Case C_時間帯
                    Case C_予５
                    ' The customer-area filter needs the KMF join. An all-value range, From 0 with
                    ' To at 99999 or more, adds neither the join nor a condition.
                    Case C_予６ 'チク
                        ''
                        If (gPara基本(intNO).lngFrom = 0) And (gPara基本(intNO).lngTo >= 99999) Then
                        Else
                            '***
                            If blnTable(5) = False Then Call subKMF_Add()
                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  NVL(G.CHIKU , 0) = " & gPara基本(intNO).lngFrom
                            Else
                                mstrSQL_Where &= "  AND  NVL(G.CHIKU , 0 ) BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If
                    Case 21 '大分
                    Case 22 '区分
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.DKUBN = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 11 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.DKUBN BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case 23 '売上
                        If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                            mstrSQL_Where &= "  AND  A.DATA3 = " & gPara基本(intNO).lngFrom
                        ElseIf gPara基本(intNO).lngFrom = 0 And gPara基本(intNO).lngTo >= 9999 Then
                            'オール指定 如何にも限らず　オール抽出
                        Else
                            mstrSQL_Where &= "  AND  A.DATA3 BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                        End If
                    Case 24
                        'オール指定 オール抽出
                        If (gPara基本(intNO).lngFrom = 0) And (gPara基本(intNO).lngTo >= 999) Then
                        Else
                            '***
                            If blnTable(7) = False Then Call subTENPO_ADD()
                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  NVL(I.GRUP, 0 ) = " & gPara基本(intNO).lngFrom
                            Else
                                mstrSQL_Where &= "  AND  NVL(I.GRUP, 0 ) BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If

                    Case 25
                        'オール指定 オール抽出
                        If (gPara基本(intNO).lngFrom = 0) And (gPara基本(intNO).lngTo >= 999) Then
                        Else
                            '***
                            If blnTable(7) = False Then Call subTENPO_ADD()
                            If gPara基本(intNO).lngFrom = gPara基本(intNO).lngTo Then
                                mstrSQL_Where &= "  AND  NVL(I.GYOUTAICD, 0 ) = " & gPara基本(intNO).lngFrom
                            Else
                                mstrSQL_Where &= "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & gPara基本(intNO).lngFrom & " AND " & gPara基本(intNO).lngTo
                            End If
                        End If
                    Case Else
                End Select
            End If
            ''
        Next

    End Sub
#End Region

#Region "/// テーブル名からSQL文をを作成(URTZT01 テンダー項目)"
    ''' <summary>
    ''' Items 5 to 14 read sales and return KUBNs 1, 11, 2 and 12 together, with one DKUBN per item.
    ''' </summary>
    Private Sub subMake_SQL_URTZT01(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Where &= "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT01_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Item n filters DKUBN n - 4, so item 7 reads DKUBN 3 and item 14 reads DKUBN 10.
    ''' </summary>
    Private Sub subURTZT01_Item(ByVal int取得 As Integer)
        '〜１０
        Select Case int取得
            Case 5
                mstrSQL_Where &= "  AND A.DKUBN  = 1 "
            Case 6
                mstrSQL_Where &= "  AND A.DKUBN  = 2 "
            Case 7
                mstrSQL_Where &= "  AND A.DKUBN  = 3 "
            Case 8
                mstrSQL_Where &= "  AND A.DKUBN  = 4 "
            Case 9
                mstrSQL_Where &= "  AND A.DKUBN  = 5 "
            Case 10
                mstrSQL_Where &= "  AND A.DKUBN  = 6 "
            Case 11
                mstrSQL_Where &= "  AND A.DKUBN  = 7 "
            Case 12
                mstrSQL_Where &= "  AND A.DKUBN  = 8 "
            Case 13
                mstrSQL_Where &= "  AND A.DKUBN  = 9 "
            Case 14
                mstrSQL_Where &= "  AND A.DKUBN  = 10 "
        End Select
        Call subItem01_通常(int取得) '
    End Sub

#Region " 売上項目 	通常項目"
    ''' <summary>
    ''' Only detail 5 gives a column: the sum of DATA1 for the chosen DKUBN.
    ''' </summary>
    Private Sub subItem01_通常(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer

        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region
#End Region

#Region "/// テーブル名からSQL文をを作成(URTZT24 SK)"
    ''' <summary>
    ''' Item 27 reads URTZT rows with KUBN 24.
    ''' </summary>
    Private Sub subMake_SQL_URTZT24(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Where &= "  AND  A.KUBN   = 24 "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT24_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Detail 5 sums DATA1; the other details have no source here.
    ''' </summary>
    Private Sub subURTZT24_Item(ByVal int取得 As Integer)
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA1  ,0 )) AS " & strNo
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region

#Region "/// テーブル名からSQL文をを作成(URTZT28 SK)"
    ''' <summary>
    ''' Item 16 reads URTZT rows with KUBN 28, and its item builder narrows this further to DKUBN
    ''' 28.
    ''' </summary>
    Private Sub subMake_SQL_URTZT28(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Where &= "  AND  A.KUBN   = 28 "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT28_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Details 17, 18 and 19 sum DATA2, DATA3 and DATA4 of those rows.
    ''' </summary>
    Private Sub subURTZT28_Item(ByVal int取得 As Integer)
        mstrSQL_Where &= "  AND A.DKUBN  = 28 "
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                    Case 17        '　  '客数
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA2  ,0 )) AS " & strNo
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA3  ,0 )) AS " & strNo

                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                        mstrSQL_Item &= " ,SUM(NVL(A.DATA4  ,0 )) AS " & strNo

                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub
#End Region

#Region "/// 最終Point"
#Region "/// テーブル名からSQL文をを作成(URTZT00) ２３０"
    ''' <summary>
    ''' Item 19 joins URTZT A to subquery C. Assigning Nothing works as an empty start, because VB
    ''' concatenation treats Nothing as an empty string. The point-specific FROM piece is joined to
    ''' the common one with ", ", and its WHERE piece follows the common conditions.
    ''' </summary>
    Private Sub subMake_SQL_最終Point(ByVal int取得 As Integer)
        mstrSQL = Nothing
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = Nothing
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_From1 = Nothing
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        mstrSQL_Group = Nothing

        '
        Call subTable_Chk_Clear()                           ' * テーブル ﾁｪｯｸｸﾘｳ 
        '
        Call suburtzt00_基本()                              ' * Group 基本項目 * 
        ' The From1 and Where1 pieces stay separate from the common strings, so the joins and
        ' conditions added by the key and where builders remain in the common From and Where.
        Call subURTZT最終Point_Item(int取得)                       '項目集計(URTZT00)  opgシートのID:１０
        Call subURTZT最終Point_From1(int取得)
        Call subURTZT00_Where()                             ' * Where抽出条件
        Call subURTZT最終Point_Where1(int取得)
        '
        mstrSQL = mstrSQL_Head & mstrSQL_Item
        mstrSQL = mstrSQL & mstrSQL_From & ", " & mstrSQL_From1 & mstrSQL_Where & mstrSQL_Where1 & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Details 16 to 20 read DATA1 to DATA5 of the DKUBN 28 rows, summed per group when grouping is
    ''' active.
    ''' </summary>
    Private Sub subURTZT最終Point_Item(ByVal int取得 As Integer)
        mstrSQL_Where &= "  AND A.DKUBN  = 28 "
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        Dim strSUM As String = ""
        strItem = mstr取得(int取得)
        ' Alone, the item lists the point rows, detail 16 first with no comma. With group keys the
        ' columns follow the group columns and are summed per group.
        If mintGROUP_Max >= 0 Then strSUM = "SUM"
        '
        For int = 1 To 30
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    Case 29         '// 非課税商品明細科目
                    Case 30         '// 消費税課税対象明細科目
                    Case 1          '// 数量科目
                    Case 2          '// 組数科目
                    Case 3          '// 売上金額
                    Case 4          '// 売上消費税相当額
                    Case 5          '// 売上小計
                    Case 6          '// 値引金額
                    Case 7          '// 売上原価
                    Case 8          '// 外税対象額
                    Case 9          '// 内税対象額
                    Case 10        '// 非課税対象額
                    Case 11        '// 外税額
                    Case 12        '// 内税額
                    Case 13        '// 売上計
                    Case 14        '// 値引後計
                    Case 15        '// 送料
                    Case 16        '　  'P
                        If mintGROUP_Max >= 0 Then mstrSQL_Item &= " ,"
                        mstrSQL_Item &= "  " & strSUM & "(NVL(A.DATA1  ,0 )) AS " & strNo '　  'P
                    Case 17        '　  '客数
                        mstrSQL_Item &= " ," & strSUM & "(NVL(A.DATA2  ,0 )) AS " & strNo '　  '客数
                    Case 18        '  '　　　　　　　　　　　　　　　（来店)
                        mstrSQL_Item &= " ," & strSUM & "(NVL(A.DATA3  ,0 )) AS " & strNo '  '　　　　　　　　　　　　　　　（来店)
                    Case 19        '' 　　　　　　　　　　　　　　　（行数)
                        mstrSQL_Item &= " ," & strSUM & "(NVL(A.DATA4  ,0 )) AS " & strNo '' 　　　　　　　　　　　　　　　（行数)
                    Case 20        ''' 　　　　　　　　　　　　　　　(点数)
                        mstrSQL_Item &= " ," & strSUM & "(NVL(A.DATA5  ,0 )) AS " & strNo ''' 　　　　　　　　　　　　　　　(点数)
                    Case 21           'SMの売上
                    Case 22           'SHの売上
                    Case 23           'SNの売上
                    Case 24           'SBの売上
                    Case 25           'SSの売上
                    Case 26           'N
                    Case 27           '支
                    Case 28           'T
                End Select
            End If
        Next
    End Sub

#End Region
    ''' <summary>
    ''' Subquery C takes DKUBN 28 rows for one customer (the converted customer From value) dated
    ''' before the date To value. It lists each distinct date, store, REGNO, DENP and GYO, with
    ''' TIMES as the latest date times 1000000 plus time. Both bounds are read whether or not their
    ''' filter flags are set.
    ''' </summary>
    Private Sub subURTZT最終Point_From1(ByVal int取得 As Integer)

        mstrSQL_From1 &= "  (SELECT NVL(B.S_DATE,0) AS S_DATE,"
        mstrSQL_From1 &= "          NVL(B.TENPO, 0) AS TENPO, "
        mstrSQL_From1 &= "          NVL(B.REGNO, 0) AS REGNO, "
        mstrSQL_From1 &= "          NVL(B.DENP,  0) AS DENP,  "
        mstrSQL_From1 &= "          NVL(B.GYO,   0) AS GYO,   "
        mstrSQL_From1 &= "          MAX(NVL(B.S_DATE,0) * 1000000 + NVL(B.UTIME,0)) AS TIMES"
        mstrSQL_From1 &= "   FROM  URTZT B"
        mstrSQL_From1 &= "   WHERE B.KAISYA = " & gintIni会社
        mstrSQL_From1 &= "     AND B.S_DATE < " & gPara基本(C_日付).lngTo
        mstrSQL_From1 &= "     AND B.KYAKU  = " & gPara基本(C_顧客).lngFrom '顧客CCD
        mstrSQL_From1 &= "     AND B.DKUBN  = 28"
        mstrSQL_From1 &= "     AND B.DELDATE = 0"
        mstrSQL_From1 &= "   GROUP BY B.S_DATE, B.TENPO, B.REGNO, B.DENP, B.GYO"
        mstrSQL_From1 &= "  ) C"

    End Sub

    ''' <summary>
    ''' Joins A to C on all five of C's group keys, so only A rows matching one of C's key
    ''' combinations are kept. TIMES is not part of the join.
    ''' </summary>
    Private Sub subURTZT最終Point_Where1(ByVal int取得 As Integer)
        mstrSQL_Where1 &= "  AND  A.S_DATE = C.S_DATE"
        mstrSQL_Where1 &= "  AND  A.TENPO  = C.TENPO "
        mstrSQL_Where1 &= "  AND  A.REGNO  = C.REGNO "
        mstrSQL_Where1 &= "  AND  A.DENP   = C.DENP  "
        mstrSQL_Where1 &= "  AND  A.GYO    = C.GYO   "
    End Sub
#End Region

#Region "/// 顧客数用のテーブル名作成(URTZT00)"

    ''' <summary>
    ''' Item 17 reads sales and return KUBNs together, and its item builder adds the DKUBN and
    ''' customer conditions.
    ''' </summary>
    Private Sub subMake_SQL_顧客数(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "
        '
        mstrSQL_Where &= "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
        mstrSQL_Group = ""
        '
        Call subTable_Chk_Clear()
        '
        Call suburtzt00_基本()              ' * Group 基本項目 * 
        Call subURTZT顧客数_Item(int取得)       '項目集計
        Call subURTZT00_Where()             '抽出条件
        mstrSQL = mstrSQL_Head & mstrSQL_Item  '* 完成 *
        mstrSQL = mstrSQL & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Rows with KYAKU 0 or below are excluded, so only positive customer numbers are counted. Only
    ''' detail 22 gives a column.
    ''' </summary>
    Private Sub subURTZT顧客数_Item(ByVal int取得 As Integer)
        ''追加
        mstrSQL_Where &= "  AND A.DKUBN  = 0 "
        ''追加
        mstrSQL_Where &= "  AND A.KYAKU  > 0 "
        ''
        Dim strItem As String
        Dim strNo As String
        Dim int As Integer
        strItem = mstr取得(int取得)
        '
        For int = 1 To 25
            If gPara明細(int).blnGetFlag Then
                strNo = strItem & mstr明細(int)
                Select Case int
                    ' DECODE without a default gives NULL for every other KUBN, and
                    ' COUNT(DISTINCT) skips NULLs, so each term counts distinct customers within
                    ' one KUBN only. Sales (KUBN 1, 2) are added and their returns (11, 12)
                    ' subtracted. Example: customers 7 and 8 under KUBN 1, customer 9 under KUBN 2
                    ' and customer 8 under KUBN 11 give 2 + 1 - 1 = 2.
                    Case 22 '区分
                        ''1+
                        mstrSQL_Item &= " , + NVL(COUNT(DISTINCT (DECODE(A.KUBN,1,A.KYAKU))),0)  "
                        mstrSQL_Item &= "   + NVL(COUNT(DISTINCT (DECODE(A.KUBN,2,A.KYAKU))),0)  "
                        mstrSQL_Item &= "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,11,A.KYAKU))),0)  "
                        mstrSQL_Item &= "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,12,A.KYAKU))),0) AS " & strNo
                End Select
            End If
        Next
    End Sub
#End Region


End Class
