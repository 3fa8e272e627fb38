' Common part of the stand-ins for the maker's store and 品番 pickers: a tick list with OK and
' Cancel. The list is read each time the picker opens; OK hands the ticks back.
Imports System.Data.OracleClient

Public MustInherit Class frm選択Base
    Inherits Form

    Public mstr名称 As String
    Public mblnOutFlag As Boolean
    Protected clbList As New CheckedListBox
    Protected mlstCd As New List(Of String)
    Protected mlstNm As New List(Of String)

    Public Sub New()
        Dim btnOK As New Button
        Dim btnCancel As New Button
        ClientSize = New Size(410, 480)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        clbList.SetBounds(10, 10, 390, 420)
        clbList.CheckOnClick = True
        clbList.Font = New Font(clbList.Font.FontFamily, 14)
        btnOK.SetBounds(210, 440, 90, 30)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnCancel.SetBounds(310, 440, 90, 30)
        btnCancel.Text = "キャンセル"
        btnCancel.DialogResult = DialogResult.Cancel
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {clbList, btnOK, btnCancel})
    End Sub

    ''' <summary>Adds code and name of each row; blnTick tells whether a code was ticked before.</summary>
    Protected Sub subFill(ByVal cmd As OracleCommand, ByVal blnTick As Func(Of String, Boolean))
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        Do While dr.Read()
            mlstCd.Add(dr(0).ToString)
            mlstNm.Add(dr(1).ToString)
            clbList.Items.Add(dr(0).ToString & "  " & dr(1).ToString, blnTick(dr(0).ToString))
        Loop
        dr.Close()
    End Sub

    Protected MustOverride Sub subLoad()
    Protected MustOverride Sub subStore()

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            Text = mstr名称 & "選択"
            mblnOutFlag = False
            mlstCd.Clear()
            mlstNm.Clear()
            clbList.Items.Clear()
            subLoad()
        ElseIf DialogResult = DialogResult.OK Then
            mblnOutFlag = True
            subStore()
        End If
    End Sub
End Class
