' Stand-in for the maker's input box NnsTextBox: the Nns properties the designer sets. In date
' mode a typed date is shown in NnsFormat on leaving, and a wrong one is refused with NnsMsg.
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum USE_MODE
            USE_MODE_NONE
            USE_MODE_DATE
        End Enum

        Public Enum CHAR_MODE
            CHAR_MODE_NONE
        End Enum

        ''' <summary>Turns the exit check of every box off while False.</summary>
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsMode As USE_MODE
        Public Property NnsCharMode As CHAR_MODE
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean
        Public Property NnsFormat As String
        Public Property NnsMaxByte As Integer
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMsg As String
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        ' As on Windows, Up and Down go to the box's KeyDown, where the form moves the focus.
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then SelectAll()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso NnsNextFocus Then
                e.SuppressKeyPress = True
                FindForm().SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnValidating(e)
            If NnsMode <> USE_MODE.USE_MODE_DATE OrElse Not NnsExitCheck OrElse Not NnsExitCheckSh Then Exit Sub
            Dim strDigits As String = Text.Replace("/", "")
            If strDigits.Length = 8 AndAlso IsNumeric(strDigits) AndAlso IsDate(Format(CLng(strDigits), "0000/00/00")) Then
                Text = Format(CLng(strDigits), NnsFormat)
            Else
                MsgBox(NnsMsg)
                Focus()
                e.Cancel = True
            End If
        End Sub
    End Class

End Namespace
