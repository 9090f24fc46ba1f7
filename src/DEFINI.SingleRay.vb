' Traces a single ray through the surfaces of an optical system. RayStart builds the starting
' point and direction cosines from an object position and an aim point. Ray1st carries that ray
' surface by surface through SKEW and records the position and direction at each surface in the
' shared DataMemory table. RayOne is the entry point that returns the image-plane coordinates.
' When the aperture stop lies beyond surface 1, RayOne repeatedly calls Ray1st with Nstop
' temporarily set to 0 to search for the pupil aim point whose ray lands on the requested stop
' coordinates, then traces that ray to the image. Nstop, Msurf and DataMemory are module state
' shared by these routines.
Option Explicit On
Imports System.Math

Partial Module DEFINI

    '状態変数の定義

    '**************************************************************************************************
    '       Procedure Name  :       Ray1st
    '       Function     :       最初の光線       
    '       Argument       :        
    '       Returns                :       
    '
    '       Date Built             :       1999/12/20
    '**************************************************************************************************
    Public Sub Ray1st(ByRef xobj, ByRef yobj, ByRef xref, ByRef yref, ByRef kwav, ByRef ksurf, ByRef xout, ByRef yout, ByRef zout, ByRef ErrFlag)
        Const pai As Double = 3.141593 ' Need Strict Value For Shift error
        Dim k As Short
        Dim cwav As Short
        Dim xsn As Double
        Dim ysn As Double
        Dim zsn As Double
        Dim xs As Double
        Dim ys As Double
        Dim zs As Double
        Dim xscos As Double
        Dim yscos As Double
        Dim zscos As Double
        Dim cs As Double
        Dim ts As Double
        Dim xscosn, yscosn, zscosn As Double
        Dim x0, y0, z0 As Double

        '*** Ray Analysis for the Real Image Point (xa,ya) ***

        '*** Entrance Pupil 上の状態変数を求める ***

        If Nstop = 0 Then   'NstopはDef_Surfの中で入射瞳の位置に設定されてる
            xsn = xref       'xrefは参照光線
            ysn = yref
            cs = 0
            ts = EntPos

            RayStart(xobj, yobj, xsn, ysn, zs, xscos, yscos, zscos, cs, ts, ErrFlag)

            cwav = 0

            zsn = zs
            xscosn = xscos
            yscosn = yscos
            zscosn = zscos

            RayTrace(cwav, kwav, xsn, ysn, zsn, xscosn, yscosn, zscosn, xs, ys, zs, xscos, yscos, zscos, ErrFlag)

            If ErrFlag <> 0 Then Exit Sub

            xsn = xs
            ysn = ys
            zsn = zs
            xscosn = xscos
            yscosn = yscos
            zscosn = zscos
        End If
        '**********

        If Nstop = 1 Then   'Nstopは入射瞳までの面番号
            xsn = xref
            ysn = yref
            cs = cv(1)  '入射瞳面の曲率
            ts = 0

            RayStart(xobj, yobj, xsn, ysn, zsn, xscosn, yscosn, zscosn, cs, ts, ErrFlag)

            If ErrFlag <> 0 Then Exit Sub
        End If
        '****************

        '状態変数の計算を入れる
        DataMemory(0, 1) = yobj
        DataMemory(0, 2) = xobj
        DataMemory(0, 3) = RayObjZV
        DataMemory(0, 4) = yscosn
        DataMemory(0, 5) = xscosn
        DataMemory(0, 6) = zscosn

        ' Surfaces 1 to ksurf-1 are traced. Each pass stores the point handed to SKEW and the
        ' cosines it returns in row k, then feeds SKEW's outputs back as the next input. If ksurf
        ' is 1 or less the loop is skipped, and the outputs keep whatever xs, ys and zs held
        ' before.
        For k = 1 To ksurf - 1

            ComAnalysis.SKEW(kwav, k, xscosn, yscosn, zscosn, xsn, ysn, zsn, x0, y0, z0, xscos, yscos, zscos, xs, ys, zs, ErrFlag)

            If (ErrFlag <> 0) Then
                MsgBox("RayFailure at Surf" + CStr(k))
                Exit Sub
            End If

            DataMemory(k, 1) = ysn
            DataMemory(k, 2) = xsn
            DataMemory(k, 3) = zsn

            xsn = xs
            ysn = ys
            zsn = zs
            xscosn = xscos
            yscosn = yscos
            zscosn = zscos

            DataMemory(k, 4) = yscos
            DataMemory(k, 5) = xscos
            DataMemory(k, 6) = zscos

        Next k

        ' The last SKEW result goes to the caller and to row Msurf, even when ksurf differs from
        ' Msurf.
        xout = xs ' "xout" means Main Ray Pos. at Surface "ksurf"
        yout = ys
        zout = zs

        DataMemory(Msurf, 1) = ys
        DataMemory(Msurf, 2) = xs
        DataMemory(Msurf, 3) = zs
        DataMemory(Msurf, 4) = yscos
        DataMemory(Msurf, 5) = xscos
        DataMemory(Msurf, 6) = zscos

    End Sub
    '**************************************************************************************************
    '       Function Name  :       STOP 設定
    '**************************************************************************************************
    Public Sub RayOne(ByRef xobj, ByRef yobj, ByRef xref, ByRef yref, ByRef kwav, ByRef xim, ByRef yim)

        Dim ErrFlag As Short
        Dim ConfMode As Short

        Dim k As Short
        Dim clen As Double
        Dim elen As Double
        Dim xout, yout, zout As Double
        Dim i, Iteration As Short
        Dim xdel, ydel As Double

        Dim dxdr, dydr As Double
        Dim dx1, dy1 As Double
        Dim dx2, dy2 As Double
        Dim xtry, ytry As Double
        Dim dxermxr, dyermyr As Double
        Dim delxg, delyg As Double
        Dim delx, dely As Double

        Dim xdxm, ydym As Double
        Dim xdx, ydy As Double

        ErrFlag = 0
        ' ConfirmE must pass before any tracing; on error the call ends with xim and yim
        ' untouched.
        Call ConfirmE(ConfMode, ErrFlag)
        If ErrFlag <> 0 Then Exit Sub

        '**************** 参照球面　******************
        k = 0
        xdel = RayRefDelta
        ydel = RayRefDelta
        ' When Nstop is 1 or less the aim point is used directly and the ray is traced straight to
        ' Msurf.
        If Nstop <= 1 Then
            i = Msurf
            'NSTOP出ない場合
            Ray1st(xobj, yobj, xref, yref, kwav, i, xout, yout, zout, k)
        End If
        If Nstop > 1 Then
            'NSTOPの場合
            elen = Math.Abs(clen)
            delxg = xref * elen
            delyg = yref * elen
            delx = delx * elen
            dely = dely * elen

            ' Nstop is saved in i and set to 0 so Ray1st starts on the entrance pupil plane. i
            ' also serves as ksurf, so the trace ends at the stop surface. dx1 and dy1 are the
            ' miss from the requested stop coordinates.
            i = Nstop
            Nstop = 0
            Ray1st(xobj, yobj, delxg, delyg, kwav, i, xout, yout, zout, k)

            Nstop = i

            dxdr = xout
            dydr = yout

            dx1 = xout - xref
            dy1 = yout - yref

            ' Each step is turned to point against the initial miss on its axis.
            If dx1 > 0 Then delx = -1 * delx
            If dy1 > 0 Then dely = -1 * dely

            '****** Iteration Loop ******

            Iteration = -1
            ' Per-axis step search: each trial adds the step to the current base aim point. If the
            ' miss changes sign (product below 0), the trial overshot, so the step shrinks tenfold
            ' and the base stays. Otherwise the base moves to the trial and its miss becomes the
            ' new reference. Example: dx1 of 0.3 makes the step negative. A trial miss of -0.05
            ' then cuts the step to a tenth, while a trial miss of 0.1 moves the base and sets dx1
            ' to 0.1. The search stops when both misses are within RayRefEps and gives up after
            ' RayRefMaxkai trials.
            Do
                Iteration = Iteration + 1
                If Iteration > RayRefMaxkai Then
                    '****** Iteration Error Stop **********
                    MsgBox("Ray Iteration Failure in RayOne")
                    Exit Sub
                End If

                xdxm = Math.Abs(dx1)
                ydym = Math.Abs(dy1)

                ' Convergence ****
                If xdxm <= RayRefEps And ydym <= RayRefEps Then
                    Exit Do
                End If
                '******************************* 
                If xdxm > RayRefEps Then xdx = delxg + delx
                If ydym > RayRefEps Then ydy = delyg + dely

                i = Nstop
                Nstop = 0
                Ray1st(xobj, yobj, xdx, ydy, kwav, i, xout, yout, zout, k)

                Nstop = i

                xtry = xout
                ytry = yout

                dx2 = xout - xref
                dy2 = yout - yref

                '******* Errfagのチェックルーチン ******
                dxermxr = dx1 * dx2
                dyermyr = dy1 * dy2

                If dxermxr < 0 And dyermyr < 0 Then
                    delx = delx / 10
                    dely = dely / 10
                ElseIf dxermxr < 0 And dyermyr >= 0 Then
                    delx = delx / 10
                    delyg = ydy
                    dy1 = dy2
                ElseIf dxermxr >= 0 And dyermyr < 0 Then
                    '**************************************************
                    dely = dely / 10
                    delxg = xdx
                    dx1 = dx2
                Else
                    '*****************Edition*************************
                    delxg = xdx
                    delyg = ydy
                    dx1 = dx2
                    dy1 = dy2
                End If
            Loop

            ' The converged aim point is traced from the entrance pupil all the way to Msurf to
            ' get the image coordinates.
            i = Msurf
            Nstop = 0

            Ray1st(xobj, yobj, xdx, ydy, kwav, i, xout, yout, zout, k)

            Nstop = i

            '********************* 出力 *****************

        End If
        '**********************************************************
        xim = xout
        yim = yout

    End Sub
    '**************************************************************************************************
    '       Procedure Name  :       RayStart
    '       Function       :       始光線の状態変数のセット
    '       Argument       :        
    '       Returns                :       
    '       Date Built             :       1999/12/20
    '**************************************************************************************************
    Public Sub RayStart(ByRef X0, ByRef Y0, ByRef xs, ByRef ys, ByRef zs, ByRef xscos, ByRef yscos, ByRef zscos, ByRef cs, ByRef ts, ByRef ErrFlag)
        Dim xsearxpos As Double     '物体面上の物体高

        Dim criterp As Double
        Dim pai As Double
        Dim delu As Double

        Dim ApparentObjPos As Double
        ErrFlag = 0
        '-- Check the Oblique Off Axis Object Size
        If Not cs = 0 Then
            ApparentObjPos = Abs(1.0# / cs)
            xsearxpos = Sqrt((xs ^ 2) + (ys ^ 2))
            If xsearxpos >= ApparentObjPos Then
                MsgBox("入射点が物体面の曲率半径を超えています", , AppName)
                ErrFlag = 1
                Exit Sub
            End If
        End If

        pai = 3.141593
        delu = 0.0#

        '***********************************************************
        '*** Ray Analysis for the Real Image Point (xa,ya) ***

        If YugenFlag = 0 Then
            ' zs is the sag of the spherical start surface at radial height r. Example: cs 0.1 and
            ' r 6 give criterp sqrt(1-0.36)=0.8 and zs (1-0.8)/0.1=2.
            criterp = Sqrt(1.0# - ((cs ^ 2) * (xs ^ 2 + ys ^ 2)))

            ' --- zs  ---
            If cs = 0 Then zs = 0
            If cs > 0 Then zs = (1 - criterp) / cs
            If cs < 0 Then zs = (1 + criterp) / cs

            ' For an object at infinity, X0 and Y0 act as field-angle tangents. Since cos(pi/2 -
            ' atan t) equals t/sqrt(1+t^2), an X0 of 1 gives about 0.7071.
            xscos = Cos(pai / 2 - Atan(X0))
            ' pai is rounded, so cos(pai/2) is about -1.7e-7 rather than 0; this override keeps an
            ' on-axis ray exactly axial.
            If X0 = 0.0# Then xscos = 0.0#
            yscos = Cos(pai / 2 - Atan(Y0))
            If Y0 = 0.0# Then yscos = 0.0#

            zscos = 1.0# - ((xscos ^ 2) + (yscos ^ 2))

        Else    '   有限の場合

            '---------------------
            criterp = Sqrt(1.0# - ((cs ^ 2) * (xs ^ 2 + ys ^ 2)))

            ' --- zs  ---
            If cs = 0 Then zs = 0
            If cs > 0 Then zs = (1 - criterp) / cs
            If cs < 0 Then zs = (1 + criterp) / cs

            ' For a finite object the direction is the unit vector from the object point to the
            ' start point, with Th(0) - ts + zs as its z component. DIST is module-level, so its
            ' value stays set after the call. Example: xs 3, X0 0, ys and Y0 0, Th(0) 4, ts and zs
            ' 0 give DIST 5, xscos 0.6 and zscos 0.8.
            DIST = Sqrt(((xs - X0) ^ 2) + ((ys - Y0) ^ 2) + _
                ((Th(0) - ts + zs - delu) ^ 2))

            xscos = (xs - X0) / DIST
            yscos = (ys - Y0) / DIST
            zscos = (Th(0) - ts + zs - delu) / DIST

        End If

    End Sub
End Module
