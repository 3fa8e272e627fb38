''' <summary>Job 5: F12's search and CSV, on the data of data.sql.</summary>
Public Class ExportTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own screen; the export settings are set again by Export every time.
    ''' </summary>
    Private frm As frmMT2540 = StartScreen()

    ''' <summary>
    ''' These are the expected first four lines: the title, a blank line, the weekday row and the
    ''' column heads. The last three columns are one per store.
    ''' </summary>
    Private Shared ReadOnly strHead() As String = {
        "日別商品消化率ＣＳＶ出力(LP2544)",
        "",
        ",,,,,曜日,火,水,木,金,土",
        "品番,品名,ｶﾗｰ,ｻｲｽﾞ,初回投入日,投入枚数,12月01日,12月02日,12月03日,12月04日,12月05日,合計売上数,累計売上数,売価変更日,ﾌﾟﾛﾊﾟｰ消化率,消化率,期間平均売上,消化日数,合計在庫数,本店,駅前店,郊外店"}

    ''' <summary>
    ''' These are the totals rows shared by both exports. Each starts with a comma, which the
    ''' stock-filter test uses to find the end of the product rows. In the count row, 2+6+3+4+1
    ''' gives 16. In the gross-profit row, 6000−2000 gives 4000.
    ''' </summary>
    Private Shared ReadOnly strTotals() As String = {
        ",,,,合計数,26,2,6,3,4,1,16,17,,,,,,9,7,2,0",
        ",,,,合計売価,88000,6000,24000,13000,12000,3000,58000,61000,,,,,,27000,21000,6000,0",
        ",,,,合計原価,31000,2000,9000,5000,4000,1000,21000,22000,,,,,,9000,7000,2000,0",
        ",,,,合計粗利,,4000,15000,7000,7000,2000,35000,37000"}

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Close()
    End Sub

    <Fact>
    Public Sub ByProductCode_WritesDailySalesRatesStockAndTotals()
        ' In the first row, 8 sold in all out of 17 gives 47.0588%. Then 7 sold in the period over
        ' 5 days gives 1.40000 a day, and 9 in stock at that rate lasts 6.4 days.
        Dim strExpected() As String = strHead.Concat({
            "A100,シャツ赤M,赤,M,2026/11/20,17,2,3,1,1,0,7,8,2026/12/03,41.1765%,47.0588%,1.40000,6.4,9,7,2,0",
            "A100,シャツ青L,青,L,2026/11/20,4,0,0,0,3,1,4,4,,,100.0000%,0.80000,0.0,0,0,0,0",
            "B200,パンツ黒M,黒,M,2026/11/25,3,0,3,0,0,0,3,3,,,100.0000%,0.60000,0.0,0,0,0,0",
            "B200,パンツ白L,白,L,2026/11/25,2,0,0,2,0,0,2,2,,,100.0000%,0.40000,0.0,0,0,0,0"}).Concat(strTotals).ToArray
        Assert.Equal(strExpected, Export(frm, True, frm.rbn_すべて))
    End Sub

    <Fact>
    Public Sub By品番_AddsUpTheCodesOfEach品番()
        ' A100 adds up its two codes: 17+4 gives 21 put in, and 8+4 gives 12 sold, which is
        ' 57.1429%. Then 11 sold over 5 days gives 2.20000, and 9 in stock lasts 4.1 days. The
        ' 33.3333% is 7 over 21.
        Dim strExpected() As String = strHead.Concat({
            "A100,シャツ,,,2026/11/20,21,2,3,1,4,1,11,12,2026/12/03,33.3333%,57.1429%,2.20000,4.1,9,7,2,0",
            "B200,パンツ,,,2026/11/25,5,0,3,2,0,0,5,5,,,100.0000%,1.00000,0.0,0,0,0,0"}).Concat(strTotals).ToArray
        Assert.Equal(strExpected, Export(frm, False, frm.rbn_すべて))
    End Sub

    <Theory>
    <InlineData(True, True, "A100,シャツ赤M")>
    <InlineData(True, False, "A100,シャツ青L|B200,パンツ黒M|B200,パンツ白L")>
    <InlineData(False, True, "A100,シャツ")>
    <InlineData(False, False, "B200,パンツ")>
    Public Sub StockFilter_KeepsOnlyTheProductsOnTheChosenSide(ByVal blnByJan As Boolean, ByVal bln在庫あり As Boolean, ByVal strProducts As String)
        Dim strLines() As String = Export(frm, blnByJan, If(bln在庫あり, frm.rbn_在庫あり, frm.rbn_在庫なし))
        ' The four head lines are skipped and product rows are taken up to the first totals row.
        ' Only the first two fields are kept.
        Dim strFound() As String = strLines.Skip(4).TakeWhile(Function(l) Not l.StartsWith(",")) _
                                           .Select(Function(l) String.Join(",", l.Split(","c).Take(2))).ToArray
        Assert.Equal(strProducts.Split("|"c), strFound)
    End Sub

    <Fact>
    Public Sub NothingToExport_SaysSoAndWritesNoFile()
        ' No stock before the first purchases: every row is left out by 在庫あり.
        Assert.Equal("対象データが存在しません。", Answer(Sub() Assert.Null(Export(frm, True, frm.rbn_在庫あり, "2026/11/01", "2026/11/05")),
                                                   Sub(f) f.Close()))
        ' A store without products: the search itself finds nothing.
        gudt検索条件.intTenpo_Sel = 1
        gudt検索条件.strTENPO_CD = "9"
        ' Export returns Nothing only when fnc対象データ取得 fails, which happens before a file name is
        ' set, so no CSV is written.
        Assert.Equal("対象データが存在しません。", Answer(Sub() Assert.Null(Export(frm, True, frm.rbn_すべて)), Sub(f) f.Close()))
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeWritten_ShowsMessage20()
        ' The folder does not exist, so opening the file for writing fails.
        gobjCommDB.mstrCSV_Write_File_Name = "/nonexistent/LP2544.csv"
        Dim blnWritten As Boolean = True
        Dim strSeen As String = Answer(Sub() blnWritten = CBool(CallPrivate(frm, "fncCSV_Write_Head")), Sub(f) f.Close())
        ' This loads message 20 into mstrMsg_1, so it can be compared with the text the message
        ' box showed.
        gobjCommDB.FncGET_MSG(20, 20)
        Assert.Equal(gobjCommDB.mstrMsg_1, strSeen)
        Assert.False(blnWritten)
    End Sub

    <Fact>
    Public Sub F12_TakesThePeriodAsNumbersAndShowsTheCancelOfTheSaveDialog()
        frm.txt売上期間F.Text = "2026/12/01"
        frm.txt売上期間T.Text = "2026/12/05"
        ' The whole F12 path runs through the panel. The save dialog is modal, and Answer closes
        ' it the way a cancel would.
        Answer(Sub() frm.CntFP.cntFkey_Down_Chk(12), Sub(f) f.Close())
        ' The period was stored as eight-digit numbers before the save dialog opened.
        Assert.Equal(20261201, gudt検索条件.int売上期間F)
        Assert.Equal(20261205, gudt検索条件.int売上期間T)
        gobjCommDB.FncGET_MSG(22, 22)
        Assert.Equal(gobjCommDB.mstrMsg_1, frm.CntFP.mcntFPstrMsg)
    End Sub
End Class
