' Stand-in for the maker's header panel cntHeadPanel: the title and the start-up details.
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>0: title, 1: name, 2: version, 3 to 9: store, terminal and user, 11: printer.</summary>
        Public mcntHP_NAME(11) As String
        Private mlblTitle As New Label
        Private mlblInfo As New Label

        Public Sub New()
            BackColor = Color.FromArgb(192, 192, 255)
            mlblTitle.SetBounds(8, 10, 560, 32)
            mlblTitle.Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
            mlblInfo.SetBounds(600, 10, 404, 80)
            Controls.Add(mlblTitle)
            Controls.Add(mlblInfo)
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 11
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0)
            mlblInfo.Text = mcntHP_NAME(1) & "  " & mcntHP_NAME(2) & vbCrLf & _
                            mcntHP_NAME(3) & mcntHP_NAME(4) & "  " & mcntHP_NAME(5) & mcntHP_NAME(6) & vbCrLf & _
                            mcntHP_NAME(7) & mcntHP_NAME(8) & " " & mcntHP_NAME(9) & vbCrLf & mcntHP_NAME(11)
        End Sub
    End Class

End Namespace
