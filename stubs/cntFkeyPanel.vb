' Stand-in for the maker's function-key panel cntFkeyPanel: twelve keys (a second row of twelve
' while Shift is held), the message line and the progress bar.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        Public btn1, btn2, btn3, btn4, btn5, btn6, btn7, btn8, btn9, btn10, btn11, btn12 As Button
        Private mbtnKey() As Button
        Private mlblMsg As New Label
        Private mpgbBar As New ProgressBar
        ' 0: F1 to F12 shown, 12: F13 to F24 shown.
        Private mintRow As Integer = 0

        Public Sub New()
            mlblMsg.SetBounds(2, 2, 790, 22)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.BackColor = Color.White
            mpgbBar.SetBounds(800, 2, 208, 22)
            Controls.Add(mlblMsg)
            Controls.Add(mpgbBar)
            btn1 = New Button : btn2 = New Button : btn3 = New Button : btn4 = New Button
            btn5 = New Button : btn6 = New Button : btn7 = New Button : btn8 = New Button
            btn9 = New Button : btn10 = New Button : btn11 = New Button : btn12 = New Button
            mbtnKey = New Button() {btn1, btn2, btn3, btn4, btn5, btn6, btn7, btn8, btn9, btn10, btn11, btn12}
            For i As Integer = 0 To 11
                mbtnKey(i).SetBounds(2 + i * 84, 28, 82, 68)
                mbtnKey(i).Tag = i + 1
                mbtnKey(i).TabStop = False
                AddHandler mbtnKey(i).Click, AddressOf btn_Click
                AddHandler mbtnKey(i).MouseEnter, AddressOf btn_MouseEnter
                AddHandler mbtnKey(i).MouseLeave, AddressOf btn_MouseLeave
                Controls.Add(mbtnKey(i))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
        End Sub

        ''' <summary>1: the keys, 2: the second row, 5: the message line, 6: the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mintRow = (intMode - 1) * 12
                    For i As Integer = 1 To 12
                        Dim n As Integer = i + mintRow
                        With mbtnKey(i - 1)
                            .Enabled = mcntFPintF_FUNC(n)
                            .Text = mcntFPstrL_NAME(n) & vbCrLf & mcntFPstrB_NAME(n)
                            .BackColor = If(.Enabled, mcntFPcolBColor(n), SystemColors.Control)
                            .ForeColor = mcntFPcolFColor(n)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    mpgbBar.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpgbBar.Value = Math.Min(mcntFPintPbar(1), mpgbBar.Maximum)
                    mpgbBar.Refresh()
            End Select
        End Sub

        ''' <summary>A key from the keyboard works as a click on its button: it reaches the form only
        ''' when enabled and when the fields' exit checks, run as for a click, let the focus go.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey <= 12 Then intKey += mintRow
            If Not mcntFPintF_FUNC(intKey) Then Exit Sub
            RaiseEvent cntFkey_Mouse(True, intKey)
            If FindForm().ValidateChildren() Then RaiseEvent cntFkey_Down(intKey)
            RaiseEvent cntFkey_Mouse(False, intKey)
        End Sub

        Private Sub btn_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intKey As Integer = CInt(CType(sender, Button).Tag) + mintRow
            If mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

        Private Sub btn_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, CInt(CType(sender, Button).Tag) + mintRow)
        End Sub

        Private Sub btn_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, CInt(CType(sender, Button).Tag) + mintRow)
        End Sub
    End Class

End Namespace
