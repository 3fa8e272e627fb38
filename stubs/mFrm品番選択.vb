' Stand-in for the maker's 品番 picker: the company's 品番, narrowed by the maker and department
' lists when they are given. The group members go back as they came.
Imports System.Data.OracleClient

Public Class mFrm品番選択
    Inherits frm選択Base

    Public Structure udtBUMON_SET_Def
        Dim strCd As String
        Dim strBNM As String
        Dim blnBSEL As Boolean
    End Structure

    Public Structure udtGROUP_SET_Def
        Dim strCd As String
    End Structure

    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET_Def
    Public mintGroup_Max As Integer
    Public mudtGROUP_SET() As udtGROUP_SET_Def
    Public mstrMakerList As String
    Public mstrBumonList As String

    Protected Overrides Sub subLoad()
        Dim cmd As New OracleCommand
        Dim strSQL As String = "SELECT HINBAN, MAX(NM) FROM HINBAN WHERE KAISYA = :KAISYA"
        If mstrMakerList <> "" Then strSQL &= " AND MAKER" & fncInList(cmd, "M", mstrMakerList)
        If mstrBumonList <> "" Then
            strSQL &= " AND HINBAN IN (SELECT HINBAN FROM SYOHN WHERE KAISYA = :KAISYA AND BUMON" & fncInList(cmd, "B", mstrBumonList) & ")"
        End If
        cmd.CommandText = strSQL & " GROUP BY HINBAN ORDER BY HINBAN"
        cmd.Connection = clsCommDB.clsCommDB.gobjOpened.mcnnMate
        cmd.Parameters.AddWithValue("KAISYA", CInt(clsCommDB.clsCommDB.gobjOpened.Xml初期設定.Xml会社))
        subFill(cmd, AddressOf fncTicked)
    End Sub

    ' " IN (:M0,:M1)" for the codes of a comma list, each bound as a parameter.
    Private Function fncInList(ByVal cmd As OracleCommand, ByVal strName As String, ByVal strList As String) As String
        Dim strCd() As String = strList.Split(","c)
        For i As Integer = 0 To strCd.Length - 1
            cmd.Parameters.AddWithValue(strName & i, CDec(strCd(i).Trim(" "c, "'"c)))
            strCd(i) = ":" & strName & i
        Next
        Return " IN (" & String.Join(",", strCd) & ")"
    End Function

    Private Function fncTicked(ByVal strCd As String) As Boolean
        For i As Integer = 0 To mintBumon_Max - 1
            If mudtBUMON_SET(i).blnBSEL AndAlso mudtBUMON_SET(i).strCd = strCd Then Return True
        Next
        Return False
    End Function

    Protected Overrides Sub subStore()
        ReDim mudtBUMON_SET(mlstCd.Count - 1)
        For i As Integer = 0 To mlstCd.Count - 1
            mudtBUMON_SET(i).strCd = mlstCd(i)
            mudtBUMON_SET(i).strBNM = mlstNm(i)
            mudtBUMON_SET(i).blnBSEL = clbList.GetItemChecked(i)
        Next
        mintBumon_Max = mlstCd.Count
    End Sub
End Class
