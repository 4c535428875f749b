''' <summary>
''' Filters, group keys and sorting, on five tender slips (item 18, detail 5 sums DATA1):
''' slip, date, time, store, customer CD (CCD), tier, DKUBN, DATA1, DATA3. Customers 101 and 102 are
''' in KMF (districts 5, 6), stores 1 and 2 in TENPO (groups 1, 2; business types 7, 8), and the
''' time zones are 1 (0 - 115959) and 2 (120000 - 235959).
''' </summary>
Public Class 条件テスト

    ''' <summary>
    ''' Each call builds a fresh database with five slips, each with its own DENP, REGNO, TANTO,
    ''' KYKSO and DKUBN. Only slips 1 and 2 have customers in KMF and stores in TENPO. Slip 5 has
    ''' store, customer and CCD 0. Every run asks for item 18 with detail 5, then applies subSet.
    ''' </summary>
    Private Function fncRun伝票(ByVal subSet As Action(Of mFrm集計合計)) As DataTable
        Call subDB作成()
        Call subInsert("URTZT", "DENP,REGNO,TANTO,KUBN,S_DATE,UTIME,TENPO,KYAKU,CCD,KYKSO,DKUBN,DATA1,DATA3",
                       1, 1, 11, 1, 20261201, 100000, 1, 101, 9001, 1, 1, 10, 100,
                       2, 2, 12, 1, 20261202, 80000, 2, 102, 9002, 2, 2, 20, 200,
                       3, 3, 13, 11, 20261202, 200000, 3, 103, 103, 3, 3, 30, 300,
                       4, 4, 14, 2, 20261203, 120000, 15, 104, 104, 4, 4, 40, 400,
                       5, 5, 15, 12, 20261204, 130000, 0, 0, 0, 5, 5, 50, 500)
        Call subInsert("KMF", "CD,CCD,CHIKU", 101, 9001, 5, 102, 9002, 6)
        Call subInsert("TENPO", "CD,GRUP,GYOUTAICD", 1, 1, 7, 2, 2, 8)
        ' The two SNAME rows under MAIN 5 give the time zones. Slips 1 (100000) and 2 (80000) fall
        ' in zone 1, and slips 3, 4 and 5 fall in zone 2.
        Call subInsert("SNAME", "MAIN,SUB,VALUE1,VALUE2", 5, 1, 0, 115959, 5, 2, 120000, 235959)
        Return fncRun(Sub(f)
                          f.gPara取得(18).blnGetFlag = True
                          f.gPara明細(5).blnGetFlag = True
                          subSet(f)
                      End Sub).gudtOutTable_1
    End Function

    ''' <summary>
    ''' Turns on item int基本's range filter from lngFrom to lngTo.
    ''' </summary>
    Private Shared Sub sub条件(ByVal frm As mFrm集計合計, ByVal int基本 As Integer, ByVal lngFrom As Long, ByVal lngTo As Long)
        frm.gPara基本(int基本).blnWhereFlag = True
        frm.gPara基本(int基本).lngFrom = lngFrom
        frm.gPara基本(int基本).lngTo = lngTo
    End Sub

    ''' <summary>
    ''' Grouping on slip (item 16) gives one GDENP row per slip kept. For example, item 3 with
    ''' stores 2 to 3 keeps slips 2 and 3, and item 25 with business type 7 reaches store 1 through
    ''' TENPO and keeps slip 1. A time range alone (item 2) is expected to keep all five slips.
    ''' </summary>
    <TestCase(1, 20261202, 20261202, "2 / 3")>
    <TestCase(1, 20261202, 20261203, "2 / 3 / 4")>
    <TestCase(1, 0, 99999999, "1 / 2 / 3 / 4 / 5")>
    <TestCase(2, 90000, 190000, "1 / 2 / 3 / 4 / 5")>
    <TestCase(3, 2, 3, "2 / 3")>
    <TestCase(11, 12, 12, "2")>
    <TestCase(12, 9001, 103, "1 / 2 / 3")>
    <TestCase(13, 2, 3, "2 / 3")>
    <TestCase(15, 1, 1, "1")>
    <TestCase(20, 5, 5, "1")>
    <TestCase(22, 2, 2, "2")>
    <TestCase(23, 300, 300, "3")>
    <TestCase(24, 2, 2, "2")>
    <TestCase(25, 7, 7, "1")>
    Public Sub 条件は範囲の伝票だけを集める(ByVal int基本 As Integer, ByVal lngFrom As Long, ByVal lngTo As Long, ByVal str伝票 As String)
        Dim dtb As DataTable = fncRun伝票(Sub(f)
                                            f.gPara基本(16).intGroup = 0
                                            sub条件(f, int基本, lngFrom, lngTo)
                                        End Sub)
        Assert.AreEqual(str伝票, fncText(dtb, "GDENP"))
    End Sub

    <Test>
    Public Sub 日付と時間は一続きの範囲になる()
        Dim dtb As DataTable = fncRun伝票(Sub(f)
                                            f.gPara基本(16).intGroup = 0
                                            sub条件(f, 1, 20261201, 20261202)
                                            sub条件(f, 2, 90000, 190000)
                                        End Sub)
        Assert.AreEqual("1 / 2", fncText(dtb, "GDENP"))
    End Sub

    <Test>
    Public Sub 店舗の複数選択は範囲に代わり店舗0も含む()
        Dim dtb As DataTable = fncRun伝票(Sub(f)
                                            f.gPara基本(16).intGroup = 0
                                            sub条件(f, 3, 1, 2)
                                            f.mblnTenpoFree = True
                                            f.mudtTENPO_SET = {3, 15, 1}
                                            f.mintTENPO_Free_MAX = 2
                                        End Sub)
        Assert.AreEqual("3 / 4 / 5", fncText(dtb, "GDENP"))
    End Sub

    ''' <summary>
    ''' Rows come in ascending group value. Slips without a KMF or TENPO row gather under 0: GCHIKU
    ''' 0 sums slips 3, 4 and 5 to 30+40+50=120.
    ''' </summary>
    <TestCase(1, "GDATE", "20261201,10 / 20261202,50 / 20261203,40 / 20261204,50")>
    <TestCase(2, "GTIME", "80000,20 / 100000,10 / 120000,40 / 130000,50 / 200000,30")>
    <TestCase(3, "GTENPO", "0,50 / 1,10 / 2,20 / 3,30 / 15,40")>
    <TestCase(4, "GREGNO", "1,10 / 2,20 / 3,30 / 4,40 / 5,50")>
    <TestCase(11, "GTANTO", "11,10 / 12,20 / 13,30 / 14,40 / 15,50")>
    <TestCase(12, "GKAYKU", "0,50 / 101,10 / 102,20 / 103,30 / 104,40")>
    <TestCase(13, "GKYKSO", "1,10 / 2,20 / 3,30 / 4,40 / 5,50")>
    <TestCase(16, "GDENP", "1,10 / 2,20 / 3,30 / 4,40 / 5,50")>
    <TestCase(18, "GTZONE", "1,30 / 2,120")>
    <TestCase(20, "GCHIKU", "0,120 / 5,10 / 6,20")>
    <TestCase(22, "GDKUBN", "1,10 / 2,20 / 3,30 / 4,40 / 5,50")>
    <TestCase(23, "GDATA3", "100,10 / 200,20 / 300,30 / 400,40 / 500,50")>
    <TestCase(24, "GTENGRP", "0,120 / 1,10 / 2,20")>
    <TestCase(25, "GTENGYO", "0,120 / 7,10 / 8,20")>
    Public Sub グループ項目ごとに一行になる(ByVal int基本 As Integer, ByVal strCol As String, ByVal str結果 As String)
        Dim dtb As DataTable = fncRun伝票(Sub(f) f.gPara基本(int基本).intGroup = 0)
        ' URI_DKUBN_URKEI is the detail 5 sum of DATA1 for item 18.
        Assert.AreEqual(str結果, fncText(dtb, strCol & ",URI_DKUBN_URKEI"))
    End Sub

    <Test>
    Public Sub 時間帯と地区と店舗グループは一つのSQLで結合できる()
        Dim dtb As DataTable = fncRun伝票(Sub(f)
                                            f.gPara基本(18).intGroup = 0
                                            f.gPara基本(20).intGroup = 1
                                            f.gPara基本(24).intGroup = 2
                                        End Sub)
        ' Zone 1 splits by district and store group into slip 1 (5,1,10) and slip 2 (6,2,20). Zone
        ' 2's three slips share district 0 and group 0 and sum to 120.
        Assert.AreEqual("1,5,1,10 / 1,6,2,20 / 2,0,0,120", fncText(dtb, "GTZONE,GCHIKU,GTENGRP,URI_DKUBN_URKEI"))
    End Sub

    <Test>
    Public Sub ソートは指定の降順の後にグループ項目で並べる()
        ' Store 1 and then store 0 lead by URI_T1_URKEI descending, and the rest follow in
        ' ascending store order as the group key.
        Dim dtb As DataTable = fncRun伝票(Sub(f)
                                            f.gPara基本(3).intGroup = 0
                                            For int As Integer = 5 To 9
                                                f.gPara取得(int).blnGetFlag = True
                                            Next
                                            f.gParaソート(1).blnSort_Flag = True
                                            f.gParaソート(1).strSort_Name = "URI_T1_URKEI"
                                            f.gParaソート(1).intSort_Type = 1
                                        End Sub)
        Assert.AreEqual("1 / 0 / 2 / 3 / 15", fncText(dtb, "GTENPO"))
    End Sub

End Class
