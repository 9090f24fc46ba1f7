' Builds a plain-text report of paraxial system data and a surface-by-surface paraxial ray trace,
' copies it to the clipboard, confirms with a message box, and then calls ParaRayOut. ParaRayClip
' fills the ByRef Moji string in blocks, each made of a label line and a value line. Each value is
' formatted into h by DEFINI.Conv166New and then appended. Labels switch between English and
' Japanese on Language, but the values are the same in both. Any runtime error goes to one handler
' that restores the cursor, closes file number 9 and reports the error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices.Marshal
Partial Friend Class Rout
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Moji is overwritten from the header onward rather than appended to, so on return the caller
    ''' holds exactly the report that was placed on the clipboard.
    ''' </summary>
    Private Sub ParaRayClip(ByRef Moji As String)
        ' h is the scratch buffer passed to DEFINI.Conv166New and to VB6.Format. Each call refills
        ' it before it is appended, so it never carries text from one cell to the next.
        Dim h As String = ""
        Dim Msg As String
        Dim ErrPath As String
        ' From here on, any error, including a clipboard failure, skips the rest of the routine.
        ' When that happens, no confirmation is shown and ParaRayOut is not called.
        On Error GoTo Err_Renamed
        Cursor.Current = Cursors.WaitCursor
        Moji = DEFINI.LensHeadder & vbCrLf & vbCrLf 'Title Out

        If Language = "ENG" Then
            Moji = Moji & ("***** Paraxial Setup data *****") & vbCrLf
        Else
            Moji = Moji & ("***** 近軸条件設定データ *****") & vbCrLf
        End If
        If Language = "ENG" Then
            Moji = Moji & ("          E.F.L.")
            Moji = Moji & ("        Front PP")
            Moji = Moji & ("         Back PP")
            Moji = Moji & ("     Object Dist")
            Moji = Moji & ("      Image Dist") & vbCrLf
        Else
            Moji = Moji & ("        焦点距離")
            Moji = Moji & ("        前側主点")
            Moji = Moji & ("        後側主点")
            Moji = Moji & ("        物点距離")
            Moji = Moji & ("        像点距離") & vbCrLf
        End If
        ' The values must follow the same order as the five 16-character labels above, or the
        ' columns will no longer line up with their headings.
        DEFINI.Conv166New(h, SysEFL)
        Moji = Moji & h
        DEFINI.Conv166New(h, SysFnp)
        Moji = Moji & h
        DEFINI.Conv166New(h, SysSnp)
        Moji = Moji & h
        DEFINI.Conv166New(h, SysObj)
        Moji = Moji & h
        DEFINI.Conv166New(h, SysBack)
        Moji = Moji & h
        Moji = Moji & vbCrLf

        If Language = "ENG" Then
            Moji = Moji & ("    O-I Distance")
            Moji = Moji & ("  OverAll Length")
            Moji = Moji & ("   Srf1 to Image")
            Moji = Moji & ("   Magnification") & vbCrLf
        Else
            Moji = Moji & ("      物像間距離")
            Moji = Moji & ("          全  厚")
            Moji = Moji & ("          全  長")
            Moji = Moji & ("          横倍率") & vbCrLf
        End If
        Dim TTL As Double = 0
        Dim I As Short
        For i = 1 To Msurf - 2
            TTL = TTL + Th(i)
        Next
        Dim TOL As Double
        ' The object-to-image distance adds both end distances to TTL. For example, SysObj=100,
        ' TTL=20 and SysBack=50 give 170, and the third column, TTL+SysBack, prints 70.
        TOL = SysObj + TTL + SysBack
        DEFINI.Conv166New(h, TOL)
        Moji = Moji & h
        DEFINI.Conv166New(h, TTL)
        Moji = Moji & h
        DEFINI.Conv166New(h, TTL + SysBack)
        Moji = Moji & h
        DEFINI.Conv166New(h, SysMag)
        Moji = Moji & h & vbCrLf


        If Language = "ENG" Then
            Moji = Moji & ("       ASTOP Srf")
            Moji = Moji & ("       Ent Pupil")
            Moji = Moji & ("      Exit Pupil")
            ' When ASTOP is 0, the two pupil-radius headings are left out and only a tab
            ' placeholder is written, so this header line is shorter than when a stop surface is
            ' set.
            If ASTOP = 0 Then
                Moji = Moji & (vbTab & " ")
            ElseIf ASTOP <> 0 Then
                Moji = Moji & ("     EntP Radius")
                Moji = Moji & ("     ExtP Radius")
            End If
            Moji = Moji & vbCrLf
            If ASTOP = 0 Then
                ' The @ placeholders right-align the text in the field. The zero case carries its
                ' marker in an 11-character field, while a real surface number such as 3 is padded
                ' to 16 characters to match the other columns.
                h = VB6.Format(ASTOP, "####0") & "(N/A）"
                h = VB6.Format(h, "@@@@@@@@@@@")
            Else
                h = VB6.Format(ASTOP, "###0")
                h = VB6.Format(h, "@@@@@@@@@@@@@@@@")
            End If
            Moji = Moji & h
        Else
            Moji = Moji & ("        絞り指定")
            Moji = Moji & ("      入射瞳位置")
            Moji = Moji & ("      射出瞳位置")
            If ASTOP = 0 Then
                Moji = Moji & (vbTab & " ")
            ElseIf ASTOP <> 0 Then
                Moji = Moji & ("      入射瞳半径")
                Moji = Moji & ("      射出瞳半径")
            End If
            Moji = Moji & vbCrLf
            If ASTOP = 0 Then
                h = VB6.Format(ASTOP, "####0") & "(指定なし）"
                h = VB6.Format(h, "@@@@@@@@@@@")
            Else
                h = VB6.Format(ASTOP, "###0")
                h = VB6.Format(h, "@@@@@@@@@@@@@@@@")
            End If
            Moji = Moji & h
        End If
        DEFINI.Conv166New(h, EntPupil)
        Moji = Moji & h
        DEFINI.Conv166New(h, ExtPupil)
        Moji = Moji & h

        ' The radius values are written only when ASTOP is non-zero, which keeps them in step with
        ' the headings chosen above. SAY0 is printed as a magnitude through Math.Abs.
        If ASTOP = 0 Then
            Moji = Moji & " "
        ElseIf ASTOP <> 0 Then
            DEFINI.Conv166New(h, Math.Abs(SAY0))
            Moji = Moji & h
            DEFINI.Conv166New(h, SysExr)
            Moji = Moji & h
        End If
        Moji = Moji & vbCrLf
        If Language = "ENG" Then
            ' An asterisk marks whichever of the specs 1 to 4 is selected, and one leading space
            ' is dropped so the label stays 16 characters wide. Any other SysApertureSpec value
            ' marks none of them.
            If SysApertureSpec = 1 Then
                Moji = Moji & ("   *Ent Beam Rad")
            Else
                Moji = Moji & ("    Ent Beam Rad")
            End If
            If SysApertureSpec = 2 Then
                Moji = Moji & ("      *Object NA")
            Else
                Moji = Moji & ("       Object NA")
            End If
            If SysApertureSpec = 3 Then
                Moji = Moji & ("       *Image NA")
            Else
                Moji = Moji & ("        Image NA")
            End If
            If SysApertureSpec = 4 Then
                Moji = Moji & ("  *Working F-Nbr")
            Else
                Moji = Moji & ("   Working F-Nbr")
            End If
        Else
            If SysApertureSpec = 1 Then
                Moji = Moji & ("   *入射光束半径")
            Else
                Moji = Moji & ("    入射光束半径")
            End If
            If SysApertureSpec = 2 Then
                Moji = Moji & ("       *物体側NA")
            Else
                Moji = Moji & ("        物体側NA")
            End If
            If SysApertureSpec = 3 Then
                Moji = Moji & ("         *像側NA")
            Else
                Moji = Moji & ("          像側NA")
            End If
            If SysApertureSpec = 4 Then
                Moji = Moji & ("           *F 値")
            Else
                Moji = Moji & ("            F 値")
            End If
        End If
        Moji = Moji & vbCrLf
        ' SAY1 fills the entrance beam radius column, followed by object NA, image NA and
        ' F-number, in the order of the headings.
        DEFINI.Conv166New(h, SAY1)
        Moji = Moji & h
        DEFINI.Conv166New(h, ObjNA)
        Moji = Moji & h
        DEFINI.Conv166New(h, ImgNA)
        Moji = Moji & h
        DEFINI.Conv166New(h, FNBY)
        Moji = Moji & h & vbCrLf

        If Language = "ENG" Then
            ' The field headings follow the same convention as the aperture ones: SysFieldSpec 1
            ' to 3 puts the asterisk on one of three labels.
            If SysFieldSpec = 1 Then
                Moji = Moji & (" *Semi Field Ang")
            Else
                Moji = Moji & ("  Semi Field Ang")
            End If
            If SysFieldSpec = 2 Then
                Moji = Moji & ("     *Obj Height")
            Else
                Moji = Moji & ("      Obj Height")
            End If
            If SysFieldSpec = 3 Then
                Moji = Moji & ("   *Image Height")
            Else
                Moji = Moji & ("    Image Height")
            End If
        Else
            If SysFieldSpec = 1 Then
                Moji = Moji & ("     *半画角(度)")
            Else
                Moji = Moji & ("      半画角(度)")
            End If
            If SysFieldSpec = 2 Then
                Moji = Moji & ("         *物体高")
            Else
                Moji = Moji & ("          物体高")
            End If
            If SysFieldSpec = 3 Then
                Moji = Moji & ("     *ガウス像高")
            Else
                Moji = Moji & ("      ガウス像高")
            End If
        End If
        Moji = Moji & vbCrLf

        DEFINI.Conv166New(h, FANG)
        Moji = Moji & h
        DEFINI.Conv166New(h, SCY0)
        Moji = Moji & h
        DEFINI.Conv166New(h, ImgHT)
        Moji = Moji & h
        Moji = Moji & vbCrLf

        If Language = "ENG" Then
            Moji = Moji & vbCrLf
            Moji = Moji & ("***** Paraxial Raytrace *****") & vbCrLf
            Moji = Moji & (vbCrLf)
            ' RSet right-aligns each banner within a fixed width. The English widths, 37 and 32,
            ' differ from the Japanese 30 and 30 so that each banner sits over its pair of
            ' columns.
            Moji = Moji & RSet("       ----Paraxial Marginal Ray----", 37) & RSet("----Paraxial Chif Ray-----", 32) & vbCrLf
        Else
            Moji = Moji & vbCrLf
            Moji = Moji & ("***** 近軸光線追跡 *****") & vbCrLf
            Moji = Moji & vbCrLf
            Moji = Moji & RSet("----近軸軸上光線----", 30) & RSet("----近軸主光線-----", 30) & vbCrLf
        End If
        If Language = "ENG" Then
            Moji = Moji & ("   Srf")
            Moji = Moji & ("       Height-PY")
            Moji = Moji & ("        Angle-PU")
            Moji = Moji & ("      Height-PCY")
            Moji = Moji & ("       Angle-PCU")
        Else
            Moji = Moji & ("面番号")
            Moji = Moji & ("        光線高PY")
            Moji = Moji & ("      射出傾角PU")
            Moji = Moji & ("       光線高PCY")
            Moji = Moji & ("     射出傾角PCU")
        End If
        Moji = Moji & vbCrLf
        ' Rows run from surface 0 to Msurf inclusive, so PAY, PUY, PCY and PUCY must all hold
        ' index Msurf. The surface number is right-aligned in six characters to sit under the
        ' six-character "   Srf" heading.
        For i = 0 To Msurf
            h = VB6.Format(i, "##0")
            h = VB6.Format(h, "@@@@@@")
            Moji = Moji & h
            DEFINI.Conv166New(h, PAY(i))
            Moji = Moji & h
            DEFINI.Conv166New(h, PUY(i))
            Moji = Moji & h
            DEFINI.Conv166New(h, PCY(i))
            Moji = Moji & h
            DEFINI.Conv166New(h, PUCY(i))
            Moji = Moji & h & vbCrLf
        Next

        ' Clearing first means only the new text is left on the clipboard once it is set.
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(Moji)
        Cursor.Current = Cursors.Default

        If Language = "ENG" Then
            Msg = "Copied to clipboard." & vbCrLf
        Else
            Msg = "クリップボードに表示内容をコピーしました。" & vbCrLf
        End If
        MsgBox(Msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
        ' ParaRayOut is reached only on success and only after the user has dismissed the message
        ' box.
        ParaRayOut()
        Exit Sub
Err_Renamed:
        Cursor.Current = Cursors.Default
        ' FileClose(9) closes file number 9 if it happens to be open. Error 76 is the VB runtime's
        ' path-not-found code, which gets its own message, and every other error shares a generic
        ' one.
        FileClose(9)
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found.--Rout-ParaRayClip" & vbCrLf & ErrPath, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Error ocurred.--Rout-ParaRayClip", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-ParaRayClip" & vbCrLf & ErrPath, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-ParaRayClip", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub

End Class
