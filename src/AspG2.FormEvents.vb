' Positions and sizes this form relative to MIVIRO according to AspgControlOption, then lays out
' the AspP picture box below a 31-pixel top strip and sets menu captions in English or Japanese.
' It draws with PlotPlane for D3orD2ColorType up to 2 or PlotSect for 3, on load and again on
' every resize. Loading also keeps the form on top, disables MIVIRO (and LensDrawG when
' LensDrawnFlag is 1) and hides AspG.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Partial Class AspG2
    Inherits System.Windows.Forms.Form

    Private Sub AspG2_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load
        ' Options other than 2 and 4 keep the form's default position and size.
        If AspgControlOption = 2 Then
            Me.Top = MIVIRO.Top + OutA2Ya
            Me.Left = MIVIRO.Left + OutA2Xa
        ElseIf AspgControlOption = 4 Then
            Me.Top = MIVIRO.Top + OutA2Yb
            Me.Left = MIVIRO.Left + OutA2Xb
        End If
        If AspgControlOption = 2 Then
            Me.Width = AspG2W0
            Me.Height = AspG2H0
        ElseIf AspgControlOption = 4 Then
            If DEFINI.D3orD2ColorType = 3 Then
                Me.Width = AspG2W3
                Me.Height = AspG2H3
            Else
                Me.Width = AspG2W1
                Me.Height = AspG2H1
                ' Only this branch copies the chosen size into AspG2W2 and AspG2H2.
                AspG2W2 = Me.Width
                AspG2H2 = Me.Height
            End If
        End If

        ' AspP fills the client area below the top 31 pixels, so a client height of 300 gives AspP
        ' a height of 269.
        AspP.Top = 31
        AspP.Left = 0
        AspP.Width = Me.ClientRectangle.Width
        AspP.Height = Me.ClientRectangle.Height - 31
        If Language = "ENG" Then
            MnuClose.Text = "Close"
            Copy.Text = "Copy"
        Else
            MnuClose.Text = "閉じる"
            Copy.Text = "コピー"
        End If

        ' Color types above 3 draw nothing.
        If DEFINI.D3orD2ColorType <= 2 Then
            PlotPlane()
        ElseIf DEFINI.D3orD2ColorType = 3 Then
            PlotSect()
        End If

        Me.TopMost = True
        MIVIRO.Enabled = False    'MIVIRO　使用不可
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False  'LensDrawG　使用不可

        AspG.Hide()

    End Sub
    Private Sub AspP_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AspP.Paint

    End Sub

    Private Sub AspG2_Resize(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles Me.Resize
        ' Repeats the load layout so the plot is redrawn at the new client size.
        AspP.Top = 31
        AspP.Left = 0
        AspP.Width = Me.ClientRectangle.Width
        AspP.Height = Me.ClientRectangle.Height - 31
        If DEFINI.D3orD2ColorType <= 2 Then
            PlotPlane()
        ElseIf DEFINI.D3orD2ColorType = 3 Then
            PlotSect()
        End If

    End Sub


    Private Function AutoRedraw(ByVal pict As PictureBox) _
        As System.Drawing.Graphics
        ' Make the Image so we'll have something on which to draw.
        If pict.Image Is Nothing Then
            ' The bitmap is created only on the first call, at the picture box's size then, and is
            ' kept afterwards.
            pict.Image = New Bitmap(pict.ClientRectangle.Width, pict.ClientRectangle.Height)
        End If

        ' Return a Graphics object for drawing on the Image.
        Return Graphics.FromImage(pict.Image)
    End Function
    Private Sub MnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuClose.Click
        Me.Close()
    End Sub
 
    Private Sub AspG2_MenuComplete(sender As Object, e As EventArgs) Handles Me.MenuComplete

    End Sub
End Class
