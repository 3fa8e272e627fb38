''' <summary>Job 7: 設定 (Shift+F5) deciding where the save dialog starts.</summary>
Public Class SettingsTests

    Private Shared Sub Settings(ByVal frm As frmMT2540, ByVal strFolder As String, ByVal blnLast As Boolean)
        ' This shows the second row of keys, so key 5 is sent as 17, the key that opens 設定.
        frm.CntFP.cntsubFP_Disp(2)
        Answer(Sub() frm.CntFP.cntFkey_Down_Chk(5),
               Sub(f)
                   ' The 設定 dialog is expected to hold exactly one folder box and one check box.
                   f.Controls.OfType(Of TextBox).Single.Text = strFolder
                   f.Controls.OfType(Of CheckBox).Single.Checked = blnLast
                   f.AcceptButton.PerformClick()
               End Sub)
    End Sub

    Private Shared Function SaveDialogFolder(ByVal frm As frmMT2540) As String
        ' The CSV step runs and its save dialog is closed at once. mstrCSV_Write_Path then holds
        ' the folder that dialog started in.
        Answer(Sub() CallPrivate(frm, "subＣＳＶ書出処理"), Sub(f) f.Close())
        Return gobjCommDB.mstrCSV_Write_Path
    End Function

    <Fact>
    Public Sub Ok_TheChosenFolderOrWithTheSwitchTheLastOneStartsTheSaveDialog()
        Dim frm As frmMT2540 = StartScreen()
        Try
            gstrIniCSV_WRITE_PATHLast = "/tmp/LP2544_last"
            Settings(frm, "/tmp/LP2544_csv", False)
            Assert.Equal("/tmp/LP2544_csv", SaveDialogFolder(frm))
            Settings(frm, "/tmp/LP2544_csv", True)
            Assert.Equal("/tmp/LP2544_last", SaveDialogFolder(frm))
            ' OK writes both settings back to the initial settings, with the check stored as "1".
            Assert.Equal({"/tmp/LP2544_csv", "1"}, {gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH, gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last})
        Finally
            frm.Close()
        End Try
    End Sub
End Class
