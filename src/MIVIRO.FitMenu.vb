' Resets the fitting workspace and shows the AspFit form. The handler first refuses to run while a
' data cell is being edited, in the unregistered version, or while the data editor is open. It
' then closes AspFunc and AspFit2 and clears the shared data-file and function-file variables. It
' blanks their text boxes, lays out the first parameter row and re-shows AspFit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

	Public Sub FitMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FitMenu.Click
		Dim Index As Short = FitMenu.GetIndex(eventSender)
        ' This check fires only when a cell edit holds uncommitted text; the check at 23 catches
        ' an open editor with nothing typed.
        If EditOpen = 1 And TempText <> "" Then
            '14.3.8117.23760 メッセージに改行を追加
            Dim MsgText As String = "データセルに入力中です。"
            MsgText &= vbNewLine & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            MsgBox(MsgText, MsgBoxStyle.Critical, AppName)
            Exit Sub
        End If
		
		
		If TrialFlag = 1 Then MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.OkOnly, AppName) : Exit Sub
		If EditOpen = 1 Then MsgBox("このメニューを実行するためにはデータエディタを閉じてください。", MsgBoxStyle.Critical, AppName) : Exit Sub
		
		' 計算情報のクリア
		AspSplineMode = 0
		AspgControlOption = 0
		
		
		AspFitSel = 1
		
		
        ' グラフィックフォームを消す
        AspFunc.Close()
        AspFit2.Close()
		
        AspFit.Left = 10
        AspFit.Top = 10
        AspFit.Width = 500
        AspFit.Height = 720
		
		' 変数クリア
		AspPlotFlag = - 1
		AspPNswitch = 0
		AspDataFile = ""
		Asp_Title = ""
		AspD3data = 0
		NOBS = 0
        AspFit.Controls("FileFullPath").Text = ""
        AspFit.Controls("DataName").Text = ""
        AspFit.Controls("StepS").Text = ""
        AspFit.Controls("StepE").Text = ""
		
		AspFuncFile = ""
		AspFuncTitle = ""
		AspD3func = 0
		
		AspFuncVar = ""
		AspFuncVar2 = ""
		AspStdIn = ""
        AspFit2.Controls("FuncFullPath").Text = ""
        AspFit2.Controls("FxBox").Text = ""
        AspFit2.Controls("FxName").Text = ""
        AspFit2.Controls("FxVar").Text = ""
		AspFit2.Controls("FxVar2").Text = ""
		
		
        NPARM = 0
		AspFit.KeiLabel(1).Top = 40
		AspFit.KeiLabel(1).Left = 35
		AspFit.KeiLabel(1).Visible = True
		
		AspFit.IniKei(1).Top = 40
		AspFit.IniKei(1).Left = 70
		AspFit.IniKei(1).Visible = True
		' A TextBox clamps SelectionStart to its text length, so 99 puts the caret at the end of
		' any shorter text.
		AspFit.IniKei(1).SelectionStart = 99
		
		AspFit.Check(1).Top = 40
		AspFit.Check(1).Left = 204
		AspFit.Check(1).Visible = True
		
		AspFit.SolKei(1).Top = 40
		AspFit.SolKei(1).Left = 226
		AspFit.SolKei(1).Visible = True
		If NPARM > 1 Then
			Dim I As Short
			For I = 2 To NPARM
				AspFit.KeiLabel.Load(I)
				AspFit.KeiLabel(I).Visible = True
				AspFit.KeiLabel(I).Top = 40 + (I - 1) * 25
				AspFit.KeiLabel(I).Left = 35
				
				AspFit.IniKei.Load(I)
				AspFit.IniKei(I).Visible = True
				AspFit.IniKei(I).Top = 40 + (I - 1) * 25
				AspFit.IniKei(I).Left = 70
				AspFit.IniKei(I).SelectionStart = 99
				
				AspFit.Check.Load(I)
				AspFit.Check(I).Visible = True
				AspFit.Check(I).Top = 40 + (I - 1) * 25
				AspFit.Check(I).Left = 204
				
				AspFit.SolKei.Load(I)
				AspFit.SolKei(I).Visible = True
				AspFit.SolKei(I).Top = 40 + (I - 1) * 25
				AspFit.SolKei(I).Left = 226
			Next I
		End If
		
		
		AspType = 999
		
		' フォームをアクティブにする
		AspFit.Hide()
		AspFit.Show()
		' With TopicId navigation, the keyword set on the next line is read as a help topic
		' identifier.
		AspFit.HelpProvider1.SetHelpNavigator(AspFit, System.Windows.Forms.HelpNavigator.TopicId)
		AspFit.HelpProvider1.SetHelpKeyword(AspFit, "17001")
		
	End Sub
End Class
