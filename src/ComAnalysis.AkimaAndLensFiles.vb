Partial Module ComAnalysis

    '
#Region "    Common variable for Analysis setting Initial value    "
    '   LineObj calcuration scale distance to 1=0.1mm when lens unit mm
    '
#End Region

#Region "Coefficients of Asheric polynomial Plot Akima Line"
    ''' <summary>
    ''' Draws the absolute value of an Akima spline through points StepSV to StepEV of
    ''' Xpltemp/Ypltemp as a polyline on PLobject's surface. It samples 101 evenly spaced x values,
    ''' or one per input point when there are more, and maps each through the shared as_* offset and
    ''' scale. The pen color comes from iwave, or from iMTFfield when RayInterFace is 7.
    ''' </summary>
    Public Sub AkimaPlot(ByRef iwave As Short, ByRef PLobject As Object, ByRef StepSV As Object, ByRef StepEV As Object)
        'アキマスプライン関数曲線の表示
        Dim PLgra1 As System.Drawing.Graphics
        Dim PLsf1 As System.Drawing.Font
        Dim PLbr1 As System.Drawing.SolidBrush
        Dim PLpencw2 As System.Drawing.Pen
        Dim PLba1 As System.Drawing.Bitmap
        Dim PL_X() As Double, PL_Y() As Double
        Dim PLInp1X_0 As Double, PLInp1Y_0 As Double, PLInp1X_1 As Double, PLInp1Y_1 As Double
        Dim PLfd1X As Single, PLfd1Y As Single, PLtd1X As Single, PLtd1Y As Single
        Dim PLbk As Double, PLcsize1 As SizeF, PLlgth As Short, PLtaux As Short
        Dim PLinps As Short, PLinpe As Short, PLinpr As Short
        Dim PL_Sc2() As Double
        Dim PL_AX() As Double, PL_AY() As Double, PL_ANbr As Short, PLaxic As Double, PLax_YY As Double, PLax_XX As Double
        Dim PLr0 As Double, PLr1 As Double, PLr2 As Double
        Dim i As Short

        PLgra1 = PLobject.CreateGraphics                        '.Graphicsオブジェクト指定
        PLsf1 = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular) '文字の書式
        PLbr1 = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        PLcsize1.Height = 0                                 'サイズクリア
        PLcsize1.Width = 0
        '
        PLinps = StepSV
        PLinpe = StepEV
        ' Inclusive point count, so StepSV=3 and StepEV=10 give 8 points; StepEV must not be below
        ' StepSV or PL_X(PLinpr - 1) below has no element.
        PLinpr = PLinpe - PLinps + 1
        ' Coefficient buffer length for BuildAkimaSpline: with 8 points it is 3 + 8 + 28 - 1 = 38,
        ' so PL_Sc2 gets indices 0 to 38.
        PLlgth = 3 + PLinpr + (PLinpr - 1) * 4 - 1          'need x0 up to xend
        ReDim PL_X(0 To PLinpr - 1)
        ReDim PL_Y(0 To PLinpr - 1)
        ' Copies the selected slice into zero-based arrays, because BuildAkimaSpline takes arrays
        ' of exactly PLinpr points starting at index 0.
        For i = 1 To PLinpr
            'アキマが通るデータ座標  セットアップ
            PL_X(i - 1) = Xpltemp(PLinps + i - 1)
            PL_Y(i - 1) = Ypltemp(PLinps + i - 1)
        Next
        ReDim PL_Sc2(0 To PLlgth)
        ' Fills PL_Sc2, which SplineDifferentiation reads below; it must run before any sample is
        ' evaluated.
        BuildAkimaSpline(PL_X, PL_Y, PLinpr, PL_Sc2)        'スプライン関数用のデータ準備
        '------------------------------------------------------------------------------------
        PLtaux = 101 'プロットの分割数
        ' Sampling is never coarser than the input, so 150 input points give 150 samples instead
        ' of 101.
        If PLtaux < PLinpr Then PLtaux = PLinpr
        ' Sized 0 to PLtaux, but only indices 0 to PLtaux - 1 are filled and drawn.
        ReDim PL_AX(0 To PLtaux)
        ReDim PL_AY(0 To PLtaux)
        ' Step that puts sample 0 on the first x and sample PLtaux - 1 on the last x; x from 0 to
        ' 10 with 101 samples gives a step of 0.1.
        PLaxic = (PL_X(PLinpr - 1) - PL_X(0)) / (PLtaux - 1)
        For i = 0 To PLtaux - 1
            '曲線を描く分割した補間点
            PL_AX(i) = PL_X(0) + PLaxic * i
        Next
        '
        For i = 0 To PLtaux - 1
            ' Evaluates the spline at the sample x, with the value returned in PLax_YY; PLr0 and
            ' PLr1 receive the other outputs and are not used here. Taking Math.Abs folds negative
            ' parts of the curve above the axis.
            SplineDifferentiation(PL_Sc2, PL_AX(i), PLax_YY, PLr0, PLr1) '曲線を描く座標データ  絶対値を求める
            PL_AY(i) = Math.Abs(PLax_YY)
        Next
        '
        PLInp1X_0 = (PL_AX(0) - as_xdmin) * as_xsca + as_xzero 'ベースとなる補間点データの描画座標
        ' Data to pixel mapping: subtract the data minimum, scale, and add the origin, with y
        ' negated because screen y grows downward; y=10, as_ydmin=0, as_ysca=2 and as_yzero=300
        ' give 280.
        PLInp1Y_0 = -(PL_AY(0) - as_ydmin) * as_ysca + as_yzero
        ' Each pass draws the segment from the previous sample to the current one, so PLtaux
        ' samples give PLtaux - 1 segments.
        For i = 1 To PLtaux - 1
            PLInp1X_1 = (PL_AX(i) - as_xdmin) * as_xsca + as_xzero
            PLInp1Y_1 = -(PL_AY(i) - as_ydmin) * as_ysca + as_yzero
            '
            PLfd1X = PLInp1X_0                  'ベースとなる補間点データの描画座標
            PLfd1Y = PLInp1Y_0
            PLtd1X = PLInp1X_1                  '１つ後の座標データ
            PLtd1Y = PLInp1Y_1

            ' RayInterFace 7 switches to the iMTFfield palette; in either palette, a selector
            ' outside 1 to 5 matches no Case and nothing is drawn.
            If Not RayInterFace = 7 Then
                Select Case iwave
                    Case 1
                        PLpencw2 = System.Drawing.Pens.DarkGreen   'デフォルト描画色
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 2
                        PLpencw2 = System.Drawing.Pens.Blue        'デフォルト描画色
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 3
                        PLpencw2 = System.Drawing.Pens.Red         'デフォルト描画色
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 4
                        PLpencw2 = System.Drawing.Pens.Cyan        'デフォルト描画色
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 5
                        PLpencw2 = System.Drawing.Pens.Magenta     'デフォルト描画色
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                End Select
            Else
                Select Case iMTFfield
                    Case 1
                        PLpencw2 = System.Drawing.Pens.DarkBlue
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 2
                        PLpencw2 = System.Drawing.Pens.DarkMagenta
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 3
                        PLpencw2 = System.Drawing.Pens.DarkGreen
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 4
                        PLpencw2 = System.Drawing.Pens.DarkOrange
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                    Case 5
                        PLpencw2 = System.Drawing.Pens.DarkCyan
                        PLgra1.DrawLine(PLpencw2, PLfd1X, PLfd1Y, PLtd1X, PLtd1Y) '縦線 指定のペンで描画
                End Select
            End If
            ' The current end point becomes the start of the next segment, so only one new point
            ' is mapped per pass.
            PLInp1X_0 = PLInp1X_1
            PLInp1Y_0 = PLInp1Y_1
        Next
    End Sub

    ''' <summary>
    ''' Same drawing as AkimaPlot but with axes swapped: the spline is fitted with Ypltemp as the
    ''' abscissa and Xpltemp as the ordinate, so x is interpolated as a function of y. It uses 51
    ''' samples, keeps the sign of the result, and applies no as_xdmin/as_ydmin offset. The color
    ''' depends only on iwave.
    ''' </summary>
    Public Sub AkimaPlot2(ByRef iwave As Short, ByRef PLobject As Object, ByRef StepSV As Object, ByRef StepEV As Object)
        'yx入替えアキマスプライン関数曲線の表示
        Dim PLgra1 As System.Drawing.Graphics
        Dim PLsf1 As System.Drawing.Font
        Dim PLbr1 As System.Drawing.SolidBrush
        Dim PLpencw2 As System.Drawing.Pen
        Dim PLba1 As System.Drawing.Bitmap
        Dim PL_X() As Double, PL_Y() As Double
        Dim PLInp1X_0 As Double, PLInp1Y_0 As Double, PLInp1X_1 As Double, PLInp1Y_1 As Double, PLfd1X As Double, PLfd1Y As Double
        Dim PLInp1XS As Double, PLInp1YS As Double
        Dim PLfd1Xs0 As Single, PLfd1Ys0 As Single, PLfd1Xs1 As Single, PLfd1Ys1 As Single
        Dim PLbk As Double, PLcsize1 As SizeF, PLlgth As Short, PLtaux As Short
        Dim PLinps As Short, PLinpe As Short, PLinpr As Short
        Dim PL_Sc2() As Double
        Dim PL_AX() As Double, PL_AY() As Double, PL_ANbr As Short, PLaxic As Double, PLax_YY As Double
        Dim PLr0 As Double, PLr1 As Double, PLr2 As Double
        Dim i As Short


        PLgra1 = PLobject.CreateGraphics                        '.Graphicsオブジェクト指定
        PLsf1 = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular) '文字の書式
        PLbr1 = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        PLcsize1.Height = 0                                 'サイズクリア
        PLcsize1.Width = 0
        '
        PLinps = StepSV
        PLinpe = StepEV
        PLinpr = PLinpe - PLinps + 1
        PLlgth = 3 + PLinpr + (PLinpr - 1) * 4 - 1          'need x0 up to xend
        ReDim PL_X(0 To PLinpr - 1)
        ReDim PL_Y(0 To PLinpr - 1)
        For i = 1 To PLinpr
            'アキマが通るデータ座標  セットアップ
            PL_X(i - 1) = Ypltemp(PLinps + i - 1)           'x y入替え
            PL_Y(i - 1) = Xpltemp(PLinps + i - 1)           'x y入替え
        Next
        ReDim PL_Sc2(0 To PLlgth)
        BuildAkimaSpline(PL_X, PL_Y, PLinpr, PL_Sc2)        'スプライン関数用のデータ準備
        '------------------------------------------------------------------------------------
        PLtaux = 51 'プロットの分割数
        If PLtaux < PLinpr Then PLtaux = PLinpr
        ReDim PL_AX(0 To PLtaux)
        ReDim PL_AY(0 To PLtaux)
        ' The step runs along the y range of the input (the first and last Ypltemp of the slice),
        ' since PL_X holds y here.
        PLaxic = (PL_X(PLinpr - 1) - PL_X(0)) / (PLtaux - 1)
        For i = 0 To PLtaux - 1
            '曲線を描く分割した補間点
            PL_AX(i) = PL_X(0) + PLaxic * i
        Next
        '
        For i = 0 To PLtaux - 1
            ' The returned value is the interpolated x for this y; unlike AkimaPlot it is stored
            ' with its sign.
            SplineDifferentiation(PL_Sc2, PL_AX(i), PLax_YY, PLr0, PLr1) '曲線を描く座標データ Ux値?
            PL_AY(i) = PLax_YY
        Next
        ' Swaps each pair back, so PL_AX holds screen-horizontal data and PL_AY holds vertical
        ' data before mapping.
        For i = 0 To PLtaux - 1
            PLr0 = PL_AX(i)
            PL_AX(i) = PL_AY(i)
            PL_AY(i) = PLr0
        Next
        'PL_AX(1の項目)dx PL_AY(2の項目)dy aXaY＝上下換算の座用
        PLInp1XS = PL_AX(0) * as_xsca + as_xzero
        ' Start point mapping without subtracting a data minimum, so data value 0 lands on
        ' as_xzero/as_yzero; y is negated for screen coordinates.
        PLInp1YS = -PL_AY(0) * as_ysca + as_yzero
        For i = 1 To PLtaux - 1
            PLfd1X = PL_AX(i) * as_xsca + as_xzero
            PLfd1Y = -PL_AY(i) * as_ysca + as_yzero
            '
            PLfd1Xs0 = PLInp1XS                  'ベースとなる補間点データの描画座標
            PLfd1Ys0 = PLInp1YS
            PLfd1Xs1 = PLfd1X                  '１つ後の座標データ
            PLfd1Ys1 = PLfd1Y
            ' Separate If tests rather than Select; an iwave outside 1 to 5 draws no segments.
            If iwave = 1 Then
                PLpencw2 = System.Drawing.Pens.DarkGreen   'デフォルト描画色
                PLgra1.DrawLine(PLpencw2, PLfd1Xs0, PLfd1Ys0, PLfd1Xs1, PLfd1Ys1) '縦線 指定のペンで描画
            End If
            If iwave = 2 Then
                PLpencw2 = System.Drawing.Pens.Blue        'デフォルト描画色
                PLgra1.DrawLine(PLpencw2, PLfd1Xs0, PLfd1Ys0, PLfd1Xs1, PLfd1Ys1) '縦線 指定のペンで描画
            End If
            If iwave = 3 Then
                PLpencw2 = System.Drawing.Pens.Red         'デフォルト描画色
                PLgra1.DrawLine(PLpencw2, PLfd1Xs0, PLfd1Ys0, PLfd1Xs1, PLfd1Ys1) '縦線 指定のペンで描画
            End If
            If iwave = 4 Then
                PLpencw2 = System.Drawing.Pens.Cyan        'デフォルト描画色
                PLgra1.DrawLine(PLpencw2, PLfd1Xs0, PLfd1Ys0, PLfd1Xs1, PLfd1Ys1) '縦線 指定のペンで描画
            End If
            If iwave = 5 Then
                PLpencw2 = System.Drawing.Pens.Magenta     'デフォルト描画色
                PLgra1.DrawLine(PLpencw2, PLfd1Xs0, PLfd1Ys0, PLfd1Xs1, PLfd1Ys1) '縦線 指定のペンで描画
            End If
            ' Carries the current mapped point forward as the next segment's start.
            PLInp1XS = PLfd1X
            PLInp1YS = PLfd1Y
        Next

    End Sub
#End Region

#Region "Analysis &  Aperture (Calculate Legal)"
    ''' <summary>
    ''' SysApertureSpec selects which aperture quantity is the input and derives the others from it.
    ''' Spec 1 starts from SAY1, spec 2 from ObjNA, spec 3 from ImgNA and spec 4 from FNBY; each
    ''' path refreshes SAY0, and the non-input NA, FNBY and SAY1 values where they apply. It reads
    ''' SysObj, EntPupil, SysMag, SysBack and SysFnp.
    ''' </summary>
    Public Sub ApertSetIni()
        Dim CaTemp1 As Object
        Dim CaText2 As Object
        Dim CaText3 As Object
        Dim CaTemp0 As Double
        Dim PLr0 As Double

        ' Spec 0 is treated as spec 1 and stored back; a value other than 0 to 4 changes nothing.
        If SysApertureSpec = 0 Then SysApertureSpec = 1
        If SysApertureSpec = 1 Then       'Aperture Type 1=OBJ.NA
            'aperture radius
            CaTemp0 = SysObj + EntPupil
            ' SAY0 scales SAY1 by the distance ratio (SysObj + EntPupil) / SysObj; SAY1=5,
            ' SysObj=100 and EntPupil=20 give 6. A zero SysObj takes the large fixed value instead
            ' of dividing.
            If Not (SysObj = 0) Then
                SAY0 = Math.Abs(SAY1 * CaTemp0 / SysObj)   'OBJ.NA->ApertureRadius
                If SAY0 < 0 Then SAY0 = -SAY0
            Else
                SAY0 = 1.0E+15
            End If
            If Not SysObj = 0 Then
                ' ObjNA = |sin(atan(SAY1 / SysObj))|; SAY1=5 and SysObj=100 give about 0.0499.
                CaTemp1 = Math.Abs(Math.Sin(Math.Atan(SAY1 / SysObj)))
                ObjNA = CaTemp1
            Else
                ObjNA = 1.0#
            End If
            'ImgNA
            If Not SysMag = 0 Then
                ' ImgNA is ObjNA divided by |SysMag|. With zero magnification it falls back to
                ' SAY1 over SysBack - SysFnp, and to 0 when those two are equal.
                CaTemp1 = Math.Abs(ObjNA / SysMag)
            Else
                If Not SysBack = SysFnp Then
                    CaTemp1 = Math.Abs(SAY1 / (SysBack - SysFnp)) 'これでImgNA?
                Else
                    CaTemp1 = 0.0#
                End If
            End If
            ImgNA = CaTemp1
            'calc. FNby
            If Not ImgNA = 0 Then
                ' FNBY = 1 / (2 * ImgNA), so ImgNA 0.1 gives 5; a zero ImgNA gives the large fixed
                ' value.
                CaText2 = 1.0# / (2.0 * ImgNA)
                FNBY = CaText2
            Else
                FNBY = 1.0E+15
            End If
        ElseIf SysApertureSpec = 2 Then
            ' Inverse of spec 1's ObjNA formula: SAY1 = |SysObj * tan(asin(ObjNA))|, with ArcSin
            ' clamping ObjNA at 1.
            CaText2 = Math.Abs(SysObj * Math.Tan(ArcSin(ObjNA)))
            SAY1 = CaText2
            PLr0 = SysObj + EntPupil
            SAY0 = SAY1 * PLr0 / SysObj         'OBJ.NA->ApertureRadius
            If SAY0 < 0 Then SAY0 = -SAY0
            'calc mag.
            If Not SysMag = 0 Then
                CaText2 = Math.Abs(ObjNA / SysMag)
            Else
                CaText2 = Math.Abs(SAY1 / (SysBack - SysFnp)) 'これでImgNA?
            End If
            ImgNA = CaText2                            ' image space NA
            'calc. FNby
            CaText2 = 1.0 / (2.0 * ImgNA)
            If CaText2 < 0 Then CaText2 = Math.Abs(CaText2)
            FNBY = CaText2
        ElseIf SysApertureSpec = 3 Then    '2001.09.19 番号変更
            'calc. ObjNA
            CaText2 = Math.Abs(SysMag * ImgNA)
            ' Inverse of spec 1's ImgNA step: ObjNA = |SysMag * ImgNA|, so SysMag 0.5 and ImgNA
            ' 0.2 give 0.1. SAY1 and SAY0 then follow as in spec 2.
            ObjNA = CaText2
            CaText2 = Math.Abs(SysObj * Math.Tan(ArcSin(ObjNA)))
            SAY1 = CaText2
            PLr0 = SysObj + EntPupil
            SAY0 = SAY1 * PLr0 / SysObj         'OBJ.NA->ApertureRadius
            If SAY0 < 0 Then SAY0 = -SAY0
            'calc. FNby
            CaText2 = Math.Abs(1.0 / (2.0 * ImgNA))
            FNBY = CaText2
        ElseIf SysApertureSpec = 4 Then  ' added 2001.09.19
            'calc. ImgNA
            CaText2 = 1.0 / (2.0 * FNBY)
            ' ImgNA = 1 / (2 * FNBY), so FNBY 5 gives 0.1; the rest repeats the spec 3 chain.
            ImgNA = CaText2
            'calc. ObjNA
            CaText2 = Math.Abs(SysMag * ImgNA)
            ObjNA = CaText2
            CaText2 = Math.Abs(SysObj * Math.Tan(ArcSin(ObjNA)))
            SAY1 = CaText2
            PLr0 = SysObj + EntPupil
            SAY0 = SAY1 * PLr0 / SysObj         'OBJ.NA->ApertureRadius
            If SAY0 < 0 Then SAY0 = -SAY0
        End If
    End Sub

    '================   Analysis & Field (Calculate Legal)  =======================================================
    Public Sub FieldSetIni()
        ' SysFieldSpec selects the field input. Spec 1 derives SCY0 and ImgHT from FANG, spec 2
        ' derives FANG and ImgHT from SCY0, and spec 3 derives SCY0 and FANG from ImgHT. ImgHT =
        ' SCY0 * SysMag links SCY0 and ImgHT in every case.
        Dim ca_text As Double
        Dim PLr0 As Double
        Dim PLr1 As Double
        PLr0 = PAIU
        On Error GoTo PathErr
        ' Spec 0 picks spec 1 when SysObj is at least 1.0E+08 and spec 2 otherwise, and stores the
        ' choice.
        If SysFieldSpec = 0 Then
            If SysObj >= 1.0E+08 Then
                SysFieldSpec = 1
            Else
                SysFieldSpec = 2
            End If
        End If
        If SysFieldSpec = 1 Then
            'IMAGEが表示している
            ca_text = -(SysObj + EntPupil) * Math.Tan(FANG * PLr0 / 180.0#)
            ' SCY0 = -(SysObj + EntPupil) * tan(FANG * PAIU / 180); a distance of 100 with a
            ' tangent of 0.1 gives -10.
            SCY0 = ca_text
            ca_text = SCY0 * SysMag
            ImgHT = ca_text
        ElseIf SysFieldSpec = 2 Then
            'ANGLEが表示している
            PLr1 = SysObj + EntPupil
            ' A zero distance is replaced by a tiny value so the division in the Atan argument
            ' never divides by zero.
            If PLr1 = 0 Then
                PLr1 = 1.0E-08
            End If
            ' Inverse of the spec 1 formula, so converting FANG to SCY0 and back returns the same
            ' FANG.
            ca_text = -Math.Atan(SCY0 / PLr1) * 180.0 / PLr0
            FANG = ca_text
            ca_text = SCY0 * SysMag
            ImgHT = ca_text
        ElseIf SysFieldSpec = 3 Then
            'OBJECTが表示している
            ca_text = ImgHT / SysMag
            ' Inverse of ImgHT = SCY0 * SysMag; SysMag 0.5 and ImgHT 4 give SCY0 = 8.
            SCY0 = ca_text
            PLr1 = SysObj + EntPupil
            If PLr1 = 0 Then
                PLr1 = 1.0E-08
            End If
            ca_text = -Math.Atan(SCY0 / PLr1) * 180.0 / PLr0
            FANG = ca_text
        End If
        ' The success and error paths both restore the default cursor and close file number 9.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        Exit Sub
PathErr:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        Dim msgt As String
        ' Error 76 shows a path-not-found message; any other error shows a generic message naming
        ' this routine. Fields assigned before the error keep their new values.
        If Err.Number = 76 Then  'パスが見つかりません---バルコニーファイル
            msgt = "パスが見つかりません。" + vbCrLf + msgt
            MsgBox(msgt, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--FieldSetIni", MsgBoxStyle.OkOnly, AppName)
        End If
        Exit Sub
    End Sub
#End Region

#Region "Calculate Arc Triangle Solve"
    ''' <summary>
    ''' Returns 0 for Tv at or above 1 and PAIU for Tv at or below -1, which keeps Sqrt away from
    ''' zero or negative arguments. Between those limits it uses atan(-x / sqrt(1 - x^2)) + 2 *
    ''' atan(1), so Tv=0 gives pi/2.
    ''' </summary>
    Public Function ArcCos(ByRef Tv) As Object
        Dim PIr1 As Double
        PIr1 = PAIU

        If Tv >= 1.0 Then
            Return 0.0
        ElseIf Tv <= -1.0 Then
            Return PIr1
        Else
            Return Math.Atan(-Tv / Math.Sqrt(-Tv * Tv + 1.0)) + 2.0 * Math.Atan(1.0)
        End If
    End Function

    ''' <summary>
    ''' Clamps Tv at or beyond plus or minus 1 to plus or minus PAIU * 0.5. Otherwise it uses atan(x
    ''' / sqrt(1 - x^2)), so Tv=0.5 gives atan(0.577), about 0.5236.
    ''' </summary>
    Public Function ArcSin(ByRef Tv) As Object
        Dim PLr1 As Double
        PLr1 = PAIU

        If Tv >= 1.0 Then
            Return PLr1 * 0.5
        ElseIf Tv <= -1.0 Then
            Return -PLr1 * 0.5
        Else
            Return Math.Atan(Tv / Math.Sqrt(-Tv * Tv + 1.0))
        End If
    End Function
#End Region

#Region "Lens File Open and Save "
    ''' <summary>
    ''' Shows an open dialog whose filter and title follow Language, and hands the chosen path to
    ''' OpenLensInput. On success the path joins the recent-file list; otherwise no current lens
    ''' file name is kept.
    ''' </summary>
    Public Sub OpenLensFileDialog()
        '新しい名前を付けてレンズファイルを開く。
        Dim dlog As New OpenFileDialog
        dlog.FileName = "*.miviro"
        dlog.InitialDirectory = ""
        If Language = "ENG" Then
            dlog.Filter = "MIVIRO file(*.miviro)|*.miviro|All file(*.*)|*.*"
        Else
            dlog.Filter = "ELSファイル(*.miviro)|*.miviro|すべてのファイル(*.*)|*.*"
        End If
        dlog.FilterIndex = 1
        If Language = "ENG" Then
            dlog.Title = "Open lens file"
        Else
            dlog.Title = "レンズデータファイルを開く"
        End If
        dlog.RestoreDirectory = True
        dlog.CheckFileExists = True
        dlog.CheckPathExists = True
        ' Cleared before the dialog, so Cancel or a failed read leaves LensDataFile empty.
        LensDataFile = ""
        Dim pathnameOpen As String
        Dim InputErr As Short
        If dlog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            '“OK”をクリックされたとき
            pathnameOpen = dlog.FileName
            OpenLensInput(dlog.FileName, InputErr)
            ' OpenLensInput sets LensDataFile to the path only on success, so the recent list
            ' receives the newly opened path.
            If InputErr = 0 Then
                'レンズファイル読み込みオプション実行後のルーチン■
                MIVIRO.m_MruList.Add(LensDataFile)    'members list recent file
            Else
                LensDataFile = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the path as file number 5, reads it through InZdt, and closes it. It then points the
    ''' grid at its first data cell, sets the title and current file globals, and restores ray and
    ''' plot settings to their defaults. Any runtime error, or a nonzero InputRet, jumps to
    ''' InputLensErr. That handler sets InputErr to 1 and hides the editing controls.
    ''' </summary>
    Private Sub OpenLensInput(ByRef OfdFileName As String, ByRef InputErr As Short)
        Dim ipname As String
        Dim pathname As String
        Dim InputRet As Short
        Dim OpLens As System.IO.FileInfo
        Dim pcname As String
        Dim LdPriming As String
        Dim pcDrive, pcPath As String
        Dim iFNameL As Short
        Dim koicnt As Short
        Dim respo1 As Short
        Dim respo1s As String

        Dim pctext1 As String
        Dim pctext4v As Short
        Dim ipname0 As String
        Dim pltemp As String
        Dim ca_text As Object
        Dim str1 As System.IO.ErrorEventArgs
        Dim str2 As String

        InputErr = 0
        ipname = OfdFileName : pathname = ipname
        ' Set before FileOpen, so a missing file or a failed read lands in InputLensErr.
        On Error GoTo InputLensErr
        FileOpen(5, pathname, OpenMode.Input)
        '
        'ファイル名情報の取得を行う
        OpLens = New System.IO.FileInfo(pathname) '最後が＼のときのエラー messageall
        pcname = OpLens.Name                   'OPname　＝　x.xxx DriveとPATH情報を含まない
        Dim pcFullName As String : Dim pcPath2 As String : Dim ExtName As String  '
        pcFullName = OpLens.FullName
        ExtName = OpLens.Extension
        pcPath2 = OpLens.DirectoryName
        ' Last three characters of the path, uppercased: lens.alf gives ALF and a .miviro path
        ' gives IRO, which takes the Else branch. All four branches make the same InZdt call.
        Extension = UCase(Mid(pathname, Len(pathname) - 2, 3))
        If Extension = "ALF" Then
            InZdt(1, InputRet) : If InputRet <> 0 Then GoTo InputLensErr
        ElseIf Extension = "TXT" Then
            InZdt(1, InputRet) : If InputRet <> 0 Then GoTo InputLensErr
        ElseIf Extension = "MOS" Then
            InZdt(1, InputRet) : If InputRet <> 0 Then GoTo InputLensErr
        Else
            InZdt(1, InputRet) : If InputRet <> 0 Then GoTo InputLensErr
        End If
        FileClose(5)
        'Path DIRECTORY
        MIVIRO.Lens.Focus()
        ' LDcol/LDrow mirror the grid's current cell; the cancel path of SaveLensFileDialog
        ' restores the cell from them.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, 1)
        LDcol = 2 : LDrow = 1 'Cell Pointer initial setup
        CurDataDir = pcPath2 : CurDataFile = pcname
        ' The title shows the full opened path between brackets.
        MIVIRO.Text = AppName + " " + ProgType + " " + "[" + pathname + "]"
        'Lens Data File Name(Global)
        LensDataFile = pathname
        Call DispPxtMain()            'Display px/py/pz/tx/ty/tz
        RayObjYV = 0.0 : RayObjXV = 0.0 : RayObjZV = 0.0
        RayRefYV = 0.0 : RayRefXV = 0.0
        WaveNbrV = 1
        SPDwaveNbr = 0
        PVopdLim = PVopdLimDefault
        DefocusZ = 0.0
        '
        RayYloV = -1.0 : RayYupV = 1.0 : RayYNbrV = 11
        ' Default ray grid: 11 Y rays from -1 to 1 and 6 X rays from 0 to 1.
        RayXloV = 0.0 : RayXupV = 1.0 : RayXNbrV = 6
        RayObjYV = 0.0 : RayObjXV = 0.0 : RayObjZV = 0.0
        RayRefYV = 0.0 : RayRefXV = 0.0
        WaveNbrV = 1
        EntPupilScale = 1.0
        SPDwaveNbr = 0
        IntensityPatch = 0.0           'Intensity Patch mode
        '
        PLObjNbr = 11 'each interval 1.0 0.9 0.8 0.7 0.6 0.5 0.4 0.3 0.2 0.1 0.0
        ' One-based table of 11 values from 1.0 down to 0.0 in 0.1 steps; PLObjNbr must equal the
        ' number of entries filled.
        PLObjY(1) = 1.0
        PLObjY(2) = 0.9
        PLObjY(3) = 0.8
        PLObjY(4) = 0.7
        PLObjY(5) = 0.6
        PLObjY(6) = 0.5
        PLObjY(7) = 0.4
        PLObjY(8) = 0.3
        PLObjY(9) = 0.2
        PLObjY(10) = 0.1
        PLObjY(11) = 0.0
        PLAxRayNbr = 11 'each interval 1.0 0.9 0.8 0.7 0.6 0.5 0.4 0.3 0.2 0.1 0.0
        ' Same 11-value table for the axial entries, with its count in PLAxRayNbr.
        PLAxialY(1) = 1.0
        PLAxialY(2) = 0.9
        PLAxialY(3) = 0.8
        PLAxialY(4) = 0.7
        PLAxialY(5) = 0.6
        PLAxialY(6) = 0.5
        PLAxialY(7) = 0.4
        PLAxialY(8) = 0.3
        PLAxialY(9) = 0.2
        PLAxialY(10) = 0.1
        PLAxialY(11) = 0.0
        LenSca = 0.0
        TempText = ""
        ' Leaves before the handler, so a successful read never runs the failure cleanup.
        Exit Sub
InputLensErr: 'パスが見つかりません---lens file OPEN ERR 76
        ' InputErr 1 is what makes OpenLensFileDialog clear LensDataFile and skip the recent-file
        ' list.
        InputErr = 1                                                        'エラー回避  2001.09.13
        EditOpen = 0 : NewDataFlag = 0    'Note Mode No zoom clear
        '
        MIVIRO.Kakunin.Visible = False : MIVIRO.LensListButton.Visible = False : MIVIRO.EditorComment.Visible = False
        MIVIRO.EditLabel.Visible = False : MIVIRO.EditCloseLabel.Visible = False
        MIVIRO.EditClose.Visible = False : MIVIRO.EditIns.Visible = False
        MIVIRO.EditDel.Visible = False : MIVIRO.EditCopy.Visible = False : MIVIRO.EditCut.Visible = False
        MIVIRO.EditPaste.Visible = False : MIVIRO.LensDrawButton.Visible = False
        MIVIRO.TraButton.Visible = False
        MIVIRO.EFLlabel.Visible = False : MIVIRO.EflBox.Visible = False
        MIVIRO.APERTlabel.Visible = False : MIVIRO.ApertBox.Visible = False
        MIVIRO.FIELDlabel.Visible = False : MIVIRO.FieldBox.Visible = False
        MIVIRO.MagLabel.Visible = False : MIVIRO.MagBox.Visible = False
        MIVIRO.PrimeWavLenLabel.Visible = False : MIVIRO.PrimeWavLenBox.Visible = False
        MIVIRO.AspDataLabel.Visible = False : MIVIRO.AspDataName.Visible = False
        MIVIRO.Lens.Visible = False
        MIVIRO.Text = CopyRight
        If DemoFlag <> 0 Then                                           'Temporal       '2000.10.10
            MIVIRO.Text = AppName + " Lite " & VerNbr
        End If
        NEditLines = 0
    End Sub

    ''' <summary>
    ''' Prefills the save dialog with the current LensDataFile when one exists and asks before
    ''' overwriting. On OK it writes through SaveLensOutput; on Cancel it returns focus to the grid
    ''' cell held in LDcol/LDrow.
    ''' </summary>
    Public Sub SaveLensFileDialog()
        Dim dlog As New SaveFileDialog

        If LensDataFile <> "" Then
            dlog.FileName = LensDataFile
        Else
            dlog.FileName = "*.miviro" 'SampleLens.miviro
        End If
        dlog.InitialDirectory = ""

        If Language = "ENG" Then
            dlog.Filter = "MIVIRO file(*.miviro)|*.miviro|All file(*.*)|*.*"
        Else
            dlog.Filter = "MIVIRO file(*.miviro)|*.miviro|すべてのファイル(*.*)|*.*"
        End If
        dlog.FilterIndex = 1
        '[ファイル名を付けて保存]ボタン用の設定
        If Language = "ENG" Then
            dlog.Title = "Save Lens As ..."
        Else
            dlog.Title = "名前を付けてレンズデータを保存"
        End If
        dlog.RestoreDirectory = True
        dlog.OverwritePrompt = True     '既存のファイルの上書き警告を表示する
        dlog.CheckPathExists = True     '存在しないパスのときの警告を表示する
        'セーブダイアログボックス
        Dim SaveErr As Short
        Dim pathSaveName As String
        If dlog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            '"OK"をクリックされたとき
            pathSaveName = dlog.FileName
            ' SaveLensOutput stores the chosen path in LensDataFile, so the recent list receives
            ' the saved path.
            SaveLensOutput(dlog.FileName, SaveErr)   'レンズファイルセーブオプション
            If SaveErr = 0 Then
                MIVIRO.m_MruList.Add(LensDataFile)
            End If
        Else
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
            MIVIRO.Lens.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the path as file number 6 for output, which creates the file or empties an existing
    ''' one, and writes it through Out330. It then updates the window title and the current file
    ''' globals.
    ''' </summary>
    Private Sub SaveLensOutput(ByRef SfdFileName As String, ByRef OutputErr As Short)
        Dim dstext As String
        Dim Lens_Max As Short
        Dim OpLens As String
        Dim pathnameSave As String
        Dim Extension1 As String
        Dim OutputRet As Short
        Dim str1 As String
        Dim str2 As System.IO.ErrorEventArgs
        OutputErr = 0
        pathnameSave = SfdFileName
        Extension1 = UCase(pathnameSave)
        FileOpen(6, pathnameSave, OpenMode.Output)
        'extension seiri
        Extension = UCase(Microsoft.VisualBasic.Right(dstext, 3))
        ' Every branch calls Out330 and then closes file 6, so the written content does not depend
        ' on Extension.
        If Extension = "ALF" Then
            Out330()
            FileClose(6)
        ElseIf Extension = "MOS" Then
            Out330()
            FileClose(6)
        ElseIf Extension = "TXT" Then
            Out330()
            FileClose(6)
        Else                    'MIVIRO
            Out330()
            FileClose(6)
        End If
        '-------------------------------------------------------------------
        MIVIRO.Text = AppName + " " + ProgType + " " + "[" + pathnameSave + "]"
        ' Here CurDataFile receives the full path, whereas OpenLensInput stores only the file name
        ' in it.
        LensDataFile = pathnameSave : CurDataFile = pathnameSave
    End Sub
#End Region

End Module
