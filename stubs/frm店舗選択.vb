' Stand-in for the maker's store picker: the company's stores within mintTenpo_S..mintTenpo_E.
Imports System.Data.OracleClient

Public Class frm店舗選択
    Inherits frm選択Base

    Public Structure udtTENPO_SET_Def
        Dim intCd As Integer
        Dim strTNM As String
        Dim blnTSEL As Boolean
    End Structure

    Public gobjcommDB As clsCommDB.clsCommDB
    Public mint店舗選択 As Integer
    Public mintTenpo_S As Integer
    Public mintTenpo_E As Integer
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET_Def

    Protected Overrides Sub subLoad()
        Dim cmd As New OracleCommand
        cmd.CommandText = "SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA AND CD BETWEEN :S AND :E ORDER BY CD"
        cmd.Connection = gobjcommDB.mcnnMate
        cmd.Parameters.AddWithValue("KAISYA", CInt(gobjcommDB.Xml初期設定.Xml会社))
        cmd.Parameters.AddWithValue("S", mintTenpo_S)
        cmd.Parameters.AddWithValue("E", mintTenpo_E)
        subFill(cmd, AddressOf fncTicked)
    End Sub

    Private Function fncTicked(ByVal strCd As String) As Boolean
        For i As Integer = 0 To mintTenpo_Max - 1
            If mudtTENPO_SET(i).blnTSEL AndAlso mudtTENPO_SET(i).intCd = CInt(strCd) Then Return True
        Next
        Return False
    End Function

    Protected Overrides Sub subStore()
        ReDim mudtTENPO_SET(mlstCd.Count - 1)
        For i As Integer = 0 To mlstCd.Count - 1
            mudtTENPO_SET(i).intCd = CInt(mlstCd(i))
            mudtTENPO_SET(i).strTNM = mlstNm(i)
            mudtTENPO_SET(i).blnTSEL = clbList.GetItemChecked(i)
        Next
        mintTenpo_Max = mlstCd.Count
    End Sub
End Class
