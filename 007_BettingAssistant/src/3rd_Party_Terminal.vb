' Holds per-runner state for the TPD speed leaderboard, a course record, a speed comparer and the
' terms form's load handler. Scalar runner fields are serialised to JSON, while history lists and
' drawing paths are JsonIgnore and stay local. getClone gives a snapshot whose history lists and
' coordinate arrays are separate from the source, and tpdRunnerSpeedComparer sorts runners fastest
' first.
Imports Newtonsoft.Json

Public Class TPDRunner
    ' This is for the TPD speed Leaderboard
    Public active As Integer
    Public saddleCloth As String
    Public selectionId As Integer
    Public horseName As String
    Public speed As Decimal
    Public speedCoursePar As Decimal
    Public velocityError As Decimal
    Public velocityFluctuation As Decimal


    Public speedRanking As Integer

    Public smoothedVelocity As Decimal
    Public runningOrder As Integer
    Public strideFrequency As Decimal
    Public strideFrequencyCoursePar As Decimal
    Public cadenceError As Decimal
    Public progress As Decimal
    Public metresBackFromLeader As Decimal
    Public estimatedMetresBackFromLeader As Decimal
    ''' <summary>
    ''' Two-element arrays; getClone copies each element into the clone's own array rather than
    ''' sharing the array.
    ''' </summary>
    Public longLat(1) As Decimal
    Public longLatInOneSec(1) As Decimal
    Public averageVelocity As Decimal
    Public distanceRanByAvgVelocity As Decimal
    Public backOdds As String
    Public layOdds As String
    ''' <summary>
    ''' These fields are skipped by JSON, so a deserialised runner has the constructor's empty lists
    ''' and Nothing paths.
    ''' </summary>
    <JsonIgnore()> Public inPlayVelocityHistory As New ArrayList
    <JsonIgnore()> Public inPlayParHistory As New ArrayList
    <JsonIgnore()> Public inPlayCadenceHistory As New ArrayList
    <JsonIgnore()> Public inPlayProgressHistory As New ArrayList
    <JsonIgnore()> Public linePath As Drawing2D.GraphicsPath
    <JsonIgnore()> Public linePathPar As Drawing2D.GraphicsPath
    <JsonIgnore()> Public linePath2 As Drawing2D.GraphicsPath
    <JsonIgnore()> Public linePathLen As Integer
    <JsonIgnore()> Public linePath2Len As Integer

    ''' <summary>
    ''' Brushes go through SolidBrushConverter rather than default serialisation.
    ''' </summary>
    <JsonConverter(GetType(SolidBrushConverter))> Public backColor As SolidBrush
    <JsonConverter(GetType(SolidBrushConverter))> Public foreColor As SolidBrush


    Public Function getClone() As TPDRunner
        Dim r As New TPDRunner
        r.active = Me.active
        r.saddleCloth = Me.saddleCloth
        r.selectionId = Me.selectionId
        r.horseName = Me.horseName
        r.speed = Me.speed

        ' ArrayList.Clone is shallow, so items added later to either runner's history don't appear
        ' in the other's, though existing elements are shared.
        r.inPlayVelocityHistory = Me.inPlayVelocityHistory.Clone()
        r.inPlayParHistory = Me.inPlayParHistory.Clone()
        r.inPlayProgressHistory = Me.inPlayProgressHistory.Clone()
        r.inPlayCadenceHistory = Me.inPlayCadenceHistory.Clone()

        r.speedCoursePar = Me.speedCoursePar
        r.velocityFluctuation = Me.velocityFluctuation
        r.velocityError = Me.velocityError
        r.averageVelocity = Me.averageVelocity
        r.distanceRanByAvgVelocity = Me.distanceRanByAvgVelocity

        r.speedRanking = Me.speedRanking

        r.smoothedVelocity = Me.smoothedVelocity

        r.runningOrder = runningOrder
        r.strideFrequency = Me.strideFrequency
        r.strideFrequencyCoursePar = Me.strideFrequencyCoursePar
        r.cadenceError = Me.cadenceError

        r.progress = Me.progress
        r.metresBackFromLeader = Me.metresBackFromLeader
        r.estimatedMetresBackFromLeader = Me.estimatedMetresBackFromLeader

        r.longLat(0) = Me.longLat(0)
        r.longLat(1) = Me.longLat(1)

        r.longLatInOneSec(0) = Me.longLatInOneSec(0)
        r.longLatInOneSec(1) = Me.longLatInOneSec(1)

        ' Brushes are shared by reference, and the line paths and lengths are not copied, so the
        ' clone starts with Nothing paths and zero lengths.
        r.backColor = Me.backColor
        r.foreColor = Me.foreColor
        Return r
    End Function
End Class
Public Class tpdCourse
    Public courseName As String
    Public courseCode As String
    Public nwLongLat(1) As Decimal
    Public seLongLat(1) As Decimal
    Public imageFileName As String

End Class

Public Class tpdRunnerSpeedComparer : Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim left = CType(x, TPDRunner)
        Dim right = CType(y, TPDRunner)
        ' Arguments are swapped for descending order: speeds 12.5 and 14.0 put 14.0 first, and
        ' equal speeds return 0. A non-TPDRunner argument makes CType throw.
        Return right.speed.CompareTo(left.speed)
    End Function
End Class

Partial Class TPDAcceptTerms

    Private Sub TPDAcceptTerms_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Turning TopMost on then off brings the form to the front once without keeping it pinned
        ' above other windows.
        TopMost = True
        TopMost = False
    End Sub
End Class
