' Turns text definition records, already split into string arrays, into entries of the form's
' layout arrays. One converter fills a check box group slot, one fills a radio group slot, and one
' fills an input item slot, each writing only the slot given by its index. All three skip field 0
' and read the remaining fields by fixed position, so a record's field order must match what the
' converters expect. The Dispose override releases the designer's component container before the
' base form cleans up.
Imports system.runtime.interopservices
Imports system.diagnostics

Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。

    ''' <summary>
    ''' Copies one check box group definition into slot i. Field 0 is never read. Fields 1 to 6
    ''' hold the flag, group caption, position and size. Eight boxes follow with four fields each
    ''' (flag, X, Y, caption), so box n starts at field 4n+3; box 8, for example, uses fields 35 to
    ''' 38. The array needs at least 39 elements, or an IndexOutOfRangeException is raised. CInt and
    ''' CBool throw on text they cannot convert.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)

        ' Fields are written one at a time, so if a CInt or CBool conversion fails partway, slot i
        ' keeps the new values already assigned and its old values for the rest.
        gudtチェックボックス項目Data(i).mintFlag = CInt(strData(1))
        ' The group caption is stored as given, while each box caption below is trimmed, so any
        ' spacing around the group caption is kept.
        gudtチェックボックス項目Data(i).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(i).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(i).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(i).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(i).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(i).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(i).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(i).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(i).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(i).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(i).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(i).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(i).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(i).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(i).mstrchkNm8 = strData(38).Trim
    End Sub

    ''' <summary>
    ''' Reads the same 39-field layout as the check box converter and stores it into radio group
    ''' slot i, reusing the chkNm-named fields for each button. For example, button 5 takes its
    ''' flag, X, Y and caption from fields 23 to 26. A short array or unconvertible text throws just
    ''' as it does in the check box converter.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)

        gudtラジオボックス項目Data(i).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(i).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(i).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(i).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(i).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(i).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(i).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(i).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(i).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(i).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(i).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(i).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(i).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(i).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(i).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(i).mstrchkNm8 = strData(38).Trim
    End Sub

    ''' <summary>
    ''' Copies one input item definition into slot i. Fields 1 to 18 are read and field 0 is
    ''' ignored, so the array needs at least 19 elements.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal i As Integer)

        gudt項目Data(i).mstrName = strData(1)
        gudt項目Data(i).mintFlag = CInt(strData(2))
        gudt項目Data(i).mintKey = CInt(strData(3))
        gudt項目Data(i).mintPosX = CInt(strData(4))
        gudt項目Data(i).mintPosY = CInt(strData(5))
        gudt項目Data(i).mintIndex = CInt(strData(6))
        gudt項目Data(i).mintTabStop = CInt(strData(7))
        gudt項目Data(i).mintHome = CInt(strData(8))
        gudt項目Data(i).mintOrder = CInt(strData(9))
        gudt項目Data(i).mintNoteFlag = CInt(strData(10))
        gudt項目Data(i).mstrNoteContents = strData(11)
        ' Field 12 is parsed only when the flag is 1. For any other flag the value is forced to 0
        ' and field 12 is never converted, so non-numeric text there does not throw.
        If gudt項目Data(i).mintFlag = 1 Then
            gudt項目Data(i).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(i).mintToTxtFlag = 0
        End If
        ' Slot 16 keeps its initial range as text, trims only the upper bound, and leaves the Long
        ' pair untouched. Every other slot parses fields 13 and 14 with CLng, so text such as "A"
        ' in slot 3 raises an InvalidCastException, while the same text in slot 16 is stored.
        If i = 16 Then
            gudt項目Data(i).mstrInitFrom = strData(13)
            gudt項目Data(i).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(i).mlngInitFrom = CLng(strData(13))
            gudt項目Data(i).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(i).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(i).mintCopyFlag = CInt(strData(16))
        ' The memo fields are stored untrimmed and unconverted, so any text is accepted.
        gudt項目Data(i).mstrMemo1 = strData(17)
        gudt項目Data(i).mstrMemo2 = strData(18)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Contained components are released only on an explicit Dispose call, where disposing is
        ' True, and only when the container was created; a finalizer-driven call skips them.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the form's own resources are freed even when no
        ' container exists.
        MyBase.Dispose(disposing)
    End Sub

End Class
