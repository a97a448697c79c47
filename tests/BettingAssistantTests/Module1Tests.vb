Imports Betting_Assistant
Imports Xunit

Public Class Module1Tests

    ' Direction 0 takes the nearer price (the higher one at a midpoint), 1 the price below, 2 the
    ' price above; a price on the ladder is kept. Below 1.01 rounding down gives 0 and rounding up
    ' keeps the odds.
    <Theory>
    <InlineData(2.01, 0, 2.02)>
    <InlineData(2.01, 1, 2.0)>
    <InlineData(2.01, 2, 2.02)>
    <InlineData(2.02, 1, 2.02)>
    <InlineData(1.0, 1, 0.0)>
    <InlineData(1.0, 2, 1.0)>
    <InlineData(1005.0, 0, 1000.0)>
    Public Sub getNearestOdds_snaps_to_the_ladder(odds As Double, direction As Integer, expected As Double)
        Assert.Equal(CDec(expected), Module1.getNearestOdds(CDec(odds), direction, False))
    End Sub

    ' Asian markets step by 0.01 and line markets by their interval from their minimum;
    ' roundNearest takes the nearer price whatever the direction.
    <Theory>
    <InlineData(2.013, 1, True, False, False, 2.01)>
    <InlineData(2.013, 2, True, False, False, 2.02)>
    <InlineData(3.04, 1, False, True, False, 3.05)>
    <InlineData(10.2, 0, False, False, True, 10.5)>
    <InlineData(10.2, 1, False, False, True, 9.5)>
    <InlineData(1200.0, 0, False, False, True, 999.5)>
    Public Sub getNearestOdds_follows_the_market_kind(odds As Double, direction As Integer, asianMarket As Boolean, roundNearest As Boolean, lineMarket As Boolean, expected As Double)
        Assert.Equal(CDec(expected), Module1.getNearestOdds(CDec(odds), direction, asianMarket, roundNearest, lineMarket, 1.5D, 999.5D, 1D))
    End Sub

    ' One tick up and down across each band edge; the ladder stops at 1.01 and 1000.
    <Theory>
    <InlineData(2.0, 2.02, 1.99)>
    <InlineData(10.0, 10.5, 9.8)>
    <InlineData(100.0, 110.0, 95.0)>
    <InlineData(1.01, 1.02, 1.01)>
    <InlineData(1000.0, 1000.0, 990.0)>
    Public Sub getNextOdds_and_getPrevOdds_step_one_tick(odds As Double, nextOdds As Double, prevOdds As Double)
        Assert.Equal(CDec(nextOdds), Module1.getNextOdds(CDec(odds), False, False))
        Assert.Equal(CDec(prevOdds), Module1.getPrevOdds(CDec(odds), False, False))
    End Sub

    <Theory>
    <InlineData(2.0, False, True, 2.01, 1.99)>
    <InlineData(40.0, True, False, 40.1, 39.9)>
    Public Sub getNextOdds_and_getPrevOdds_use_the_market_tick(odds As Double, binaryMarket As Boolean, asianMarket As Boolean, nextOdds As Double, prevOdds As Double)
        Assert.Equal(CDec(nextOdds), Module1.getNextOdds(CDec(odds), binaryMarket, asianMarket))
        Assert.Equal(CDec(prevOdds), Module1.getPrevOdds(CDec(odds), binaryMarket, asianMarket))
    End Sub

    <Theory>
    <InlineData(1.231, 2, 1.24, 1.23)>
    <InlineData(2.005, 2, 2.01, 2.0)>
    Public Sub RoundUp_and_RoundDown_round_to_the_decimals(value As Double, decimals As Integer, up As Double, down As Double)
        Assert.Equal(CDec(up), Module1.RoundUp(CDec(value), decimals))
        Assert.Equal(CDec(down), Module1.RoundDown(CDec(value), decimals))
    End Sub

    ' Text from input boxes, grid cells and spreadsheet cells may have a decimal comma.
    <Fact>
    Public Sub getVal_reads_a_decimal_comma()
        Assert.Equal(2.5D, Module1.getVal("2,5"))
    End Sub

    <Fact>
    Public Sub getVal_of_a_missing_value_is_0()
        Assert.Equal(0D, Module1.getVal(DBNull.Value))
    End Sub

End Class
