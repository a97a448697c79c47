' Holds one selection's record of position, speed, distance and stride figures. ITpdSelection
' declares the fields and TpdSelection implements them as plain auto-properties, with no checks or
' derived values. Distances and speeds are Doubles, while order, ranking and ids are Integers.
' IBetfairAPI.getTpd returns an array of these.
Imports System.Runtime.InteropServices

''' <summary>
''' The COM layout of this interface follows its own declaration order, not the class's, so new
''' members belong at the end to keep compiled clients working.
''' </summary>
Public Interface ITpdSelection
    Property active As Integer
    Property cadenceError As Double
    Property distanceToGoInMetres As Double
    Property fastestSpeed As Double
    Property leaderDirection As Integer
    Property leaderDistance As Double
    Property leaderSpeed As Double
    Property marketId As Integer
    Property metresBackFromLeader As Double
    Property progress As Double
    Property runningOrder As Integer
    Property runningTimeInSeconds As Double
    ''' <summary>
    ''' saddleCloth is a String here but getSaddleCloth returns an Integer, so comparisons need a
    ''' conversion.
    ''' </summary>
    Property saddleCloth As String
    Property selectionId As Integer
    Property slowestSpeed As Double
    Property speed As Double
    Property speedCoursePar As Double
    Property speedRanking As Integer
    Property strideFrequency As Double
    Property strideFrequencyCoursePar As Double
    Property timestamp As Date
    Property totalDistanceInMetres As Double
    Property velocityError As Double
    Property VelocityFluctuation As Double

End Interface

''' <summary>
''' With ClassInterfaceType.None, COM clients reach members only through ITpdSelection, so a
''' property added only to the class is invisible to them.
''' </summary>
<ProgId("BettingAssistantBetfair.TpdSelection")>
<ClassInterface(ClassInterfaceType.None)>
Public Class TpdSelection
    Implements ITpdSelection

    ''' <summary>
    ''' Each Implements clause ties its property to a named interface member explicitly, so the
    ''' order of properties in the class has no effect on the COM layout.
    ''' </summary>
    Property marketId As Integer Implements ITpdSelection.marketId
    Property selectionId As Integer Implements ITpdSelection.selectionId
    Property distanceToGoInMetres As Double Implements ITpdSelection.distanceToGoInMetres
    Property fastestSpeed As Double Implements ITpdSelection.fastestSpeed
    Property leaderDirection As Integer Implements ITpdSelection.leaderDirection
    Property leaderDistance As Double Implements ITpdSelection.leaderDistance
    Property leaderSpeed As Double Implements ITpdSelection.leaderSpeed
    Property runningTimeInSeconds As Double Implements ITpdSelection.runningTimeInSeconds
    Property slowestSpeed As Double Implements ITpdSelection.slowestSpeed
    Property timestamp As Date Implements ITpdSelection.timestamp
    Property totalDistanceInMetres As Double Implements ITpdSelection.totalDistanceInMetres

    Property saddleCloth As String Implements ITpdSelection.saddleCloth
    Property active As Integer Implements ITpdSelection.active
    Property cadenceError As Double Implements ITpdSelection.cadenceError
    Property metresBackFromLeader As Double Implements ITpdSelection.metresBackFromLeader
    Property progress As Double Implements ITpdSelection.progress
    Property runningOrder As Integer Implements ITpdSelection.runningOrder
    Property speed As Double Implements ITpdSelection.speed
    Property speedCoursePar As Double Implements ITpdSelection.speedCoursePar
    Property speedRanking As Integer Implements ITpdSelection.speedRanking
    Property strideFrequency As Double Implements ITpdSelection.strideFrequency
    Property strideFrequencyCoursePar As Double Implements ITpdSelection.strideFrequencyCoursePar
    Property velocityError As Double Implements ITpdSelection.velocityError
    Property VelocityFluctuation As Double Implements ITpdSelection.VelocityFluctuation


End Class
