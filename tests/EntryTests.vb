''' <summary>Jobs 2 and 9: the period boxes, the function keys and the guide text.</summary>
Public Class EntryTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts its own screen
    ''' through StartScreen, and Dispose closes it afterwards.
    ''' </summary>
    Private frm As frmMT2540 = StartScreen()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The screen is closed with NnsExitCheckSh off because a wrong date can still be in a
        ' period box. The flag is then set back on so the next screen starts with it on.
        NnsTextBox.NnsTextBox.NnsExitCheckSh = False
        frm.Close()
        NnsTextBox.NnsTextBox.NnsExitCheckSh = True
    End Sub

    <Fact>
    Public Sub Period_RefusesAWrongDateAndShowsARightOneAsADate()
        frm.txt売上期間F.Focus()
        frm.txt売上期間F.Text = "2026/13/40"
        ' The wrong date stops the move to the To box. Answer closes the message box, and the
        ' focus stays in the From box.
        Assert.Equal("入力の日付が正しくありません", Answer(Sub() frm.txt売上期間T.Focus(), Sub(f) f.Close()))
        Assert.Same(frm.txt売上期間F, frm.ActiveControl)
        frm.txt売上期間F.Text = "20261205"
        frm.txt売上期間T.Focus()
        Assert.Equal("2026/12/05", frm.txt売上期間F.Text)
    End Sub

    <Fact>
    Public Sub Keys_F12OnTheKeyboardChecksAWrongDateLeftInTheBoxFirstAndExportsNothing()
        frm.txt売上期間F.Focus()
        frm.txt売上期間F.Text = "2026/13/40"
        ' The form's own KeyDown handler is called with F12. It checks the date still in the box
        ' before any search, so the period in gudt検索条件 stays at 0.
        Assert.Equal("入力の日付が正しくありません", Answer(Sub() CallPrivate(frm, "frmMT2540_KeyDown", frm, New KeyEventArgs(Keys.F12)), Sub(f) f.Close()))
        Assert.Same(frm.txt売上期間F, frm.ActiveControl)
        Assert.Equal(0, gudt検索条件.int売上期間F)
    End Sub

    <Fact>
    Public Sub Keys_ADisabledKeyDoesNotReachTheScreen()
        frm.CntFP.mcntFPintF_FUNC(12) = False
        ' With key 12 switched off, cntFkey_Down_Chk returns before raising anything. No modal
        ' dialog appears, so Answer gives Nothing.
        Assert.Null(Answer(Sub() frm.CntFP.cntFkey_Down_Chk(12), Sub(f) f.Close()))
        Assert.Equal(0, gudt検索条件.int売上期間F)
    End Sub

    <Fact>
    Public Sub Focus_ShowsTheGuideTextOfTheField()
        ' Moving the focus is enough to put the field's guide text on the panel's message line.
        frm.btn選択_店舗.Focus()
        Assert.StartsWith("店舗を設定してください。", frm.CntFP.mcntFPstrMsg)
        frm.rbn_品番.Focus()
        Assert.Equal("出力単位を選択してください。", frm.CntFP.mcntFPstrMsg)
    End Sub
End Class
