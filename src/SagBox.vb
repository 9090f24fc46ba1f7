Option Strict Off
Option Explicit On
''' <summary>
''' Dialog of Tools › Surface Sag. MenuSag_Click fills the boxes: the surface, the largest Y (its
''' clear aperture), X and the number of steps. The button lists the sag from that Y down to 0 in
''' Rout (RayInterFace -4, SagValueOut), whose Load closes this dialog.
''' </summary>
Friend Class SagBox
	Inherits System.Windows.Forms.Form

	Private Sub SagBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If Language = "ENG" Then
			Text = "Surface Sag"
			SurfLabel.Text = "Surface Nbr"
			YLabel.Text = "Y (max)"
			XLabel.Text = "X"
			StepLabel.Text = "Steps"
			ExeButton.Text = "Execute"
		End If
	End Sub

	Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
		Dim Surf As Double = Val(SurfNbrBox.Text)
		Dim Nstep As Double = Val(NsagStepBox.Text)
		' The step count divides the Y range in SagValueClip, so it must be at least 1.
		If Surf < 0 Or Surf > Msurf Or Nstep < 1 Or Nstep > 32767 Then
			If Language = "ENG" Then
				MsgBox("Surface number or number of steps is out of range.", MsgBoxStyle.Exclamation, AppName)
			Else
				MsgBox("面番号またはステップ数が範囲外です。", MsgBoxStyle.Exclamation, AppName)
			End If
			SurfNbrBox.Focus()
			Exit Sub
		End If
		ComAnalysis.SagSurfV = Surf
		ComAnalysis.NsagStep = Nstep
		ComAnalysis.SagYV = Val(Ybox.Text)
		ComAnalysis.SagXV = Val(Xbox.Text)
		RayInterFace = -4
		EvalInterFace = -4
		Rout.MnuGraph.Visible = False
		Rout.Copy.Visible = True
		Rout.Show()
		' Rout's text is drawn by its panel's Paint. Unlike the other listings, Load gives it no new
		' size here, and under Mono a panel wholly covered by its picture box is not painted on show.
		Rout.Refresh()
	End Sub

	' MenuSag_Click disabled the main window. Rout disables it again for its own time on screen.
	Private Sub SagBox_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		MIVIRO.Enabled = True
	End Sub
End Class
