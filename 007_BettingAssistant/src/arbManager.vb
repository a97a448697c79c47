''' <summary>
''' How a lay stake is entered: as the stake itself, as the liability, or as the payout
''' (betfairTabPage.calcStake: stake, stake / (odds - 1), stake / odds).
''' </summary>
Public Class arbManager
    Public Enum stakingModeConst
        staking_mode_fixed = 0
        staking_mode_liability = 1
        staking_mode_payout = 2
    End Enum
End Class
