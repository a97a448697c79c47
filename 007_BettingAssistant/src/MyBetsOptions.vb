Public Class MyBetsOptions
	Public refreshRequired As Boolean

	Private Sub MyBetsOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' Setting TopMost and clearing it again brings the dialog to the front without leaving it
		' always on top.
		TopMost = True
		TopMost = False
		CheckBox1.Checked = My.Settings.useNewBetsManager
		CheckBox2.Checked = My.Settings.displayKeepBetOptions
		CheckBox3.Checked = My.Settings.myBetsAverageOdds
		CheckBox4.Checked = My.Settings.myBetsSelectionNameClickPlacesBet
	End Sub

	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
		' Only the keep-bet and average-odds options set refreshRequired. The comparison must run
		' before the settings below are overwritten.
		refreshRequired = False
		'this check is done here rather than at the calling point, because I want the check to run
		'before the settings change to apply them,
		If My.Settings.displayKeepBetOptions <> CheckBox2.Checked Then refreshRequired = True
		If My.Settings.myBetsAverageOdds <> CheckBox3.Checked Then refreshRequired = True
		My.Settings.useNewBetsManager = CheckBox1.Checked
		My.Settings.displayKeepBetOptions = CheckBox2.Checked
		My.Settings.myBetsAverageOdds = CheckBox3.Checked
		My.Settings.myBetsSelectionNameClickPlacesBet = CheckBox4.Checked
	End Sub
End Class
