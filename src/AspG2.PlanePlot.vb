' Draws the plane view on the AspG2 form, with PlotBase2 called first and then input data and a
' surface chosen by DEFINI.D3orD2ColorType. Each branch calls PlotInpData3 before the surface
' plot. In spline mode, CreateGridSpline must run before Plot3DFP2, with grid sizes matching the
' values passed to Plot3DFP2.
Imports System.Math
Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form
#Region " PLANE "
    Private Sub PlotPlane()
        PlotBase2()

        ' Types 1 and 2 pass fixed -90, 0 and an 81 grid. Type 3 passes DEFINI.xAlpha and
        ' DEFINI.yBeta in those positions, with a 51 grid. Any other type draws only the base.
        If DEFINI.D3orD2ColorType = 1 Then

            If AspgControlOption = 2 Then
                Call PlotInpData3(1, -90, 0)
            ElseIf AspgControlOption = 4 Then
                Call PlotInpData3(1, -90, 0)
            Else
                Call PlotInpData3(1, -90, 0)
            End If

            ' Only spline modes 0 and 1 draw a surface. In mode 0, any AspPlotFlag other than 1 or
            ' 2 draws none.
            If DEFINI.AspSplineMode = 0 Then
                If DEFINI.AspPlotFlag = 1 Then
                    Call Plot3DFP(1, 1, 1, 1, 81, -81, -90, 0)
                ElseIf DEFINI.AspPlotFlag = 2 Then
                    Call Plot3DFP(2, 1, 1, 1, 81, -81, -90, 0)
                End If
            ElseIf DEFINI.AspSplineMode = 1 Then
                ' This write to the shared DEFINI persists after the call, so later reads of
                ' AspPlotFlag see 4. Type 2 leaves it unchanged.
                DEFINI.AspPlotFlag = 4
                Call CreateGridSpline(81, 81)
                Call Plot3DFP2(3, 1, 1, 1, 81, -81, -90, 0)
            End If

        ElseIf DEFINI.D3orD2ColorType = 2 Then

            If AspgControlOption = 2 Then
                Call PlotInpData3(1, -90, 0)
            Else
                Call PlotInpData3(1, -90, 0)
            End If

            If DEFINI.AspSplineMode = 0 Then
                If DEFINI.AspPlotFlag = 1 Then
                    Call Plot3DFP(1, 1, 1, 1, 81, -81, -90, 0)
                ElseIf DEFINI.AspPlotFlag = 2 Then
                    Call Plot3DFP(2, 1, 1, 1, 81, -81, -90, 0)
                End If
            ElseIf DEFINI.AspSplineMode = 1 Then
                Call CreateGridSpline(81, 81)
                ' Differs from type 1 only in the second argument, 2 instead of 1.
                Call Plot3DFP2(3, 2, 1, 1, 81, -81, -90, 0)
            End If
        ElseIf DEFINI.D3orD2ColorType = 3 Then

            Call PlotInpData3(1, DEFINI.xAlpha, DEFINI.yBeta)

            If DEFINI.AspSplineMode = 0 Then
                If DEFINI.AspPlotFlag = 1 Then
                    Call Plot3DFP(1, 2, 1, 3, 51, -51, DEFINI.xAlpha, DEFINI.yBeta)
                ElseIf DEFINI.AspPlotFlag = 2 Then
                    Call Plot3DFP(2, 2, 1, 3, 51, -51, DEFINI.xAlpha, DEFINI.yBeta)
                End If
            ElseIf DEFINI.AspSplineMode = 1 Then
                Call CreateGridSpline(51, 51)
                ' The first argument is 4 here, against 3 in types 1 and 2.
                Call Plot3DFP2(4, 2, 1, 3, 51, -51, DEFINI.xAlpha, DEFINI.yBeta)
            End If
        End If
    End Sub
#End Region
End Class
