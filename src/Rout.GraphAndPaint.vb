' The Rout form's graph menu and its Panel1 painting both branch on the shared RayInterFace mode
' value. The graph menu opens a chart window chosen by that mode. Panel1's paint handler calls the
' matching output routine. For mode 11, fan data are traced for every field before the modal fan
' chart dialog opens, and this form closes once that dialog returns. AutoRedraw returns a Graphics
' that draws onto a bitmap kept as a PictureBox's Image.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System
Imports System.Drawing.Drawing2D
Partial Friend Class Rout
	Inherits System.Windows.Forms.Form

    Sub MnuGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuGraph.Click

        If RayInterFace = 11 Then
            AbeDrawG1.Top = 100
            AbeDrawG1.Left = 150
            AbeDrawG1.Width = 700
            AbeDrawG1.Height = 600
            Dim i As Short
            ' If NFanField is zero or less, the loop body never runs and the dialog opens with no
            ' new traces. RayAiming = 1 takes precedence over AplanaticAiming, so the aplanatic
            ' routine runs only when RayAiming is not 1 and AplanaticAiming is nonzero.
            For i = 1 To NFanField
                ' Depth is reset to 1 on every pass, so each field index i is traced with the same
                ' starting depth.
                Dim Depth As Short = 1
                If RayAiming = 1 Then
                    RayFanWideAngle(Me, Depth, i)
                ElseIf AplanaticAiming = 0 Then
                    RayFanTrace(RayEval2, Depth, i)
                Else
                    RayFanAplanatic(RayEval2, Depth, i)
                End If
            Next i
            ' ShowDialog blocks until the chart is closed, so the Close on the following lines
            ' runs only after the user leaves the chart.
            AbeDrawG1.Owner = MIVIRO
            AbeDrawG1.ShowDialog()
            AbeDrawG1.Enabled = True
            Me.Close()
        ElseIf RayInterFace = 12 Then

            AbeDrawG2.Top = 100
            AbeDrawG2.Left = 150
            AbeDrawG2.Width = 700
            AbeDrawG2.Height = 600
            ' The longitudinal chart opens non-modally, so this form stays open and usable beside
            ' it.
            AbeDrawG2.Show()

        ElseIf RayInterFace = 4 Then

            ' Modes 4, 6 and 61 hide the numeric menu and open the graph modally. All other modes
            ' show the menu and open it with Show, which does not block.
            RoutG.MenuNumeric.Visible = False
            RoutG.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            ' The graph window is placed at OutPX, OutPY relative to this form's position.
            RoutG.Top = Me.Top + OutPY
            RoutG.Left = Me.Left + OutPX
            RoutG.Height = 500
            RoutG.Width = 600
            RoutG.ShowDialog()

        ElseIf RayInterFace = 6 Or RayInterFace = 61 Then

            RoutG.MenuNumeric.Visible = False
            RoutG.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            RoutG.Top = Me.Top + OutPY
            RoutG.Left = Me.Left + OutPX
            RoutG.Height = 500
            RoutG.Width = 600
            RoutG.ShowDialog()
        Else

            RoutG.MenuNumeric.Visible = True
            RoutG.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            RoutG.Top = Me.Top + OutPY
            RoutG.Left = Me.Left + OutPX
            RoutG.Height = 500
            RoutG.Width = 600
            RoutG.Show()

        End If

    End Sub


    Sub MnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrint.Click
    End Sub

    Private Sub Rout_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    Private Sub Rout_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub DrawP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawP.Click
    End Sub

    Private Sub Rout_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles MyBase.Scroll

    End Sub

    Private Sub DrawP_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawP.GotFocus
    End Sub

    Private Sub DrawP_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DrawP.Paint


    End Sub

    Private Sub DrawP_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawP.Resize

    End Sub

    Private Sub DrawP_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawP.SizeChanged
    End Sub

    Private Sub Panel1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.GotFocus

        ' Refresh invalidates DrawP and repaints it at once whenever Panel1 gains focus.
        DrawP.Refresh()

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        ' Mode 3 and any value not listed draw nothing here. Modes 1 and 5 share one routine, as
        ' do 4, 6 and 61.
        If RayInterFace = -4 Then
            SagValueOut()
        ElseIf RayInterFace = -3 Then
            LensListOut()
        ElseIf RayInterFace = -2 Then
            Seidel3Out()
        ElseIf RayInterFace = -1 Then

            ParaRayOut()

        ElseIf RayInterFace = 0 Then

            RayMemoOut()

        ElseIf RayInterFace = 1 Then
            RayFobOut()
        ElseIf RayInterFace = 2 Then
            ' Any Language value other than "ENG" gets the Japanese caption.
            If Language = "ENG" Then
                RayEval1.Text = "Spot Diagram"
            Else
                RayEval1.Text = "スポットダイアグラム"
            End If
        ElseIf RayInterFace = 3 Then

        ElseIf RayInterFace = 4 Then

            GmtfOut()

        ElseIf RayInterFace = 5 Then
            RayFobOut()
        ElseIf RayInterFace = 6 Or RayInterFace = 61 Then

            GmtfOut()

        ElseIf RayInterFace = 7 Then
            MultiMTFOut()
        ElseIf RayInterFace = 11 Then
            FanOut()
        ElseIf RayInterFace = 12 Then
            LongOut()
        Else

        End If

        ' This check runs after every mode branch, including modes that draw nothing.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

    End Sub

    Private Sub Rout_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
    End Sub

	Private Function AutoRedraw(ByVal pict As System.Windows.Forms.PictureBox) As System.Drawing.Graphics

		' The bitmap is created only while Image is empty, so a later resize keeps the old bitmap
		' size. A zero width or height makes the Bitmap constructor throw ArgumentException.
		If pict.Image Is Nothing Then
			Dim B As Bitmap = New Bitmap(pict.ClientRectangle.Width, pict.ClientRectangle.Height)
			pict.Image = B
		End If
		' Each call returns a new Graphics over the same image, and the caller is responsible for
		' disposing it.
		AutoRedraw = Graphics.FromImage(pict.Image)
	End Function

End Class
