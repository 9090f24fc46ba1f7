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

    <Fact>
    Public Sub RayFanFindsTheSagittalRayAtTheStopEdgeOffAxis()
        ' Lenses/raystop-triplet10.miviro: stop at surface 3, field 10 degrees. Evaluate › Ray Fan
        ' Numeric Analysis at field 1.0, X fan from 1.0 down to 0 in 2 rays: the first is aimed at
        ' the stop's edge (x = Clap(3), y = 0), which every surface passes.
        Ui.OpenLens("Lenses/raystop-triplet10.miviro")
        Ui.Dialogs.Enqueue(Sub(listing) listing.Close())
        Ui.Run(Sub() Ui.MainForm.RayAbeForObj.PerformClick())
        Ui.Run(Sub()
                   Dim d = Global.MIVIRO.My.MyProject.Forms.RayEval2
                   d.RayObjY(0).Text = "1"
                   d.RayXloBox.Text = "0" : d.RayXupBox.Text = "1" : d.RayXNbrBox.Text = "2"
                   d.ExeButton.PerformClick()
                   d.CloseButton.PerformClick()
               End Sub)
        Ui.Run(Sub()
                   Assert.Equal(0, CInt(FanXErCode(0, 1, 1)))
                   Assert.Equal(Clap(ASTOP), XFanXref(1), 6)
                   Assert.Equal(0.0, XFanYref(1), 6)
               End Sub)
    End Sub

    <Fact>
    Public Sub RayFanListingNamesTheSurfaceWhereAnXRayIsBlocked()
        ' Lenses/raystop-obstructed.miviro: a singlet with an obstruction of radius 3 on surface 1.
        ' Ray Fan Numeric Analysis on axis, Y fan from -1 to 1 in 11 rays, X fan from 0 to 1 in 2
        ' rays: the X ray at 0 meets the obstruction, and its row names surface 1.
        Ui.OpenLens("Lenses/raystop-obstructed.miviro")
        Dim text As String = Nothing
        Ui.Dialogs.Enqueue(Sub(listing)
                               text = Ui.Listing(listing, "FanClip", 1)
                               listing.Close()
                           End Sub)
        Ui.Run(Sub() Ui.MainForm.RayAbeForObj.PerformClick())
        Ui.Run(Sub()
                   Dim d = Global.MIVIRO.My.MyProject.Forms.RayEval2
                   d.RayObjY(0).Text = "0"
                   d.RayYloBox.Text = "-1" : d.RayYupBox.Text = "1" : d.RayYNbrBox.Text = "11"
                   d.RayXloBox.Text = "0" : d.RayXupBox.Text = "1" : d.RayXNbrBox.Text = "2"
                   d.ExeButton.PerformClick()
                   d.CloseButton.PerformClick()
               End Sub)
        Dim xFan = text.Substring(text.IndexOf("***** X-FAN *****")).Split({vbCrLf}, StringSplitOptions.None)
        Assert.EndsWith("0.000000 Ray intersects into the obstruction area at surface 1.", xFan(3))
    End Sub
End Class
