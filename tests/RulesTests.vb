Imports pRoMiSeUtil.pRoMiSeUtil

''' <summary>
''' The rounding rule the bill totals rest on.
''' </summary>
Public Class RulesTests
    Inherits TestCase

    ''' <summary>
    ''' The second argument picks the round type: 1 rounds to the nearest unit with halves up (174.5
    ''' to 175), 2 rounds up, 3 rounds down, 0 leaves the price alone.
    ''' </summary>
    Public Sub RoundsByRoundType()
        AssertEqual(174D, RoundingPrice(174.25D, 1, RoundTo.One, 0), "Nearest, down")
        AssertEqual(175D, RoundingPrice(174.5D, 1, RoundTo.One, 0), "Nearest, half up")
        AssertEqual(175D, RoundingPrice(174.25D, 2, RoundTo.One, 0), "Up")
        AssertEqual(174D, RoundingPrice(174.75D, 3, RoundTo.One, 0), "Down")
        ' With RoundTo.None the last argument is the digit count: 1.235 becomes 1.24.
        AssertEqual(1.24D, RoundingPrice(1.235D, 1, RoundTo.None, 2), "Two digits")
        AssertEqual(174.25D, RoundingPrice(174.25D, 0, RoundTo.One, 0), "No rounding")
    End Sub

End Class
