''' <summary>Jobs 3 and 4: the store and 品番 pickers narrowing the export.</summary>
Public Class SelectionTests
    Implements IDisposable

    Private frm As frmMT2540 = StartScreen()

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Close()
    End Sub

    ''' <summary>
    ''' Each picker has exactly one tick list; Single throws if there is none or more than one.
    ''' </summary>
    Private Shared Function List(ByVal f As Form) As CheckedListBox
        Return f.Controls.OfType(Of CheckedListBox).Single
    End Function

    ''' <summary>
    ''' Only the given indexes are left ticked. The OK button then closes the picker with
    ''' DialogResult.OK, which hands the ticks back.
    ''' </summary>
    Private Shared Sub Tick(ByVal f As Form, ByVal ParamArray intItem() As Integer)
        For i As Integer = 0 To List(f).Items.Count - 1
            List(f).SetItemChecked(i, intItem.Contains(i))
        Next
        f.AcceptButton.PerformClick()
    End Sub

    <Fact>
    Public Sub Stores_TheTickedOnesNarrowTheExportAndCancelKeepsThem()
        Dim strTicked() As String = Nothing
        ' The second and third stores in code order are ticked.
        Answer(Sub() frm.btn選択_店舗.PerformClick(), Sub(f) Tick(f, 1, 2))
        Assert.Equal("2件", frm.lbl選択件数_店舗.Text)
        Answer(Sub() frm.btn選択_店舗.PerformClick(),
               Sub(f)
                   strTicked = List(f).CheckedItems.Cast(Of String).ToArray
                   List(f).SetItemChecked(0, True)
                   f.CancelButton.PerformClick()
               End Sub)
        Assert.Equal({"2  駅前店", "3  郊外店"}, strTicked)
        Assert.Equal("2件", frm.lbl選択件数_店舗.Text)
        Dim strLines() As String = Export(frm, True, frm.rbn_すべて)
        Assert.EndsWith(",合計在庫数,駅前店,郊外店", strLines(3))
        ' With two stores the row counts only their stock. For example, 4 sold out of 6 gives
        ' 66.6667%, and 2 in stock at 0.8 a day lasts 2.5 days.
        Assert.Equal("A100,シャツ赤M,赤,M,2026/11/20,6,0,3,0,1,0,4,4,,,66.6667%,0.80000,2.5,2,2,0", strLines(4))
    End Sub

    <Fact>
    Public Sub 品番_TheTickedOneNarrowsTheExport()
        ' Item 1 is the second 品番 in HINBAN order.
        Answer(Sub() frm.btn選択_品番.PerformClick(), Sub(f) Tick(f, 1))
        Assert.Equal("1件", frm.lbl選択件数_品番.Text)
        Dim strLines() As String = Export(frm, True, frm.rbn_すべて)
        ' Both codes of B200 come first, then the totals row, whose first field is empty.
        Assert.Equal({"B200", "B200", ""}, strLines.Skip(4).Take(3).Select(Function(l) l.Split(","c)(0)))
    End Sub
End Class
