' Validates the lens grid and derives system-wide paraxial values from it. It also pairs surfaces
' for per-element results, sums thicknesses along the axis and normalises network adapter
' addresses. Confirm reads the surface count Msurf from the grid and runs GaussA, Parax and Nodp.
' It then stores the outputs in the shared Sys* fields and repaints the grid. BubunAll reads
' Msurf, Rn and Th, which Confirm relies on as well, and collects one DataMemory row per Nodp call
' before handing the table to MemoryOut.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module DEFINI
    '*****************************************************************
    Sub BubunAll()
        '**********************************************************************
        Dim I, J As Short
        Dim FN, LN, NFLG As Double
        Dim WHNo(100) As Object
        Dim SFGN, SFGN2 As Double
        Dim PIGN, PIGN2 As Double
        Dim PTGN As Double
        Dim CVGN As Double
        Dim Z1 As Double
        Dim P12 As Double
        Dim ZFLG, ZFLG2 As Short
        '************************************************************************
        Dim I2 As Short
        '************************************************************************
        For I = 1 To LimDataMemory
            ' All 12 columns of every row are cleared, so rows from an earlier run never mix with
            ' the rows rebuilt below.
            For J = 1 To 12
                DataMemory(I, J) = 0
            Next J
        Next I
        MaxDataMemory = 0
        For I = 1 To Msurf - 1
            WHNo(I) = 0
            If Rn(I - 1, 1) = 1 And Rn(I, 1) <> 1 Then WHNo(I) = 1
            If Rn(I - 1, 1) <> 1 And Rn(I, 1) = 1 Then WHNo(I) = 2
            If Rn(I - 1, 1) <> 1 And Rn(I, 1) <> 1 Then WHNo(I) = 3
            If Rn(I - 1, 1) = 1 And Rn(I, 1) = 1 Then WHNo(I) = 4
        Next I
        For I = 1 To Msurf - 2
            If WHNo(I) = 1 Or WHNo(I) = 3 Then
                SFGN = 0 'Set stop face to 0
                SFGN2 = 0 'Set stop face to 0
                ZFLG = 0
                Nodp(I, I + 1, ZFLG, SFGN, SFGN2, FN, LN, NFLG, PIGN,
                PIGN2, PTGN, CVGN, Z1, P12, ZFLG2)
                If MaxDataMemory < LimDataMemory Then
                    MaxDataMemory += 1
                    ' Row 0 of DataMemory is read after each Nodp call, and columns 1–7 are copied
                    ' into the next free row.
                    For I2 = 1 To 7
                        DataMemory(MaxDataMemory, I2) = DataMemory(0, I2)
                    Next I2
                Else
                    ' When the table is full, this loop keeps going and shows the message again
                    ' for each later match.
                    If language = "ENG" Then
                        MsgBox("Data Memory is full.", , AppName)
                    Else
                        MsgBox("データ格納領域が一杯です", , AppName)
                    End If
                End If
            End If
        Next I
        '************************************************************************
        For I = 1 To Msurf - 3
            If WHNo(I) = 1 And WHNo(I + 1) = 3 And WHNo(I + 2) = 2 Then
                SFGN = 0
                ZFLG = 0
                Call Nodp(I, I + 2, ZFLG, SFGN, SFGN2, FN, LN, NFLG, PIGN,
                PIGN2, PTGN, CVGN, Z1, P12, ZFLG2)
                If MaxDataMemory < LimDataMemory Then
                    MaxDataMemory += 1
                    For I2 = 1 To 7
                        DataMemory(MaxDataMemory, I2) = DataMemory(0, I2)
                    Next I2
                Else
                    If language = "ENG" Then
                        MsgBox("Data Memory is full.", , AppName)
                    Else
                        MsgBox("データ格納領域が一杯です", , AppName)
                    End If
                    ' Here a full table leaves the routine before MemoryOut runs, so the collected
                    ' rows are not output.
                    Exit Sub
                End If
            End If
        Next I
        Call MemoryOut()
    End Sub
    Sub CalcTTL(ByRef TTLx, ByRef isurf, ByRef jsurf)
        Dim K As Short
        ' The result is the sum of Th(isurf) through Th(jsurf-1), and it is 0 when isurf >= jsurf.
        ' For example, Th(1)=2 and Th(2)=3 with isurf=1, jsurf=3 give 5.
        TTLx = 0
        If isurf < jsurf Then
            For K = isurf To jsurf - 1
                TTLx += Th(K)
            Next K
        End If
    End Sub
    Sub CalcTTLA(ByRef tt, ByRef isurf, ByRef jsurf)
        Dim K As Short
        tt = 0
        If isurf < jsurf Then
            For K = isurf To jsurf - 1
                ' Each thickness is divided by that space's first-wavelength index, so Th=3 with
                ' Rn=1.5 adds 2. A zero index divides by zero.
                tt += Th(K) / Rn(K, 1)
            Next K
        End If
    End Sub
    Sub EtherCheck(ByRef Eadress As String, ByRef Ecoment As String)
        ' 変数定義
        Dim Query As String
        Dim n As Short
        Dim macs As Object
        Dim macA As Object

        Eadress = ""
        Ecoment = ""

        Dim cntCheck As Object = ""
        Dim cntMACCMP As Object = ""
        If cntCheck = "" Then Exit Sub

        ' WMI関係クエリー記述
        ' Network interfaces that have a MAC address.
        Query = "SELECT * FROM Win32_NetworkAdapter WHERE MACAddress IS NOT NULL"

        n = 0
        Dim macC As Object = ""
        Dim macN As Object = ""
        Dim cntMAC As Object = ""
        Dim cntName As Object = ""
        For Each macs In GetObject("winmgmts:").ExecQuery(Query)
            n = n + 1
            ' MAC address
            macA = macs.MacAddress
            ' Convert address character
            Call ConvertAddress(macA, macC)
            ' MAC name
            macN = macs.Name

            ' The scan stops at the first adapter whose normalised address equals cntMACCMP. With
            ' no match, both outputs stay empty strings.
            If cntMACCMP = macC Then
                cntMAC = macC
                cntName = macN
                Exit For
            End If
        Next
        Eadress = cntMAC
        Ecoment = cntName
    End Sub
    Sub ConvertAddress(ByRef X1, ByRef S1)
        Dim S2 As Object
        Dim K As Short

        K = 1
        S1 = ""
        ' Only letters and digits are kept, in upper case, so "00:1a:2B" becomes "001A2B". An
        ' empty input gives an empty result.
        While (Len(X1) >= K)
            S2 = UCase(Mid(X1, K, 1))
            If ("0" <= S2 And S2 <= "9") Or ("A" <= S2 And S2 <= "Z") Then S1 = S1 & S2
            K = K + 1
        End While
    End Sub
    Sub Confirm(ByRef CheckPower, ByRef Cferror)
        Dim M As Short, I, J As Double, K As Short
        Dim II As Short
        Dim FS, CH As String
        Dim Message As String
        Dim Px As Short
        Dim P(,) As Object
        Dim P2 As Short
        Dim TTT As Double
        Dim EFL1 As Double
        Dim NFLG, LN, FN, FG, ED, PIF, THF, NF, PARA, THR As Double
        Dim KC As Short

        ' Any runtime error from here on jumps to L0, which sets Cferror to 1 and restores the
        ' grid.
        On Error GoTo L0
        '*** Check the validity of spreadsheet cell
        If TempText <> "" Then
            If language = "ENG" Then
                Message = "Before leaving spreadsheet cell, "
                Message = Message & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Message, MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("データセルに入力中です。入力完了するかEscキーで取り消してください。", MsgBoxStyle.Critical, AppName)
            End If
            ' A pending cell edit returns focus to that cell and leaves Cferror unchanged, so the
            ' caller sees no new result.
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(TempCol, TempRow)
            MIVIRO.Lens.Focus()
            Exit Sub
        End If
        MIVIRO.Lens.Enabled = False
        MIVIRO.Lens.Visible = False
        ' Cferror values are 0 when the data is accepted, 1 for bad data or a runtime error, and
        ' 999 when the surface limit is exceeded.
        Cferror = 0
        YugenFlag = 0
        ' The last grid row counts as surface Msurf, and fewer than 2 is rejected before any
        ' calculation.
        Msurf = MIVIRO.Lens.RowCount - 1
        If Msurf < 2 Then
            If language = "ENG" Then
                MsgBox("Invalid lens data. ", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Check lens data.")
            Else
                MsgBox("レンズデータが不適切です。", MsgBoxStyle.Exclamation, "レンズデータチェック")
            End If
            MIVIRO.Lens.Enabled = True
            Cferror = 1
            MIVIRO.Lens.Enabled = True
            MIVIRO.Lens.Visible = True
            Exit Sub
        End If

        For K = 1 To Nwave
            ' The final surface takes the index of the space before it for every wavelength, and
            ' that value is written back to grid column 5+K.
            Rn(Msurf, K) = Rn(Msurf - 1, K)
            MIVIRO.Lens.Item(5 + K, Msurf).Value = LenDot6format(Rn(Msurf - 1, K))
        Next K

        Call GaussA(1, Msurf - 1, 1, I, J, ED, TTT)

        ' An object distance Th(0) that is nonzero and below 1e8 sets YugenFlag to 1.
        If Th(0) <> 0 And Th(0) < 100000000.0# Then YugenFlag = 1

        Call Parax(FNP(0), SNP(0), Efl(0), FF(0), BF(0), Bt(0), BETA(0), I, J, ED, TTT)

        Call Nodp(1, Msurf - 1, 1, Th(0), FG, FN, LN, NFLG, PIF,
                    EFL1, THF, PARA, THR, NF, KC)

        '**************************************************************************************
        P2 = 0
        Call ComAnalysis.ParaClap(P2)
        ' Efl(0) is overwritten with the Nodp result only after ParaClap has run, so the stored
        ' value is Nodp's and not the one Parax produced.
        Efl(0) = EFL1

        ' Check limit of number of surface (Demo edition only)
        If DemoFlag <> 0 And Msurf - 1 > DemoLimLensNbr2 Then
            If language = "ENG" Then
                Message = "Lite Edition is restricted within "
                Message += DemoLimLensNbr2 & " number of surfaces ."
            Else
                Message = "Lite版の機能は"
                Message += DemoLimLensNbr2 & "面以内に制限されています。"
            End If
            MsgBox(Message, MsgBoxStyle.OkOnly, AppName)
            Cferror = 999
            MIVIRO.Lens.Enabled = True
            MIVIRO.Lens.Visible = True
            Exit Sub
        End If
        '***Setting SysMag,SysFnp,SysSnp,SysEFL,SysExr for ASP dialogs
        Call ComAnalysis.SysMagSetIni()
        Call ComAnalysis.ParaClap(0)
        SysObj = Th(0)
        SysBack = PARA
        SysFnp = FN
        SysSnp = LN
        SysEFL = EFL1
        '***Exit pupil distance (for Tilt test)
        SysExr = 1000000000000000.0#
        If SysBack <> 0 Then
            SysExr = (PAY(Msurf - 1) * (SysBack - ExtPupil)) / SysBack
            SysExr = Math.Abs(SysExr)
        End If

        For M = 0 To Msurf
            Call setCAcom(M)
            Call SetSPcom(M)
        Next M

        TADexist = 0
        ' TADexist counts the surfaces from 0 to Msurf that have a nonzero ITILT.
        For M = 0 To Msurf
            If ITILT(M) <> 0 Then TADexist += 1
        Next M

        MIVIRO.Lens.Enabled = True
        MIVIRO.Lens.Visible = True

        '**************************************************************************************
        Call DispPxtMain()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        MIVIRO.Lens.Enabled = True
        MIVIRO.Lens.Visible = True

        'SetUnableToSort
        Dim oColumn As DataGridViewColumn
        ' Sorting is disabled because grid row indices are used directly as surface numbers, for
        ' example in the write-back at Item(5+K, Msurf).
        For Each oColumn In MIVIRO.Lens.Columns
            oColumn.SortMode =
                DataGridViewColumnSortMode.NotSortable
        Next
        '***Change Lens Color to check single layer.
        For Px = 0 To MIVIRO.Lens.RowCount - 1
            CH = MIVIRO.Lens.Item(4, Px).Value
            MIVIRO.Lens.Rows(Px).DefaultCellStyle.BackColor = Color.White
            If CH <> "AIR" Then
                MIVIRO.Lens.Rows(Px).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next
        ReDim P(104, 3)
        '************************************************************************
        For Px = 0 To Msurf
            P(Px, 1) = Th(Px) + P(1, 1)
            P(Px, 1) = Th(Px) + P(1, 1)
            P(Px, 1) = Th(Px) + P(1, 1)
        Next Px
        Exit Sub

' The handler repeats the normal ending: it restores the cursor, re-enables and shows the grid,
' and reapplies the same row shading.
L0:     FileClose(9)
        Cferror = 1
        System.Windows.Forms.Cursor.Current = Cursors.Default
        MIVIRO.Lens.Enabled = True
        MIVIRO.Lens.Visible = True
        For II = 0 To MIVIRO.Lens.RowCount - 1
            FS = MIVIRO.Lens.Item(4, II).Value
            MIVIRO.Lens.Rows(II).DefaultCellStyle.BackColor = Color.White
            If FS <> "AIR" Then
                MIVIRO.Lens.Rows(II).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next II
    End Sub

End Module
