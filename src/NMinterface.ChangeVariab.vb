' Writes a trial variable vector from the optimizer into the shared lens arrays, saves each
' variable's previous value in VariabTemp, and copies changed values into the MIVIRO lens grid
' when Iupdate is nonzero. A first pass applies curvature, thickness, conic, aspheric and index
' variables. A second pass applies Abbe-number variables, so it uses any index set earlier in the
' same call. Each surface then has its pick-ups and solves re-evaluated in ascending order, and
' the call ends with ConfirmEoptim or ConfirmE.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft

Partial Module NMinterface

    '  get new iteration data from LENS Table
    Public Sub ChangeVariab(ByRef t As Object, ByRef Iupdate As Object)
        Dim X(OptimizeCom.MaxVariab) As Object
        Dim j, i, ilens As Object
        Dim Pvalue As Double
        Dim Irsrf, k As Short
        Dim Coef As Double
        Dim GLstr As String
        Dim VartempV1, VartempV2, VartempV3 As Double
        Dim Msg As Object

        ' When DLSflag is not 1, t holds scaled values, so each is multiplied back by XscaleNM(i);
        ' for example, t(i)=5 with a scale of 0.01 gives X(i)=0.05. X is sized MaxVariab, so
        ' Nvariab must not exceed it.
        If DLSflag = 1 Then
            'original data when DLS called (np=0)
            For i = 1 To Nvariab : X(i) = t(i) : Next i
        Else
            'original x(i) by Newton-Method 
            For i = 1 To Nvariab : X(i) = XscaleNM(i) * t(i) : Next i
        End If

        'reflect change of variables by Rest (NM iteration)
        For i = 1 To Nvariab
            ' Every branch stores the old value in VariabTemp(i) before overwriting it, so the
            ' previous design point stays available.
            ilens = jVariab(i)  'convert y_i --> yj
            If VariabType(i) = "CV" Then 'surface curvature
                VariabTemp(i) = cv(ilens)

                ' Near-zero curvatures are snapped to exactly zero, so Rd stays 0 instead of
                ' 1/tiny; for example, 2e-7 gives cv=0 and Rd=0, while cv=0.02 gives Rd=50.
                If System.Math.Abs(X(i)) < 0.000001 Then X(i) = 0
                Pvalue = X(i)
                cv(ilens) = Pvalue
                Rd(ilens) = 0
                If Pvalue <> 0 Then Rd(ilens) = 1 / Pvalue

                If Iupdate <> 0 Then
                    Pvalue = Rd(ilens)
                    ' Column 0 of the grid shows the radius, not the curvature, right-aligned in
                    ' 16 characters.
                    My.Forms.MIVIRO.Lens(0, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                End If


            ElseIf VariabType(i) = "TH" Then 'thickness or airspace
                VariabTemp(i) = Th(ilens)
                Th(ilens) = X(i)

                If Iupdate <> 0 Then
                    Pvalue = Th(ilens)
                    My.Forms.MIVIRO.Lens(2, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                End If

            ElseIf VariabType(i) = "CC" Then 'conic constant
                VariabTemp(i) = Conic(ilens)
                Conic(ilens) = X(i)

            ElseIf VariabType(i) = "AD" Then 'aspherical coef.
                VariabTemp(i) = ASPV(ilens, 1)
                ASPV(ilens, 1) = X(i)

            ElseIf VariabType(i) = "AE" Then 'aspherical coef.
                VariabTemp(i) = ASPV(ilens, 2)
                ASPV(ilens, 2) = X(i)

            ElseIf VariabType(i) = "AF" Then 'aspherical coef.
                VariabTemp(i) = ASPV(ilens, 3)
                ASPV(ilens, 3) = X(i)

            ElseIf VariabType(i) = "AG" Then 'aspherical coef.
                VariabTemp(i) = ASPV(ilens, 4)
                ASPV(ilens, 4) = X(i)

            ElseIf VariabType(i) = "N1" Then 'refractive index
                ' An index change replaces the glass name with a generic label built from the
                ' surface number; surface 3 becomes "GLASS_03".
                GLname(ilens) = "GLASS_" & CInt(ilens).ToString("00")
                VariabTemp(i) = Rn(ilens, 1)
                Rn(ilens, 1) = X(i)

                If Iupdate <> 0 Then
                    My.Forms.MIVIRO.Lens(4, ilens).Value = GLname(ilens)
                    Pvalue = Rn(ilens, 1)
                    My.Forms.MIVIRO.Lens(6, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                    Pvalue = Rn(ilens, 2)
                    My.Forms.MIVIRO.Lens(7, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                    Pvalue = Rn(ilens, 3)
                    My.Forms.MIVIRO.Lens(8, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                End If

                ' The Abbe value is rebuilt as (|n1|-1)/(|n2|-|n3|), and equal n2 and n3 yield 0
                ' instead of a division by zero; for example, 1.5, 1.51 and 1.49 give 0.5/0.02=25.
                Coef = 0
                If Rn(ilens, 2) <> Rn(ilens, 3) Then
                    Coef = (System.Math.Abs(Rn(ilens, 1)) - 1) / (System.Math.Abs(Rn(ilens, 2)) - System.Math.Abs(Rn(ilens, 3)))
                End If
                AbbeV(ilens) = Coef
            End If
        Next i

        ' This runs as a separate pass, so an NV variable sees the N1 value already written for
        ' the same surface in the first loop.
        For i = 1 To Nvariab
            ilens = jVariab(i)  'convert y_i --> yj
            If VariabType(i) = "NV" Then  'abbe number 
                GLname(ilens) = "GLASS_" & CInt(ilens).ToString("00")
                VariabTemp(i) = AbbeV(ilens)
                AbbeV(ilens) = X(i)
                'UPDATE REFRACTIVE TABLE
                Coef = (System.Math.Abs(Rn(ilens, 1)) - 1) / AbbeV(ilens)
                Rn(ilens, 2) = System.Math.Abs(Rn(ilens, 1)) + Coef * CoefF
                Rn(ilens, 3) = System.Math.Abs(Rn(ilens, 1)) + Coef * CoefC
                VartempV1 = System.Math.Abs(Rn(ilens, 1))
                VartempV2 = System.Math.Abs(Rn(ilens, 2))
                VartempV3 = System.Math.Abs(Rn(ilens, 3))
                ' Indices for wavelengths 4 and 5 exist only when Nwave reaches them, and they are
                ' derived by ConradyIndex from the first three wavelengths and indices.
                If Nwave >= 4 Then Rn(ilens, 4) = ConradyIndex(WaveLen(1), WaveLen(2), WaveLen(3), VartempV1, VartempV2, VartempV3, WaveLen(4))
                If Nwave >= 5 Then Rn(ilens, 5) = ConradyIndex(WaveLen(1), WaveLen(2), WaveLen(3), VartempV1, VartempV2, VartempV3, WaveLen(5))
                ' The dispersion was computed from magnitudes, so a negative primary index has its
                ' sign reapplied to every other wavelength's index.
                If Rn(ilens, 1) < 0 Then
                    Rn(ilens, 2) = -Rn(ilens, 2)
                    Rn(ilens, 3) = -Rn(ilens, 3)
                    If Nwave >= 4 Then Rn(ilens, 4) = -Rn(ilens, 4)
                    If Nwave >= 5 Then Rn(ilens, 5) = -Rn(ilens, 5)
                End If

                'UPDATE REFRACTIVE TABLE in case iupdate <> 0

                If Iupdate <> 0 Then
                    My.Forms.MIVIRO.Lens(4, ilens).Value = GLname(ilens)
                    Pvalue = Rn(ilens, 1)
                    My.Forms.MIVIRO.Lens(6, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                    Pvalue = Rn(ilens, 2)
                    My.Forms.MIVIRO.Lens(7, ilens).Value = RSet(LenDot6format(Pvalue), 13)

                    Pvalue = Rn(ilens, 3)
                    My.Forms.MIVIRO.Lens(8, ilens).Value = RSet(LenDot6format(Pvalue), 13)

                    If Nwave >= 4 Then
                        Pvalue = Rn(ilens, 4)
                        My.Forms.MIVIRO.Lens(9, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                    End If
                    If Nwave >= 5 Then
                        Pvalue = Rn(ilens, 5)
                        My.Forms.MIVIRO.Lens(10, ilens).Value = RSet(LenDot6format(Pvalue), 13)
                    End If
                End If

                ' AbbeV is recomputed from the new indices, which gives V/(CoefF-CoefC), so it
                ' equals the requested X(i) only when that difference is 1.
                Coef = 0
                If Rn(ilens, 2) <> Rn(ilens, 3) Then
                    Coef = (System.Math.Abs(Rn(ilens, 1)) - 1) / (System.Math.Abs(Rn(ilens, 2)) - System.Math.Abs(Rn(ilens, 3)))
                End If
                AbbeV(ilens) = Coef
            End If
        Next i

        ' For each surface, k=1, 2 and 3 refresh the radius, thickness and glass columns
        ' respectively after a pick-up and mark them "P". A PickCoef of zero means that item has
        ' no pick-up.
        For ilens = 1 To Msurf
            For k = 1 To 3
                Irsrf = PickRefSurf(ilens, k)
                Coef = PickCoef(ilens, k)
                If Coef <> 0 Then
                    Call PickUpReadSet(ilens, k, Irsrf, Coef)
                    If Iupdate <> 0 Then
                        If k = 1 Then
                            Pvalue = Rd(ilens)
                            My.Forms.MIVIRO.Lens(0, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                            My.Forms.MIVIRO.Lens(1, ilens).Value = "P"
                            SetSPcom(ilens)
                        ElseIf k = 2 Then
                            Pvalue = Th(ilens)
                            My.Forms.MIVIRO.Lens(2, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                            My.Forms.MIVIRO.Lens(3, ilens).Value = "P"
                        ElseIf k = 3 Then
                            GLstr = GLname(ilens)
                            My.Forms.MIVIRO.Lens(4, ilens).Value = RSet(GLstr, 13)
                            My.Forms.MIVIRO.Lens(5, ilens).Value = "P"
                            ' The spectral indices for wavelengths 1 to Nwave fill grid columns 6
                            ' onward.
                            For j = 1 To Nwave 'loop for Spectral index
                                Pvalue = Rn(ilens, j)
                                My.Forms.MIVIRO.Lens(5 + j, ilens).value = RSet(LenDot6format(Pvalue), 13)
                            Next j
                        End If
                    End If
                End If
            Next k
            ' Solves for a surface run after its pick-ups have been applied, and surfaces are
            ' processed in ascending order, so a solve sees values already updated on earlier
            ' surfaces.
            Call CalcForSolv_i(ilens)

            If Iupdate <> 0 Then
                ' Solved radius and/or thickness are written back and marked "S", and the
                ' SolveOption form is closed whenever this surface has any solve.
                If iSolvCv(ilens) = 1 And iSolvTh(ilens) = 0 Then
                    SolveOption.Close()
                    Pvalue = Rd(ilens)
                    My.Forms.MIVIRO.Lens(0, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                    My.Forms.MIVIRO.Lens(1, ilens).Value = "S"
                ElseIf iSolvCv(ilens) = 0 And iSolvTh(ilens) = 1 Then
                    SolveOption.Close()
                    Pvalue = Th(ilens)
                    My.Forms.MIVIRO.Lens(2, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                    My.Forms.MIVIRO.Lens(3, ilens).Value = "S"
                ElseIf iSolvCv(ilens) = 1 And iSolvTh(ilens) = 1 Then
                    SolveOption.Close()
                    Pvalue = Rd(ilens)
                    My.Forms.MIVIRO.Lens(0, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                    My.Forms.MIVIRO.Lens(1, ilens).Value = "S"
                    Pvalue = Th(ilens)
                    My.Forms.MIVIRO.Lens(2, ilens).Value = RSet(LenDot6format(Pvalue), 16)
                    My.Forms.MIVIRO.Lens(3, ilens).Value = "S"
                End If
            End If

        Next ilens 'ilens=1 to Msurf

        ' The routine that finishes is chosen by Iupdate: ConfirmEoptim during silent optimization
        ' iterations, ConfirmE when the grid is being updated.
        Msg = 0
        If Iupdate = 0 Then
            Call ConfirmEoptim(0, Msg)
        Else
            Call ConfirmE(0, Msg)
        End If

        If Msg <> 0 Then
        End If
    End Sub
    
End Module
