' Handles a click on ParaSetOpen by checking that the lens data can be used, then filling the
' ParaxialSetup form from the paraxial settings in ComAnalysis and showing it modally. First it
' refuses to go on when no lens data is open, when a spreadsheet cell entry is still pending, or
' when the last surface's Rn value does not have magnitude 1. It then asks DEFINI.ConfirmE for an
' error flag and stops if that flag is set. After that, each setting is copied into its temp
' counterpart and written, formatted, into a control on the dialog.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form
	
	Sub ParaSetOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParaSetOpen.Click
		Dim ENGMSG As String
		If ComAnalysis.Language = "ENG" Then
			' An EditOpen of 0 stops the handler with a message and no further checks.
			If DEFINI.EditOpen = 0 Then
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
				Exit Sub
			End If
			' Non-empty TempText while EditOpen is 1 means a cell entry was started but not
			' committed, so the user must press Enter or Esc before the dialog can open.
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				ENGMSG = "Before leaving spreadsheet cell, "
				ENGMSG = ENGMSG & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
				MsgBox(ENGMSG, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
				Exit Sub
			End If
		Else
			' These are the same two checks as the English branch, only with Japanese messages, so
			' a change to one branch needs the same change in the other.
			If DEFINI.EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				ENGMSG = "データセルに入力中です。"
				ENGMSG = ENGMSG & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(ENGMSG, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
				Exit Sub
			End If
		End If
		
		' The magnitude must equal exactly 1, so both 1 and -1 pass. Any other value, for example
		' 1.5, moves the grid's current cell to column 4 of the row two above the last row and
		' stops.
		If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
			ComAnalysis.LDrow = Lens.RowCount - 2
			ComAnalysis.LDcol = 4
			If ComAnalysis.Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, DEFINI.AppName)
			End If
			' The DataGridView indexer takes the column first and the row second.
			Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
			Exit Sub
		End If
		
        Dim ErrFound, CodeErr As Short
        ErrFound = 0 : CodeErr = 0
        ' ErrFound starts at 0, and the handler stops only if it is non-zero after ConfirmE
        ' returns.
        DEFINI.ConfirmE(CodeErr, ErrFound)
        ' The cursor is reset before the possible early exit, so an error stop never leaves the
        ' wait cursor showing.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If ErrFound <> 0 Then Exit Sub
		
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		'2..2006/01/18****************************************************************
		DEFINI.TempText = "" 'Initialize it because it must be edit closed
		'*******************************************************************************
		
		'4.**************************************************************************
		ComAnalysis.tempSysApertureSpec = ComAnalysis.SysApertureSpec
		' All four aperture marks are cleared first, so at most one shows "*". A spec value
		' outside 1 to 4 leaves every mark blank.
		ParaxialSetup.Controls("Mk1").Text = ""
		ParaxialSetup.Controls("MK2").Text = ""
		ParaxialSetup.Controls("MK3").Text = ""
		ParaxialSetup.Controls("MK4").Text = ""
		If ComAnalysis.tempSysApertureSpec = 1 Then ParaxialSetup.Controls("Mk1").Text = "*"
		If ComAnalysis.tempSysApertureSpec = 2 Then ParaxialSetup.Controls("MK2").Text = "*"
		If ComAnalysis.tempSysApertureSpec = 3 Then ParaxialSetup.Controls("MK3").Text = "*"
		If ComAnalysis.tempSysApertureSpec = 4 Then ParaxialSetup.Controls("MK4").Text = "*"
		'**************************************************************************
		
		
		'5.**************************
		ComAnalysis.tempSysFieldSpec = ComAnalysis.SysFieldSpec
		' Field spec uses the same pattern with values 1 to 3. For example, 2 puts "*" only in
		' MK6.
		ParaxialSetup.MK5.Text = ""
		ParaxialSetup.MK6.Text = ""
		ParaxialSetup.MK7.Text = ""
		If ComAnalysis.tempSysFieldSpec = 1 Then ParaxialSetup.MK5.Text = "*"
		If ComAnalysis.tempSysFieldSpec = 2 Then ParaxialSetup.MK6.Text = "*"
		If ComAnalysis.tempSysFieldSpec = 3 Then ParaxialSetup.MK7.Text = "*"
		'**************************
		
		
		ComAnalysis.tempSAY0 = ComAnalysis.SAY0
		ComAnalysis.tempSAY1 = ComAnalysis.SAY1
		' A magnitude of at least 100000 or below 0.00001 switches to scientific notation, and
		' anything else gets fixed six decimals. For example, 12.5 gives "12.500000", 0.000002
		' gives "2.000000E-06", and 0 also falls into the scientific branch as "0.000000E+00".
		If Math.Abs(ComAnalysis.tempSAY1) >= 100000 Or Math.Abs(ComAnalysis.tempSAY1) < 0.00001 Then
			ParaxialSetup.Controls("EntBeamRad").Text = VB6.Format(ComAnalysis.tempSAY1, "0.000000E+00")
		Else
			ParaxialSetup.Controls("EntBeamRad").Text = VB6.Format(ComAnalysis.tempSAY1, "#####0.000000")
		End If
		' The "@" pattern right-aligns the text in 16 characters, padding with leading spaces.
		' Every numeric field below gets the same width.
		ParaxialSetup.Controls("EntBeamRad").Text = VB6.Format(ParaxialSetup.Controls("EntBeamRad").Text, "@@@@@@@@@@@@@@@@")
		ComAnalysis.tempObjNA = ComAnalysis.ObjNA
		If Math.Abs(ComAnalysis.tempObjNA) >= 100000 Or Math.Abs(ComAnalysis.tempObjNA) < 0.00001 Then
			ParaxialSetup.Controls("ObjectNA").Text = VB6.Format(ComAnalysis.tempObjNA, "0.000000E+00")
		Else
			ParaxialSetup.Controls("ObjectNA").Text = VB6.Format(ComAnalysis.tempObjNA, "#####0.000000")
		End If
		ParaxialSetup.Controls("ObjectNA").Text = VB6.Format(ParaxialSetup.Controls("ObjectNA").Text, "@@@@@@@@@@@@@@@@")
		ComAnalysis.tempImgNA = ComAnalysis.ImgNA
		If Math.Abs(ComAnalysis.tempImgNA) >= 100000 Or Math.Abs(ComAnalysis.tempImgNA) < 0.00001 Then
			ParaxialSetup.Controls("ImageNA").Text = VB6.Format(ComAnalysis.tempImgNA, "0.000000E+00")
		Else
			ParaxialSetup.Controls("ImageNA").Text = VB6.Format(ComAnalysis.tempImgNA, "#####0.000000")
		End If
		ParaxialSetup.Controls("ImageNA").Text = VB6.Format(ParaxialSetup.Controls("ImageNA").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempFNBY = ComAnalysis.FNBY
		If Math.Abs(ComAnalysis.tempFNBY) >= 100000 Or Math.Abs(ComAnalysis.tempFNBY) < 0.00001 Then
			ParaxialSetup.Controls("WorkFnbr").Text = VB6.Format(ComAnalysis.tempFNBY, "0.000000E+00")
		Else
			ParaxialSetup.Controls("WorkFnbr").Text = VB6.Format(ComAnalysis.tempFNBY, "#####0.000000")
		End If
		ParaxialSetup.Controls("WorkFnbr").Text = VB6.Format(ParaxialSetup.Controls("WorkFnbr").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempFANG = ComAnalysis.FANG
		' These fields are formatted by LenDot6format and right-aligned to 16 with RSet, instead
		' of going through the two-step Format path.
		ParaxialSetup.SemiFieldAngle.Text = RSet(DEFINI.LenDot6format(ComAnalysis.tempFANG), 16)
		
		ComAnalysis.tempSCY0 = ComAnalysis.SCY0
		ParaxialSetup.ObjectHeight.Text = RSet(DEFINI.LenDot6format(ComAnalysis.tempSCY0), 16)
		
		ComAnalysis.tempSCY1 = ComAnalysis.SCY1
		ComAnalysis.tempImgHT = ComAnalysis.ImgHT
		ParaxialSetup.GaussImHeight.Text = RSet(DEFINI.LenDot6format(ComAnalysis.tempImgHT), 16)
		
		ComAnalysis.tempSysMag = ComAnalysis.SysMag
		If Math.Abs(ComAnalysis.tempSysMag) >= 100000 Or Math.Abs(ComAnalysis.tempSysMag) < 0.00001 Then
			ParaxialSetup.Controls("P_SysMag").Text = VB6.Format(ComAnalysis.tempSysMag, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_SysMag").Text = VB6.Format(ComAnalysis.tempSysMag, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_SysMag").Text = VB6.Format(ParaxialSetup.Controls("P_SysMag").Text, "@@@@@@@@@@@@@@@@")
		
		' SysObj and SysBack are overwritten from the first and last entries of DEFINI.Th. Their
		' displayed values therefore follow the current lens data, not whatever was stored
		' earlier.
		ComAnalysis.SysObj = DEFINI.Th(0)
		ComAnalysis.SysBack = DEFINI.Th(DEFINI.Msurf - 1)
		ComAnalysis.tempSysObj = ComAnalysis.SysObj
		If Math.Abs(ComAnalysis.tempSysObj) >= 100000 Or Math.Abs(ComAnalysis.tempSysObj) < 0.00001 Then
			ParaxialSetup.Controls("P_Obj").Text = VB6.Format(ComAnalysis.tempSysObj, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_Obj").Text = VB6.Format(ComAnalysis.tempSysObj, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_Obj").Text = VB6.Format(ParaxialSetup.Controls("P_Obj").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempSysBack = ComAnalysis.SysBack
		If Math.Abs(ComAnalysis.tempSysBack) >= 100000 Or Math.Abs(ComAnalysis.tempSysBack) < 0.00001 Then
			ParaxialSetup.Controls("P_Back").Text = VB6.Format(ComAnalysis.tempSysBack, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_Back").Text = VB6.Format(ComAnalysis.tempSysBack, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_Back").Text = VB6.Format(ParaxialSetup.Controls("P_Back").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempSysFnp = ComAnalysis.SysFnp
		If Math.Abs(ComAnalysis.tempSysFnp) >= 100000 Or Math.Abs(ComAnalysis.tempSysFnp) < 0.00001 Then
			ParaxialSetup.Controls("P_Fnp").Text = VB6.Format(ComAnalysis.tempSysFnp, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_Fnp").Text = VB6.Format(ComAnalysis.tempSysFnp, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_Fnp").Text = VB6.Format(ParaxialSetup.Controls("P_Fnp").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempSysSnp = ComAnalysis.SysSnp
		If Math.Abs(ComAnalysis.tempSysSnp) >= 100000 Or Math.Abs(ComAnalysis.tempSysSnp) < 0.00001 Then
			ParaxialSetup.Controls("P_Snp").Text = VB6.Format(ComAnalysis.tempSysSnp, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_Snp").Text = VB6.Format(ComAnalysis.tempSysSnp, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_Snp").Text = VB6.Format(ParaxialSetup.Controls("P_Snp").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.IASTOP(1) = ComAnalysis.IASTOP(1)
		' ASTOP is taken from IASTOP(2) before it is copied to the temp field.
		ComAnalysis.ASTOP = ComAnalysis.IASTOP(2)
		
		ComAnalysis.tempASTOP = ComAnalysis.ASTOP
		' The stop number is shown as an integer right-aligned in 5 characters, so 3 becomes "
		' 3".
		ParaxialSetup.Controls("AstopNbr").Text = VB6.Format(VB6.Format(ComAnalysis.tempASTOP, "###0"), "@@@@@")
		
		ComAnalysis.tempEntPupil = ComAnalysis.EntPupil
		If Math.Abs(ComAnalysis.tempEntPupil) >= 100000 Or Math.Abs(ComAnalysis.tempEntPupil) < 0.00001 Then
			ParaxialSetup.Controls("P_EntPupil").Text = VB6.Format(ComAnalysis.tempEntPupil, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_EntPupil").Text = VB6.Format(ComAnalysis.tempEntPupil, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_EntPupil").Text = VB6.Format(ParaxialSetup.Controls("P_EntPupil").Text, "@@@@@@@@@@@@@@@@")
		
		ComAnalysis.tempExtPupil = ComAnalysis.ExtPupil
		If Math.Abs(ComAnalysis.tempExtPupil) >= 100000 Or Math.Abs(ComAnalysis.tempExtPupil) < 0.00001 Then
			ParaxialSetup.Controls("P_ExitPupil").Text = VB6.Format(ComAnalysis.tempExtPupil, "0.000000E+00")
		Else
			ParaxialSetup.Controls("P_ExitPupil").Text = VB6.Format(ComAnalysis.tempExtPupil, "#####0.000000")
		End If
		ParaxialSetup.Controls("P_ExitPupil").Text = VB6.Format(ParaxialSetup.Controls("P_ExitPupil").Text, "@@@@@@@@@@@@@@@@")
		
		' When the object distance is at or beyond FinInf, only the semi-field angle can be
		' edited. A closer object enables object height and object NA instead.
		If ComAnalysis.tempSysObj >= ComAnalysis.FinInf Then
			ParaxialSetup.SemiFieldAngle.Enabled = True
			ParaxialSetup.ObjectHeight.Enabled = False
			ParaxialSetup.ObjectNA.Enabled = False
		Else
			ParaxialSetup.SemiFieldAngle.Enabled = False
			ParaxialSetup.ObjectHeight.Enabled = True
			ParaxialSetup.ObjectNA.Enabled = True
		End If
        ' The exit pupil value is shown for display only and cannot be edited.
        ParaxialSetup.Controls("P_ExitPupil").Enabled = False
        ParaxialSetup.Controls("P_ExitPupil").Enabled = False
        ' ShowDialog blocks until ParaxialSetup closes, so the wait cursor stays until the user
        ' dismisses the dialog.
        ParaxialSetup.ShowDialog()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class
