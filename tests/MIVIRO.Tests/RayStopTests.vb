Imports MIVIRO.ComAnalysis
Imports MIVIRO.DEFINI

''' <summary>
''' Ray aiming at the stop, as the lens drawing does it: RayStop aims a ray of a field at a point of the stop,
''' TSKEW traces it. The Cooke triplet of Lenses/cooke.miviro has its stop, radius 4.5, at the middle element.
''' </summary>
Public Class RayStopTests
    <Fact>
    Public Sub AimedRaysPassTheStopWhereAimedAndAMissIsFlagged()
        Ui.OpenLens("Lenses/cooke.miviro")
        Ui.Run(Sub()
                   Assert.Equal(4.5, Clap(ASTOP))
                   For Each field In {0.0, 1.0}
                       Dim yc As Object = SCY0 * field, xc As Object = 0.0, zc As Object = 0.0, y1 As Object = 0.0, x1 As Object = 0.0
                       RayObjYtemp = field : RayObjXtemp = 0
                       ChiefTrace(yc, xc, zc, 1, y1, x1, 0)
                       Dim aim = Function(ys As Double, xs As Double) As Double()
                                     Dim flag As Object = 0
                                     RayStop(1, yc, xc, zc, ys, xs, flag, 0)
                                     If CInt(flag) <> 0 Then Return Nothing
                                     RayInterFace = 0
                                     TSKEW(1, 1, yc, xc, zc, PlaneYe - PlaneYeCt, PlaneXe - PlaneXeCt, 1, 0)
                                     Return {Ray(ASTOP, 1), Ray(ASTOP, 2)}
                                 End Function
                       For Each target In {({0.0, 0.0}), ({4.5, 0.0}), ({-1.35, 3.6})}
                           Dim passed = aim(target(0), target(1))
                           Assert.Equal(target(0), passed(0), 0.000001)
                           Assert.Equal(target(1), passed(1), 0.000001)
                       Next
                       Assert.Null(aim(4.545, 0))
                       Assert.Equal(11, CInt(IERRAY(1)))
                   Next
               End Sub)
    End Sub
End Class
