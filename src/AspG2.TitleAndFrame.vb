' Sets the window title for a wavefront map or point spread function plot, in English or in
' Japanese, and then sets the plot origin and the data ranges used for axis scaling. When
' ZahyoFlag is 0, the ranges come from scanning the data arrays from NDPstat to NDPend. Otherwise
' they come from the stored AspXminUv through AspYmaxUv limits.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form

    Private Sub PlotBase2()
        Dim i, IPmax As Integer
        MnuDirect = 1
        If Language = "ENG" Then
            If AspgControlOption = 2 Then
                Text = "Wavefront Map"
            ElseIf AspgControlOption = 4 Then
                Text = "PSF:Point Spread Function"
                If DiffNote = 0 Then
                    Text = "PSF:Point Spread Function"
                ElseIf DiffNote = 1 And FftDirectFlag = 0 Then
                    Text = "PSF:Point Spread Function (FFT)"
                ElseIf DiffNote = 1 And FftDirectFlag = 1 Then
                    Text = "PSF:Point Spread Function (Direct Integral)"
                End If
            End If
        Else
            If AspgControlOption = 2 Then
                Text = "波面収差"
            ElseIf AspgControlOption = 4 Then
                Text = "点像強度分布"
                If DiffNote = 1 And FftDirectFlag = 0 Then
                    Text = "点像強度分布 (FFT)"
                ElseIf DiffNote = 1 And FftDirectFlag = 1 Then
                    Text = "点像強度分布 (直接積分)"
                End If
            End If
        End If
        ' The origin sits 20% of AspP's width from the left and 80% of its height from the top.
        as_xzero = AspP.Width * 0.2
        as_yzero = AspP.Height * 0.8
        If ZahyoFlag = 0 Then
            ' Each minimum and maximum starts at the first point, so the loop begins at NDPstat +
            ' 1. If NDPend equals NDPstat, every range collapses to that single point.
            as_xdmin = Xdata(NDPstat)
            as_xdmax = Xdata(NDPstat)
            as_ydmin = Ydata(NDPstat)
            as_ydmax = Ydata(NDPstat)

            as_xbmin = Xdatb(NDPstat)
            as_xbmax = Xdatb(NDPstat)

            Dim xbmin, xbmax As Double
            IPmax = NDPstat + 1
            For i = NDPstat + 1 To NDPend
                If as_xdmin > Xdata(i) Then as_xdmin = Xdata(i)
                If as_xdmax < Xdata(i) Then as_xdmax = Xdata(i)
                If as_xbmin > Xdatb(i) Then as_xbmin = Xdatb(i)
                If as_xbmax < Xdatb(i) Then as_xbmax = Xdatb(i)
                If as_ydmin > Ydata(i) Then as_ydmin = Ydata(i)
                If as_ydmax < Ydata(i) Then
                    ' IPmax holds the index of the highest Y value, but it starts at NDPstat + 1
                    ' rather than NDPstat.
                    as_ydmax = Ydata(i) : IPmax = i
                End If
            Next i
            ' Scales PSF intensities in place so the peak becomes 1; for example, a peak of 4
            ' turns 2 into 0.5.
            If AspgControlOption = 4 And as_ydmax > 1.0# Then
                For i = NDPstat To NDPend
                    Ydata(i) = Ydata(i) / as_ydmax
                Next i
                as_ydmin = as_ydmin / as_ydmax
                as_ydmax = as_ydmax / as_ydmax
            End If
            ' Keeps copies of the scanned ranges.
            as_xdminS = as_xdmin
            as_xdmaxS = as_xdmax
            xbmin = as_xbmin
            xbmax = as_xbmax
            as_ydminS = as_ydmin
            as_ydmaxS = as_ydmax
        Else
            as_xdmin = AspXminUv
            as_xdmax = AspXmaxUv
            as_ydmin = AspYminUv
            as_ydmax = AspYmaxUv
        End If

    End Sub
End Class
