''' <summary>
''' 設定 (F17): the CSV folder and whether the save dialog starts in the folder last written to.
''' OK keeps both in the globals and in the initial settings, which F1 writes back.
''' </summary>
Public Class frmMT2540_設定
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtCSV_WRITE_PATH As System.Windows.Forms.TextBox
    Friend WithEvents btn参照 As System.Windows.Forms.Button
    Friend WithEvents chkCSV_WRITE_Last As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Controls are built and placed in code here, and the two values are copied from the globals
    ''' only at this point, so a form built earlier keeps showing what the globals held then.
    ''' </summary>
    Public Sub New()
        Dim lblCSV_WRITE_PATH As New System.Windows.Forms.Label
        Me.txtCSV_WRITE_PATH = New System.Windows.Forms.TextBox
        Me.btn参照 = New System.Windows.Forms.Button
        Me.chkCSV_WRITE_Last = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        lblCSV_WRITE_PATH.SetBounds(12, 18, 110, 20)
        lblCSV_WRITE_PATH.Text = "CSV出力先:"
        Me.txtCSV_WRITE_PATH.SetBounds(126, 15, 330, 23)
        Me.btn参照.SetBounds(462, 14, 70, 25)
        Me.btn参照.Text = "参照"
        Me.chkCSV_WRITE_Last.SetBounds(126, 50, 400, 24)
        Me.chkCSV_WRITE_Last.Text = "前回出力したフォルダを開く"
        Me.btnOK.SetBounds(356, 90, 84, 30)
        Me.btnOK.Text = "OK"
        ' With DialogResult set on both buttons, ShowDialog closes after btnOK_Click has run;
        ' AcceptButton and CancelButton make Enter and Esc act as OK and キャンセル, and キャンセル changes
        ' nothing.
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.SetBounds(448, 90, 84, 30)
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 132)
        Me.Controls.AddRange(New Control() {lblCSV_WRITE_PATH, Me.txtCSV_WRITE_PATH, Me.btn参照, Me.chkCSV_WRITE_Last, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = gstrPGMID & " 設定"

        Me.txtCSV_WRITE_PATH.Text = gstrIniCSV_WRITE_PATH
        ' Only the stored value 1 ticks the box; 0 or any other number leaves it clear.
        Me.chkCSV_WRITE_Last.Checked = (gintIniCSV_WRITE_Last = 1)
    End Sub

    Private Sub btn参照_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn参照.Click
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = txtCSV_WRITE_PATH.Text
            ' The box changes only when the folder dialog returns OK, so cancelling it keeps the
            ' typed path.
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then txtCSV_WRITE_PATH.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The path is kept exactly as typed, even when it is empty or names a folder that does not
        ' exist.
        gstrIniCSV_WRITE_PATH = txtCSV_WRITE_PATH.Text
        gintIniCSV_WRITE_Last = If(chkCSV_WRITE_Last.Checked, 1, 0)
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH = gstrIniCSV_WRITE_PATH
        ' Format with "0" stores 1 or 0 as the text "1" or "0", which fncStartMain turns back into
        ' the integer with CInt.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last = Format(gintIniCSV_WRITE_Last, "0")
    End Sub

End Class
