Imports System.Runtime.CompilerServices
Imports System.Web.HttpUtility
Imports JSON

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports TimeZoneConverter
Imports Newtonsoft.Json

Partial Public Class betfairTabPage
    Inherits TabPage

    'the betfair market id for the tabPage

    'this datatable holds infomation for the grid interface within the tabpage
    'and is the primary object for controlling the content of the grid interface

    'the total matched value for the market

    'the object that will be called to populate silks urls

    'the market object for this betfair tab page

    'number variable to determine what sort of tradePage this is
    'indicate if this tab is a grid or ladder interface

    'the silks picture boxes on the ladder interface

    'points to the parent tab page
    'particularly in the case where this is a downstream tab page

    'the index of the layout row

    'shows the selected layout row on this tabpage
    'generally used for downstream tabs

    'arrays to hold race information

    'variable to hold the number of non runners

    'variable to hold the prior total matched value

    Private Sub updateMetaData()
        'this routine will update the horse form string that is used to populate the runner form tooltips

        Dim weightPounds As Integer
        Dim weightKgs As Integer
        Dim weightKgsString As String

        ' Any failure ends the whole update silently. Runners before the failing one keep their
        ' new values, and later ones keep their old values.
        Try

            ' The loop runs over horsePastForm, but uses the same index for marketDetails.runners
            ' and, on the grid, BetsData.Rows, so all of them must be in the same runner order and
            ' be at least as long. Runners with no metaData keep whatever values they held before.
            For i As Integer = 0 To horsePastForm.Length - 1
                If Not IsNothing(marketDetails.runners(i).metaData) Then

                    horsePastForm(i) = marketDetails.runners(i).metaData("FORM")
                    daysSinceLastRun(i) = marketDetails.runners(i).metaData("DAYS_SINCE_LAST_RUN")
                    trainer(i) = marketDetails.runners(i).metaData("TRAINER_NAME")
                    jockey(i) = marketDetails.runners(i).metaData("JOCKEY_NAME")
                    weightKgsString = ""
                    If marketDetails.runners(i).metaData("WEIGHT_UNITS") = "pounds" Then
                        weightPounds = marketDetails.runners(i).metaData("WEIGHT_VALUE")
                        ' Splits a pound weight into stones and pounds at 14 pounds per stone,
                        ' despite the variable name. For example, 145 pounds gives 10 here and 5
                        ' on the next line, shown as "10-5".
                        weightKgs = Int(weightPounds / 14)
                        weightPounds = weightPounds Mod 14
                        weightKgsString = weightKgs & "-" & weightPounds
                        ageWeight(i) = marketDetails.runners(i).metaData("AGE") & "/" & weightKgsString
                    Else
                        ' Non-pound weights are shown unconverted, with their unit after the
                        ' value.
                        ageWeight(i) = marketDetails.runners(i).metaData("AGE") & "/" & marketDetails.runners(i).metaData("WEIGHT_VALUE") & " " & marketDetails.runners(i).metaData("WEIGHT_UNITS")
                    End If

                    ' A blank claim is stored as 0 so the tooltip always shows a number.
                    If marketDetails.runners(i).metaData("JOCKEY_CLAIM") <> "" Then
                        jockeyClaim(i) = marketDetails.runners(i).metaData("JOCKEY_CLAIM")
                    Else
                        jockeyClaim(i) = "0"
                    End If
                    wearing(i) = marketDetails.runners(i).metaData("WEARING")
                    stallDraw(i) = marketDetails.runners(i).metaData("STALL_DRAW")

                    If betfairInterfaceType = 0 Then
                        ' Only the grid interface writes the cloth number into its datatable row,
                        ' so that grid row must belong to the same runner as index i.
                        BetsData.Rows(i)("raceCardNo") = New NumericString(marketDetails.runners(i).metaData("CLOTH_NUMBER_ALPHA"))
                    End If

                    raceCardNo(i) = marketDetails.runners(i).metaData("CLOTH_NUMBER_ALPHA")
                    silksDesc(i) = marketDetails.runners(i).metaData("COLOURS_DESCRIPTION")
                    owner(i) = marketDetails.runners(i).metaData("OWNER_NAME")
                    bred(i) = marketDetails.runners(i).metaData("BRED")
                    ' The dam name and year are read only when DAM_BRED is present. Without it the
                    ' field is left blank rather than partly built. Sire and damsire follow the
                    ' same rule.
                    If marketDetails.runners(i).metaData.ContainsKey("DAM_BRED") Then
                        dam(i) = marketDetails.runners(i).metaData("DAM_NAME") & "/" & marketDetails.runners(i).metaData("DAM_BRED") & "/" & marketDetails.runners(i).metaData("DAM_YEAR_BORN")
                    Else
                        dam(i) = ""
                    End If

                    If marketDetails.runners(i).metaData.ContainsKey("SIRE_BRED") Then
                        sire(i) = marketDetails.runners(i).metaData("SIRE_NAME") & "/" & marketDetails.runners(i).metaData("SIRE_BRED") & "/" & marketDetails.runners(i).metaData("SIRE_YEAR_BORN")
                    Else
                        sire(i) = ""
                    End If

                    If marketDetails.runners(i).metaData.ContainsKey("DAMSIRE_BRED") Then
                        damSire(i) = marketDetails.runners(i).metaData("DAMSIRE_NAME") & "/" & marketDetails.runners(i).metaData("DAMSIRE_BRED") & "/" & marketDetails.runners(i).metaData("DAMSIRE_YEAR_BORN")
                    Else
                        damSire(i) = ""
                    End If

                    colourSex(i) = marketDetails.runners(i).metaData("COLOUR_TYPE") & "/" & marketDetails.runners(i).metaData("SEX_TYPE")
                    officialRating(i) = marketDetails.runners(i).metaData("OFFICIAL_RATING")

                    Dim forecastPriceDenominator As Decimal = marketDetails.runners(i).metaData("FORECASTPRICE_DENOMINATOR")
                    Dim forecastPriceNumerator As Decimal = marketDetails.runners(i).metaData("FORECASTPRICE_NUMERATOR")

                    If forecastPriceDenominator <> 0 Then
                        ' Converts the fractional forecast into decimal odds by adding back the
                        ' stake, rounded to 2 places. For example, 5/2 gives 2.5 + 1 = 3.5.
                        forecastPrice(i) = Math.Round(forecastPriceNumerator / forecastPriceDenominator + 1, 2).ToString
                    Else
                        ' A zero denominator leaves the forecast blank instead of dividing by
                        ' zero.
                        forecastPrice(i) = ""
                    End If

                    Select Case 1

                        Case 1

                            horseForm(i) = "Jockey: " & jockey(i) & vbLf &
                                           "Trainer: " & trainer(i) & vbLf &
                                           "Owner: " & owner(i) & vbLf &
                                           "Age/weight: " & ageWeight(i) & vbLf &
                                           "Jockey claim: " & jockeyClaim(i) & vbLf &
                                           "Bred: " & bred(i) & vbLf &
                                           "Dam: " & dam(i) & vbLf &
                                           "Sire: " & sire(i) & vbLf &
                                           "DamSire: " & damSire(i) & vbLf &
                                           "Colour/Sex: " & colourSex(i) & vbLf &
                                           "Form: " & horsePastForm(i) & vbLf &
                                           "Official rating: " & officialRating(i) & vbLf &
                                           "Forecast price: " & forecastPrice(i) & vbLf &
                                           "Days since last run: " & daysSinceLastRun(i) & vbLf &
                                           "Wearing: " & wearing(i) & vbLf &
                                           "Stall draw: " & stallDraw(i)

                        Case 2, 3

                            horseForm(i) = "Jockey: " & jockey(i) & vbLf &
                                           "Trainer: " & trainer(i) & vbLf &
                                           "Age/weight: " & ageWeight(i) & vbLf &
                                           "Jockey claim: " & jockeyClaim(i) & vbLf &
                                           "Form: " & horsePastForm(i) & vbLf &
                                           "Days since last run: " & daysSinceLastRun(i) & vbLf &
                                           "Wearing: " & wearing(i) & vbLf &
                                           "Stall draw: " & stallDraw(i)
                    End Select

                End If

            Next

        Catch ex As Exception
        End Try

    End Sub

    Public Sub getSilks(ByVal marketId As String)

        Dim i As Integer
        Dim j As Integer
        Dim silkSubIndex As Integer

        'this routine will check if there are silks that can be shown
        If marketId <> currentMarketId Then
            Exit Sub
        End If

        Try

            'check the silks object is available
            If IsNothing(refreshSilksObj) Then
                Exit Sub
            End If

            ' After a failed silks refresh, the existing silks are left as they are.
            If refreshSilksObj.refreshError Then
                Exit Sub
            End If

            If betfairInterfaceType = 0 Then

                If showSilksPref Then

                    'loop through the runners on the datatable
                    For i = 0 To BetsData.Rows.Count - 1

                        'work out which silks object relates to which datatable row
                        silkSubIndex = -1
                        ' Silks are matched to grid rows by selectionId rather than by position,
                        ' and the grid row index is written back into silkIndex for that silk.
                        For j = 0 To refreshSilksObj.selecId.Length - 1
                            If Val(BetsData.Rows(i)("selectionId").ToString) = refreshSilksObj.selecId(j) Then
                                silkSubIndex = j
                                refreshSilksObj.silkIndex(j) = i
                                Exit For
                            End If
                        Next

                        ' Rows with no matching silk keep their previous URL.
                        If silkSubIndex <> -1 Then
                            silksURL(i) = refreshSilksObj.silksURL(silkSubIndex)
                        End If

                    Next

                    If Not IsNothing(gridInterface) Then
                        gridInterface.refreshCells()
                    End If

                    ' Raised only after the URLs are stored and the grid is repainted.
                    RaiseEvent silksUpdated()

                End If
            Else
                'this is for the ladder interface
                If My.Settings.showSilksOnLadder Then
                    If Not IsNothing(ladderRunnerSilks) Then
                        'determine the index of silks on the interface, and associate silks objects and marketDetails runners
                        For i = 0 To ladderRunnerSilks.Length - 1
                            ' The ladder picture boxes are assumed to be in runner order, one per
                            ' runner. Any error here is caught and logged below.
                            ladderRunnerSilks(i).Image = refreshSilksObj.getSilkImage(marketDetails.runners(i).selectionId)
                        Next
                    End If

                    'Need to associate selectionId to the index of the silks object list
                    'used in the rellators
                    For i = 0 To marketDetails.runners.Length - 1
                        ' On the ladder, silkIndex holds the runner's index in
                        ' marketDetails.runners, whereas on the grid it holds the datatable row
                        ' index.
                        For j = 0 To refreshSilksObj.selecId.Length - 1
                            If marketDetails.runners(i).selectionId = refreshSilksObj.selecId(j) Then
                                refreshSilksObj.silkIndex(j) = i
                                Exit For
                            End If
                        Next
                    Next

                    RaiseEvent silksUpdated()
                End If
            End If


        Catch ex As Exception
            logDiagnostic(Me, ex.ToString)
        End Try

    End Sub

    Private Sub getNonRunnerCount(ByVal t As String)
        'this routine will get the current non runner count
        Dim nonRunners() As String
        Try
            nonRunners = Split(t, ";")
            ' The count is the number of ";" separators. For example, "a;b;" gives 2 and an empty
            ' string gives 0.
            nonRunnerCount = nonRunners.Length - 1
        Catch ex As Exception
            nonRunnerCount = 0
        End Try
    End Sub

    Public Sub updateTotalMatched(ByVal totalMatched As Decimal)

        'THIS MUST BE THREADSAFE
        Dim activeRowIndex As Integer
        Dim totalMatchedStr As String

        Try

            ' The new value is recorded before any label is touched, so it is kept even if the
            ' label update fails.
            prevTotalMatched = totalMatched

            If betfairInterfaceType = 0 Then
                'this sets the totalMatched for the central grid interface
                If IsNothing(parentTabPage) Then
                    activeRowIndex = selectedLayoutRow
                Else
                    activeRowIndex = parentTabPage.selectedLayoutRow
                End If
                ' Only the tab whose layout row is currently selected updates a label. Row 0 shows
                ' the total on this tab's own label, and other rows show it on the parent tab's
                ' label.
                If activeRowIndex = layoutRow Then
                    totalMatchedStr = currencySymbol & FormatNumber(totalMatched)
                    If activeRowIndex = 0 Then
                        If totalMatchedLabel.Text <> totalMatchedStr Then totalMatchedLabel.Text = totalMatchedStr
                    Else
                        If parentTabPage.totalMatchedLabel.Text <> totalMatchedStr Then parentTabPage.totalMatchedLabel.Text = totalMatchedStr
                    End If
                End If

            Else
                ' The ladder interface always shows its own total.
                totalMatchedStr = currencySymbol & FormatNumber(totalMatched)
                If totalMatchedLabel.Text <> totalMatchedStr Then totalMatchedLabel.Text = totalMatchedStr
            End If

        Catch ex As Exception

        End Try


    End Sub

End Class
