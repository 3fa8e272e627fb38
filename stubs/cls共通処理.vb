' Stand-in for the maker's common calculation class cls共通処理: rounding.
Public Class cls共通処理
    Public mdecInData As Decimal
    Public mintInType As Integer
    Public mintInKETA As Integer
    Public mdecOutData As Decimal

    ''' <summary>Type 1 rounds mdecInData half up to mintInKETA decimals.</summary>
    Public Sub sub4Out5In()
        If mintInType = 1 Then mdecOutData = Math.Round(mdecInData, mintInKETA, MidpointRounding.AwayFromZero)
    End Sub
End Class
