Imports System.Xml.Linq

''' <summary>Jobs 1, 6 and 8: the start, F3 中止 and F1 終了.</summary>
Public Class StartTests

    Private Shared Function ScreenDefinition() As String
        Return Path.Combine(Application.StartupPath, "INI", "LP2544_日別商品消化率CSV出力.xml")
    End Function

    <Fact>
    Public Sub Start_ShowsTheDefaultsAndTheHeaderFromTheDatabase()
        ' Deleting the file first lets the test see the start write it again.
        File.Delete(ScreenDefinition())
        Dim frm As frmMT2540 = StartScreen()
        Try
            Assert.True(File.Exists(ScreenDefinition()))
            ' Both period boxes start at the first of the current month.
            Assert.Equal(Format(Today, "yyyy/MM/01"), frm.txt売上期間F.Text)
            Assert.Equal(frm.txt売上期間F.Text, frm.txt売上期間T.Text)
            Assert.Equal("0件", frm.lbl選択件数_店舗.Text)
            Assert.Equal("0件", frm.lbl選択件数_品番.Text)
            Assert.True(frm.rbn_商品コード.Checked And frm.rbn_在庫あり.Checked)
            Assert.Equal("日別商品消化率ＣＳＶ出力", frm.CntHP.mcntHP_NAME(0))
            Assert.Equal("山田太郎", frm.CntHP.mcntHP_NAME(9))
            ' Keys 1, 3, 12 and 17 are 終了, 中止, the CSV export and 設定 (Shift+F5, which is 5+12).
            Assert.Equal({True, True, True, True}, {1, 3, 12, 17}.Select(Function(n) frm.CntFP.mcntFPintF_FUNC(n)))
            Assert.True(frm.lblPrinter.Visible)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Start_ReadsTheScreenDefinitionItWroteBefore()
        ' One start and close leaves a definition file behind. Its label text is then changed so
        ' the next start can be seen reading it rather than writing a new one.
        StartScreen().Close()
        Dim strXml As String = File.ReadAllText(ScreenDefinition(), Shift_JIS)
        File.WriteAllText(ScreenDefinition(), strXml.Replace("売上期間*:", "販売期間*:"), Shift_JIS)
        Dim frm As frmMT2540 = StartScreen()
        Try
            Assert.Equal("販売期間*:", frm.lbl売上期間.Text)
        Finally
            frm.Close()
            ' The file is deleted so later tests start without it.
            File.Delete(ScreenDefinition())
        End Try
    End Sub

    <Fact>
    Public Sub Start_InAspModeHidesThePrinterAndTheSettingsKey()
        ' The pair given to StartScreen turns XmlSYS_TYPE from 0 to 1 in the initial settings.
        Dim frm As frmMT2540 = StartScreen("<XmlSYS_TYPE>0<", "<XmlSYS_TYPE>1<")
        Try
            ' The test passes only when both printer labels are hidden.
            Assert.False(frm.lblPrinter.Visible Or frm.lblPrnTitle.Visible)
            Assert.False(frm.CntFP.mcntFPintF_FUNC(17))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub F3_PutsEveryConditionBack()
        Dim frm As frmMT2540 = StartScreen()
        Try
            frm.txt売上期間F.Text = "2026/11/01"
            frm.txt売上期間T.Text = "2026/11/30"
            frm.rbn_品番.Checked = True
            frm.rbn_すべて.Checked = True
            frm.lbl選択件数_店舗.Text = "2件"
            gudt検索条件.intTenpo_Sel = 2
            ' F3 has to undo changes made both on the screen and in gudt検索条件.
            frm.CntFP.cntFkey_Down_Chk(3)
            Assert.Equal(Format(Today, "yyyy/MM/01"), frm.txt売上期間T.Text)
            Assert.Equal("0件", frm.lbl選択件数_店舗.Text)
            Assert.Equal(0, gudt検索条件.intTenpo_Sel)
            Assert.True(frm.rbn_商品コード.Checked And frm.rbn_在庫あり.Checked)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub F1_ClosesAndWritesTheUserAndTheLastCsvFolderBack()
        ' There is no Finally here, because F1 closes the screen itself. The check below accepts
        ' either a disposed or a hidden form.
        Dim frm As frmMT2540 = StartScreen()
        glngIni担当者 = 2
        gstrIniCSV_WRITE_PATHLast = "/tmp/LP2544_last"
        frm.CntFP.cntFkey_Down_Chk(1)
        Assert.True(frm.IsDisposed Or Not frm.Visible)
        Dim xIni As XElement = XElement.Load(IniFile())
        ' The user number 2 is written back padded to five digits.
        Assert.Equal("00002", xIni.Element("Xml担当者").Value)
        Assert.Equal("/tmp/LP2544_last", xIni.Element("XmlCSV_WRITE_PATHLast").Value)
    End Sub
End Class
