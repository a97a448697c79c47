''' <summary>
''' Panel that shows one runner's ladder (lGrid) in the ladder interface or the ladder popup.
''' </summary>
Public Class LadderPanel
    Inherits Panel

    ''' <summary>
    ''' Runner name and the price its ladders are sorted by.
    ''' </summary>
    Public Structure runnerNameOddsStruc
        Public name As String
        Public odds As Decimal
    End Structure

    Public lGrid As myLadderGrid

    ''' <summary>
    ''' Raised when any ladder panel is created.
    ''' </summary>
    Public Shared Event newLadderCreated()
    ''' <summary>
    ''' Raised when the runner shown by any ladder panel changes.
    ''' </summary>
    Public Shared Event ladderSelectionChanged()
End Class
