Partial Class MIVIRO
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIVIRO))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MagBox = New System.Windows.Forms.TextBox
        Me.LensListButton = New System.Windows.Forms.Button
        Me.FieldBox = New System.Windows.Forms.TextBox
        Me.ApertBox = New System.Windows.Forms.TextBox
        Me.EflBox = New System.Windows.Forms.TextBox
        Me.TraButton = New System.Windows.Forms.Button
        Me.LensDrawButton = New System.Windows.Forms.Button
        Me.EditCut = New System.Windows.Forms.Button
        Me.EditPaste = New System.Windows.Forms.Button
        Me.EditCopy = New System.Windows.Forms.Button
        Me.EditDel = New System.Windows.Forms.Button
        Me.EditIns = New System.Windows.Forms.Button
        Me.EditClose = New System.Windows.Forms.Button
        Me.AspDataName = New System.Windows.Forms.TextBox
        Me.Kakunin = New System.Windows.Forms.Button
        Me.MagLabel = New System.Windows.Forms.Label
        Me.EditorComment = New System.Windows.Forms.Label
        Me.FIELDlabel = New System.Windows.Forms.Label
        Me.APERTlabel = New System.Windows.Forms.Label
        Me.EFLlabel = New System.Windows.Forms.Label
        Me.EditCloseLabel = New System.Windows.Forms.Label
        Me.EditLabel = New System.Windows.Forms.Label
        Me.AspDataLabel = New System.Windows.Forms.Label
        Me.BubunLens = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._BubunLens_x = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunTmag＿X = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunObj_x = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunBack_x = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunOid_x = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep31_x = New System.Windows.Forms.ToolStripSeparator
        Me.BubunAllUnit_x = New System.Windows.Forms.ToolStripMenuItem
        Me.Dentaku = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Dentaku_7 = New System.Windows.Forms.ToolStripMenuItem
        Me.FitMenu = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._FitMenu_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.G2tansaku = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._G2tansaku_5 = New System.Windows.Forms.ToolStripMenuItem
        Me.G4MoveA = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._G4MoveA_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.G4Tansaku = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._G4Tansaku_6 = New System.Windows.Forms.ToolStripMenuItem
        Me.G4TansakuF = New System.Windows.Forms.ToolStripMenuItem
        Me.G4TansakuA = New System.Windows.Forms.ToolStripMenuItem
        Me.Help = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Help_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.CFVhelp = New System.Windows.Forms.ToolStripMenuItem
        Me._LicenseInfo_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.UserInfo = New System.Windows.Forms.ToolStripMenuItem
        Me._Version_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.HozonWithNamae = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._HozonWithNamae_5 = New System.Windows.Forms.ToolStripMenuItem
        Me.InnerFocus = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._InnerFocus_3_x = New System.Windows.Forms.ToolStripMenuItem
        Me.KinkyoriHosei = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._KinkyoriHosei_2_X = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZenKuri_x = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMaeKuri_x = New System.Windows.Forms.ToolStripMenuItem
        Me.LicenseInfo = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Memocho = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Memocho_8 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_End = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Menu_End_9 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_File = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Menu_File_0 = New System.Windows.Forms.ToolStripMenuItem
        Me._Menu_New_Lens_12 = New System.Windows.Forms.ToolStripMenuItem
        Me._Menu_Open_Lens_32 = New System.Windows.Forms.ToolStripMenuItem
        Me._Menu_Wsave_4 = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.PrinSet = New System.Windows.Forms.ToolStripMenuItem
        Me._SysDefault_6 = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.Sep3 = New System.Windows.Forms.ToolStripSeparator
        Me.Menu_New_Lens = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Menu_Open_Lens = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Menu_Wsave = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Menu_Zoom = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Menu_Zoom_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.G2MugenTansaku = New System.Windows.Forms.ToolStripMenuItem
        Me.G3Tansaku = New System.Windows.Forms.ToolStripMenuItem
        Me.G4Cam = New System.Windows.Forms.ToolStripMenuItem
        Me.SplineFit = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._SplineFit_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.SysDefault = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Version = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.ParaSetOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.GeneralCond = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep11 = New System.Windows.Forms.ToolStripSeparator
        Me.DrawCondition = New System.Windows.Forms.ToolStripMenuItem
        Me.DrawOption = New System.Windows.Forms.ToolStripMenuItem
        Me.AbeScale = New System.Windows.Forms.ToolStripMenuItem
        Me.Seo1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuEditIns = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditDel = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditCut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep21 = New System.Windows.Forms.ToolStripSeparator
        Me.NenuSetMag = New System.Windows.Forms.ToolStripMenuItem
        Me.Scaling = New System.Windows.Forms.ToolStripMenuItem
        Me.EflScaling = New System.Windows.Forms.ToolStripMenuItem
        Me.FactorScaling = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep22 = New System.Windows.Forms.ToolStripSeparator
        Me.ReferCatalog = New System.Windows.Forms.ToolStripMenuItem
        Me.MyCatalog = New System.Windows.Forms.ToolStripMenuItem
        Me.SchottCtlg = New System.Windows.Forms.ToolStripMenuItem
        Me.HOYActlg = New System.Windows.Forms.ToolStripMenuItem
        Me.OHARActlg = New System.Windows.Forms.ToolStripMenuItem
        Me.HIKARIctlg = New System.Windows.Forms.ToolStripMenuItem
        Me.SumitaCtlg = New System.Windows.Forms.ToolStripMenuItem
        Me.MyCtlgSave = New System.Windows.Forms.ToolStripMenuItem
        Me.Evaluation = New System.Windows.Forms.ToolStripMenuItem
        Me.ParaxialTrace = New System.Windows.Forms.ToolStripMenuItem
        Me.Seidel3abe = New System.Windows.Forms.ToolStripMenuItem
        Me.RayTrace = New System.Windows.Forms.ToolStripMenuItem
        Me.CalcRayAbe = New System.Windows.Forms.ToolStripMenuItem
        Me.RayAbeForObj = New System.Windows.Forms.ToolStripMenuItem
        Me.RayAbeForObjGraph = New System.Windows.Forms.ToolStripMenuItem
        Me.LongiAbe = New System.Windows.Forms.ToolStripMenuItem
        Me.RayAbePlotCond = New System.Windows.Forms.ToolStripMenuItem
        Me.OPDmap = New System.Windows.Forms.ToolStripMenuItem
        Me.SingleSpot = New System.Windows.Forms.ToolStripMenuItem
        Me.MultipleSpot = New System.Windows.Forms.ToolStripMenuItem
        Me.PSF = New System.Windows.Forms.ToolStripMenuItem
        Me.Fft_Psf = New System.Windows.Forms.ToolStripMenuItem
        Me.Direct_Psf = New System.Windows.Forms.ToolStripMenuItem
        Me.EvalGeoImage = New System.Windows.Forms.ToolStripMenuItem
        Me.SpotDiagram = New System.Windows.Forms.ToolStripMenuItem
        Me.SpotMulti = New System.Windows.Forms.ToolStripMenuItem
        Me.GMTF = New System.Windows.Forms.ToolStripMenuItem
        Me.EvalForDifImage = New System.Windows.Forms.ToolStripMenuItem
        Me.PSPKirchhoff = New System.Windows.Forms.ToolStripMenuItem
        Me.DMTFkirchhoff = New System.Windows.Forms.ToolStripMenuItem
        Me.PSPfft = New System.Windows.Forms.ToolStripMenuItem
        Me.DMTFfft = New System.Windows.Forms.ToolStripMenuItem
        Me.MultiMTF = New System.Windows.Forms.ToolStripMenuItem
        Me.FFT_Mtf = New System.Windows.Forms.ToolStripMenuItem
        Me.Direct_Mtf = New System.Windows.Forms.ToolStripMenuItem
        Me.Optim = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuVigSet = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuOperands = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDlsOptim = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuGE_DLS = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuNMsimplexOptim = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuGE_NMS = New System.Windows.Forms.ToolStripMenuItem
        Me.Tools = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSag = New System.Windows.Forms.ToolStripMenuItem
        Me._BubunLens_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunTmag = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunObj = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunBack = New System.Windows.Forms.ToolStripMenuItem
        Me.BubunOid = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BubunAllUnit = New System.Windows.Forms.ToolStripMenuItem
        Me._KinkyoriHosei_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMaeKuri = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZenKuri = New System.Windows.Forms.ToolStripMenuItem
        Me._InnerFocus_3 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mnu_GraphReport = New System.Windows.Forms.ToolStripMenuItem
        Me.Mnu_GraphFanSpd = New System.Windows.Forms.ToolStripMenuItem
        Me.Mnu_GraphSpdMtf = New System.Windows.Forms.ToolStripMenuItem
        Me.Mnu_GraphFanMtf = New System.Windows.Forms.ToolStripMenuItem
        Me.Fitting = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MnuShape = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuCvSolve = New System.Windows.Forms.ToolStripMenuItem
        Me.PikShape = New System.Windows.Forms.ToolStripMenuItem
        Me.PikShapeNegative = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuThick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuThSolve = New System.Windows.Forms.ToolStripMenuItem
        Me.PikTh = New System.Windows.Forms.ToolStripMenuItem
        Me.PikThNegative = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuIndex = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PikRN = New System.Windows.Forms.ToolStripMenuItem
        Me.PikRNnegative = New System.Windows.Forms.ToolStripMenuItem
        Me.NxAbbe = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Aspheric = New System.Windows.Forms.ToolStripMenuItem
        Me.Obstruct = New System.Windows.Forms.ToolStripMenuItem
        Me.DAT = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuCA = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectON = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectOFF = New System.Windows.Forms.ToolStripMenuItem
        Me.Lens = New System.Windows.Forms.DataGridView
        Me.MnuShapeSolve = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuCV1Solve = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuThicSolve = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuThic1Solve = New System.Windows.Forms.ToolStripMenuItem
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.PrimeWavLenLabel = New System.Windows.Forms.Label
        Me.PrimeWavLenBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ParaxLabel = New System.Windows.Forms.Label
        CType(Me.BubunLens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dentaku, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FitMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.G2tansaku, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.G4MoveA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.G4Tansaku, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Help, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HozonWithNamae, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InnerFocus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KinkyoriHosei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Memocho, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_End, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_File, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_New_Lens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_Open_Lens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_Wsave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Menu_Zoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplineFit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SysDefault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Version, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.MnuShape.SuspendLayout()
        Me.MnuThick.SuspendLayout()
        Me.MnuIndex.SuspendLayout()
        Me.MnuSP.SuspendLayout()
        Me.MnuCA.SuspendLayout()
        CType(Me.Lens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MnuShapeSolve.SuspendLayout()
        Me.MnuThicSolve.SuspendLayout()
        Me.SuspendLayout()
        '
        'MagBox
        '
        Me.MagBox.AcceptsReturn = True
        Me.MagBox.BackColor = System.Drawing.SystemColors.Window
        Me.MagBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MagBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MagBox.Enabled = False
        Me.MagBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MagBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MagBox.Location = New System.Drawing.Point(125, 114)
        Me.MagBox.MaxLength = 0
        Me.MagBox.Name = "MagBox"
        Me.MagBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MagBox.Size = New System.Drawing.Size(132, 15)
        Me.MagBox.TabIndex = 22
        Me.MagBox.TabStop = False
        Me.MagBox.Text = "Text1"
        '
        'LensListButton
        '
        Me.LensListButton.BackColor = System.Drawing.SystemColors.Control
        Me.LensListButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.LensListButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LensListButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LensListButton.Location = New System.Drawing.Point(639, 31)
        Me.LensListButton.Name = "LensListButton"
        Me.LensListButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LensListButton.Size = New System.Drawing.Size(102, 26)
        Me.LensListButton.TabIndex = 8
        Me.LensListButton.Text = "データ確認"
        Me.LensListButton.UseVisualStyleBackColor = False
        Me.LensListButton.Visible = False
        '
        'FieldBox
        '
        Me.FieldBox.AcceptsReturn = True
        Me.FieldBox.BackColor = System.Drawing.SystemColors.Window
        Me.FieldBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FieldBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FieldBox.Enabled = False
        Me.FieldBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FieldBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FieldBox.Location = New System.Drawing.Point(512, 91)
        Me.FieldBox.MaxLength = 0
        Me.FieldBox.Name = "FieldBox"
        Me.FieldBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FieldBox.Size = New System.Drawing.Size(104, 15)
        Me.FieldBox.TabIndex = 20
        Me.FieldBox.TabStop = False
        Me.FieldBox.Text = "Text1"
        '
        'ApertBox
        '
        Me.ApertBox.AcceptsReturn = True
        Me.ApertBox.BackColor = System.Drawing.SystemColors.Window
        Me.ApertBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ApertBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ApertBox.Enabled = False
        Me.ApertBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ApertBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ApertBox.Location = New System.Drawing.Point(293, 91)
        Me.ApertBox.MaxLength = 0
        Me.ApertBox.Name = "ApertBox"
        Me.ApertBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApertBox.Size = New System.Drawing.Size(88, 15)
        Me.ApertBox.TabIndex = 18
        Me.ApertBox.TabStop = False
        Me.ApertBox.Text = "Text1"
        '
        'EflBox
        '
        Me.EflBox.AcceptsReturn = True
        Me.EflBox.BackColor = System.Drawing.SystemColors.Window
        Me.EflBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EflBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EflBox.Enabled = False
        Me.EflBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EflBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EflBox.Location = New System.Drawing.Point(76, 93)
        Me.EflBox.MaxLength = 0
        Me.EflBox.Name = "EflBox"
        Me.EflBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EflBox.Size = New System.Drawing.Size(115, 15)
        Me.EflBox.TabIndex = 16
        Me.EflBox.TabStop = False
        Me.EflBox.Text = "Text1"
        '
        'TraButton
        '
        Me.TraButton.BackColor = System.Drawing.SystemColors.Control
        Me.TraButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.TraButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TraButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TraButton.Location = New System.Drawing.Point(961, 31)
        Me.TraButton.Name = "TraButton"
        Me.TraButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TraButton.Size = New System.Drawing.Size(89, 26)
        Me.TraButton.TabIndex = 14
        Me.TraButton.Text = "光線追跡"
        Me.TraButton.UseVisualStyleBackColor = False
        Me.TraButton.Visible = False
        '
        'LensDrawButton
        '
        Me.LensDrawButton.BackColor = System.Drawing.SystemColors.Control
        Me.LensDrawButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.LensDrawButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LensDrawButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LensDrawButton.Location = New System.Drawing.Point(854, 31)
        Me.LensDrawButton.Name = "LensDrawButton"
        Me.LensDrawButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LensDrawButton.Size = New System.Drawing.Size(101, 26)
        Me.LensDrawButton.TabIndex = 10
        Me.LensDrawButton.Text = "光路図"
        Me.LensDrawButton.UseVisualStyleBackColor = False
        Me.LensDrawButton.Visible = False
        '
        'EditCut
        '
        Me.EditCut.BackColor = System.Drawing.SystemColors.Control
        Me.EditCut.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditCut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditCut.Location = New System.Drawing.Point(447, 31)
        Me.EditCut.Name = "EditCut"
        Me.EditCut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditCut.Size = New System.Drawing.Size(74, 26)
        Me.EditCut.TabIndex = 4
        Me.EditCut.Text = "切取り"
        Me.EditCut.UseVisualStyleBackColor = False
        '
        'EditPaste
        '
        Me.EditPaste.BackColor = System.Drawing.SystemColors.Control
        Me.EditPaste.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditPaste.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditPaste.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditPaste.Location = New System.Drawing.Point(519, 31)
        Me.EditPaste.Name = "EditPaste"
        Me.EditPaste.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditPaste.Size = New System.Drawing.Size(77, 26)
        Me.EditPaste.TabIndex = 5
        Me.EditPaste.Text = "貼付け"
        Me.EditPaste.UseVisualStyleBackColor = False
        '
        'EditCopy
        '
        Me.EditCopy.BackColor = System.Drawing.SystemColors.Control
        Me.EditCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditCopy.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditCopy.Location = New System.Drawing.Point(396, 31)
        Me.EditCopy.Name = "EditCopy"
        Me.EditCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditCopy.Size = New System.Drawing.Size(50, 26)
        Me.EditCopy.TabIndex = 3
        Me.EditCopy.Text = "複写"
        Me.EditCopy.UseVisualStyleBackColor = False
        '
        'EditDel
        '
        Me.EditDel.BackColor = System.Drawing.SystemColors.Control
        Me.EditDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditDel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditDel.Location = New System.Drawing.Point(345, 31)
        Me.EditDel.Name = "EditDel"
        Me.EditDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditDel.Size = New System.Drawing.Size(50, 26)
        Me.EditDel.TabIndex = 2
        Me.EditDel.Text = "削除"
        Me.EditDel.UseVisualStyleBackColor = False
        '
        'EditIns
        '
        Me.EditIns.BackColor = System.Drawing.SystemColors.Control
        Me.EditIns.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditIns.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditIns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditIns.Location = New System.Drawing.Point(295, 31)
        Me.EditIns.Name = "EditIns"
        Me.EditIns.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditIns.Size = New System.Drawing.Size(50, 26)
        Me.EditIns.TabIndex = 1
        Me.EditIns.Text = "挿入"
        Me.EditIns.UseVisualStyleBackColor = False
        '
        'EditClose
        '
        Me.EditClose.BackColor = System.Drawing.SystemColors.Control
        Me.EditClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditClose.Location = New System.Drawing.Point(138, 31)
        Me.EditClose.Name = "EditClose"
        Me.EditClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditClose.Size = New System.Drawing.Size(65, 26)
        Me.EditClose.TabIndex = 0
        Me.EditClose.Text = "閉じる"
        Me.EditClose.UseVisualStyleBackColor = False
        '
        'AspDataName
        '
        Me.AspDataName.AcceptsReturn = True
        Me.AspDataName.BackColor = System.Drawing.SystemColors.Window
        Me.AspDataName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AspDataName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AspDataName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AspDataName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AspDataName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AspDataName.Location = New System.Drawing.Point(125, 66)
        Me.AspDataName.MaxLength = 65
        Me.AspDataName.Name = "AspDataName"
        Me.AspDataName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AspDataName.Size = New System.Drawing.Size(471, 23)
        Me.AspDataName.TabIndex = 6
        Me.AspDataName.Text = "Text1"
        '
        'Kakunin
        '
        Me.Kakunin.BackColor = System.Drawing.SystemColors.Control
        Me.Kakunin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Kakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Kakunin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Kakunin.Location = New System.Drawing.Point(747, 31)
        Me.Kakunin.Name = "Kakunin"
        Me.Kakunin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Kakunin.Size = New System.Drawing.Size(101, 26)
        Me.Kakunin.TabIndex = 9
        Me.Kakunin.Text = "近軸特性"
        Me.Kakunin.UseVisualStyleBackColor = False
        Me.Kakunin.Visible = False
        '
        'MagLabel
        '
        Me.MagLabel.BackColor = System.Drawing.SystemColors.Window
        Me.MagLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MagLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MagLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MagLabel.Location = New System.Drawing.Point(8, 116)
        Me.MagLabel.Name = "MagLabel"
        Me.MagLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MagLabel.Size = New System.Drawing.Size(117, 21)
        Me.MagLabel.TabIndex = 23
        Me.MagLabel.Text = "横倍率"
        '
        'EditorComment
        '
        Me.EditorComment.BackColor = System.Drawing.SystemColors.Window
        Me.EditorComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditorComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditorComment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.EditorComment.Location = New System.Drawing.Point(613, 67)
        Me.EditorComment.Name = "EditorComment"
        Me.EditorComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditorComment.Size = New System.Drawing.Size(437, 61)
        Me.EditorComment.TabIndex = 21
        Me.EditorComment.Text = "*列および付加データ列のセルにはマウス右ボタンをクリ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ックすると開かれる選択メニューがあります。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """_""(アンダースコア）で始ま" & _
            "る硝材は、屈折率をメーカー" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "カタログから引用しないユーザ定義硝材です。"
        Me.EditorComment.Visible = False
        '
        'FIELDlabel
        '
        Me.FIELDlabel.BackColor = System.Drawing.SystemColors.Window
        Me.FIELDlabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FIELDlabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FIELDlabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FIELDlabel.Location = New System.Drawing.Point(387, 91)
        Me.FIELDlabel.Name = "FIELDlabel"
        Me.FIELDlabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FIELDlabel.Size = New System.Drawing.Size(119, 21)
        Me.FIELDlabel.TabIndex = 19
        Me.FIELDlabel.Text = "半画角(度)"
        '
        'APERTlabel
        '
        Me.APERTlabel.BackColor = System.Drawing.SystemColors.Window
        Me.APERTlabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.APERTlabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.APERTlabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.APERTlabel.Location = New System.Drawing.Point(194, 91)
        Me.APERTlabel.Name = "APERTlabel"
        Me.APERTlabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.APERTlabel.Size = New System.Drawing.Size(110, 21)
        Me.APERTlabel.TabIndex = 17
        Me.APERTlabel.Text = "入射光束半径"
        '
        'EFLlabel
        '
        Me.EFLlabel.BackColor = System.Drawing.SystemColors.Window
        Me.EFLlabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EFLlabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EFLlabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EFLlabel.Location = New System.Drawing.Point(8, 93)
        Me.EFLlabel.Name = "EFLlabel"
        Me.EFLlabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EFLlabel.Size = New System.Drawing.Size(85, 21)
        Me.EFLlabel.TabIndex = 15
        Me.EFLlabel.Text = "焦点距離"
        '
        'EditCloseLabel
        '
        Me.EditCloseLabel.AutoSize = True
        Me.EditCloseLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EditCloseLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditCloseLabel.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCloseLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditCloseLabel.Location = New System.Drawing.Point(8, 38)
        Me.EditCloseLabel.Name = "EditCloseLabel"
        Me.EditCloseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditCloseLabel.Size = New System.Drawing.Size(135, 15)
        Me.EditCloseLabel.TabIndex = 13
        Me.EditCloseLabel.Text = "(レンズエディタ)"
        '
        'EditLabel
        '
        Me.EditLabel.AutoSize = True
        Me.EditLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EditLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditLabel.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditLabel.Location = New System.Drawing.Point(207, 38)
        Me.EditLabel.Name = "EditLabel"
        Me.EditLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditLabel.Size = New System.Drawing.Size(71, 15)
        Me.EditLabel.TabIndex = 12
        Me.EditLabel.Text = "(行編集)"
        '
        'AspDataLabel
        '
        Me.AspDataLabel.BackColor = System.Drawing.SystemColors.Window
        Me.AspDataLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AspDataLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AspDataLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AspDataLabel.Location = New System.Drawing.Point(7, 66)
        Me.AspDataLabel.Name = "AspDataLabel"
        Me.AspDataLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AspDataLabel.Size = New System.Drawing.Size(136, 18)
        Me.AspDataLabel.TabIndex = 11
        Me.AspDataLabel.Text = "レンズ識別名："
        '
        '_BubunLens_x
        '
        Me._BubunLens_x.Name = "_BubunLens_x"
        Me._BubunLens_x.Size = New System.Drawing.Size(32, 19)
        '
        'BubunTmag＿X
        '
        Me.BubunTmag＿X.Name = "BubunTmag＿X"
        Me.BubunTmag＿X.Size = New System.Drawing.Size(32, 19)
        '
        'BubunObj_x
        '
        Me.BubunObj_x.Name = "BubunObj_x"
        Me.BubunObj_x.Size = New System.Drawing.Size(32, 19)
        '
        'BubunBack_x
        '
        Me.BubunBack_x.Name = "BubunBack_x"
        Me.BubunBack_x.Size = New System.Drawing.Size(32, 19)
        '
        'BubunOid_x
        '
        Me.BubunOid_x.Name = "BubunOid_x"
        Me.BubunOid_x.Size = New System.Drawing.Size(32, 19)
        '
        'Sep31_x
        '
        Me.Sep31_x.Name = "Sep31_x"
        Me.Sep31_x.Size = New System.Drawing.Size(6, 6)
        '
        'BubunAllUnit_x
        '
        Me.BubunAllUnit_x.Name = "BubunAllUnit_x"
        Me.BubunAllUnit_x.Size = New System.Drawing.Size(32, 19)
        '
        'Dentaku
        '
        Me.Dentaku.SetIndex(Me._Dentaku_7, CType(7, Short))
        Me._Dentaku_7.Name = "_Dentaku_7"
        Me._Dentaku_7.Size = New System.Drawing.Size(256, 26)
        Me._Dentaku_7.Text = "電卓..."
        '
        'FitMenu
        '
        Me.FitMenu.SetIndex(Me._FitMenu_1, CType(1, Short))
        Me._FitMenu_1.Name = "_FitMenu_1"
        Me._FitMenu_1.Size = New System.Drawing.Size(172, 26)
        Me._FitMenu_1.Text = "関数近似"
        '
        'G2tansaku
        '
        Me.G2tansaku.SetIndex(Me._G2tansaku_5, CType(5, Short))
        Me._G2tansaku_5.Name = "_G2tansaku_5"
        Me._G2tansaku_5.Size = New System.Drawing.Size(224, 26)
        Me._G2tansaku_5.Text = "２群有限探索..."
        Me._G2tansaku_5.Visible = False
        '
        'G4MoveA
        '
        Me.G4MoveA.SetIndex(Me._G4MoveA_0, CType(0, Short))
        Me._G4MoveA_0.Name = "_G4MoveA_0"
        Me._G4MoveA_0.Size = New System.Drawing.Size(241, 26)
        Me._G4MoveA_0.Text = "1-2群間隔指定変化表..."
        '
        '_G4Tansaku_6
        '
        Me._G4Tansaku_6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.G4TansakuF, Me.G4TansakuA, Me._G4MoveA_0})
        Me.G4Tansaku.SetIndex(Me._G4Tansaku_6, CType(6, Short))
        Me._G4Tansaku_6.Name = "_G4Tansaku_6"
        Me._G4Tansaku_6.Size = New System.Drawing.Size(224, 26)
        Me._G4Tansaku_6.Text = "４群探索"
        '
        'G4TansakuF
        '
        Me.G4TansakuF.Name = "G4TansakuF"
        Me.G4TansakuF.Size = New System.Drawing.Size(241, 26)
        Me.G4TansakuF.Text = "焦点距離指定..."
        '
        'G4TansakuA
        '
        Me.G4TansakuA.Name = "G4TansakuA"
        Me.G4TansakuA.Size = New System.Drawing.Size(241, 26)
        Me.G4TansakuA.Text = "1-2群間隔指定..."
        '
        '_Help_0
        '
        Me._Help_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CFVhelp, Me._LicenseInfo_1, Me.UserInfo, Me._Version_2})
        Me.Help.SetIndex(Me._Help_0, CType(0, Short))
        Me._Help_0.Name = "_Help_0"
        Me._Help_0.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me._Help_0.Size = New System.Drawing.Size(76, 20)
        Me._Help_0.Text = "ヘルプ(&H)"
        '
        'CFVhelp
        '
        Me.CFVhelp.Name = "CFVhelp"
        Me.CFVhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.CFVhelp.Size = New System.Drawing.Size(176, 26)
        Me.CFVhelp.Text = "MIVIRO ヘルプ"
        '
        '_LicenseInfo_1
        '
        Me.LicenseInfo.SetIndex(Me._LicenseInfo_1, CType(1, Short))
        Me._LicenseInfo_1.Name = "_LicenseInfo_1"
        Me._LicenseInfo_1.Size = New System.Drawing.Size(176, 26)
        Me._LicenseInfo_1.Text = "ライセンス情報"
        '
        'UserInfo
        '
        Me.UserInfo.Name = "UserInfo"
        Me.UserInfo.Size = New System.Drawing.Size(176, 26)
        Me.UserInfo.Text = "ユーザ情報"
        '
        '_Version_2
        '
        Me.Version.SetIndex(Me._Version_2, CType(2, Short))
        Me._Version_2.Name = "_Version_2"
        Me._Version_2.Size = New System.Drawing.Size(176, 26)
        Me._Version_2.Text = "バージョン情報"
        '
        '_HozonWithNamae_5
        '
        Me.HozonWithNamae.SetIndex(Me._HozonWithNamae_5, CType(5, Short))
        Me._HozonWithNamae_5.Name = "_HozonWithNamae_5"
        Me._HozonWithNamae_5.Size = New System.Drawing.Size(256, 26)
        Me._HozonWithNamae_5.Text = "名前を付けて保存..."
        '
        '_InnerFocus_3_x
        '
        Me._InnerFocus_3_x.Name = "_InnerFocus_3_x"
        Me._InnerFocus_3_x.Size = New System.Drawing.Size(32, 19)
        '
        '_KinkyoriHosei_2_X
        '
        Me._KinkyoriHosei_2_X.Name = "_KinkyoriHosei_2_X"
        Me._KinkyoriHosei_2_X.Size = New System.Drawing.Size(32, 19)
        '
        'MenuZenKuri_x
        '
        Me.MenuZenKuri_x.Name = "MenuZenKuri_x"
        Me.MenuZenKuri_x.Size = New System.Drawing.Size(32, 19)
        '
        'MenuMaeKuri_x
        '
        Me.MenuMaeKuri_x.Name = "MenuMaeKuri_x"
        Me.MenuMaeKuri_x.Size = New System.Drawing.Size(32, 19)
        '
        '_Memocho_8
        '
        Me.Memocho.SetIndex(Me._Memocho_8, CType(8, Short))
        Me._Memocho_8.Name = "_Memocho_8"
        Me._Memocho_8.Size = New System.Drawing.Size(256, 26)
        Me._Memocho_8.Text = "メモ帳..."
        '
        '_Menu_End_9
        '
        Me.Menu_End.SetIndex(Me._Menu_End_9, CType(9, Short))
        Me._Menu_End_9.Name = "_Menu_End_9"
        Me._Menu_End_9.Size = New System.Drawing.Size(256, 26)
        Me._Menu_End_9.Text = "終了"
        '
        '_Menu_File_0
        '
        Me._Menu_File_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Menu_New_Lens_12, Me._Menu_Open_Lens_32, Me._Menu_Wsave_4, Me._HozonWithNamae_5, Me.Sep1, Me.PrinSet, Me._SysDefault_6, Me.Sep2, Me._Dentaku_7, Me._Memocho_8, Me.Sep3, Me._Menu_End_9})
        Me.Menu_File.SetIndex(Me._Menu_File_0, CType(0, Short))
        Me._Menu_File_0.Name = "_Menu_File_0"
        Me._Menu_File_0.Size = New System.Drawing.Size(81, 20)
        Me._Menu_File_0.Text = "ファイル(&F)"
        '
        '_Menu_New_Lens_12
        '
        Me.Menu_New_Lens.SetIndex(Me._Menu_New_Lens_12, CType(12, Short))
        Me._Menu_New_Lens_12.Name = "_Menu_New_Lens_12"
        Me._Menu_New_Lens_12.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me._Menu_New_Lens_12.Size = New System.Drawing.Size(256, 26)
        Me._Menu_New_Lens_12.Text = "新規レンズデータ..."
        '
        '_Menu_Open_Lens_32
        '
        Me.Menu_Open_Lens.SetIndex(Me._Menu_Open_Lens_32, CType(32, Short))
        Me._Menu_Open_Lens_32.Name = "_Menu_Open_Lens_32"
        Me._Menu_Open_Lens_32.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me._Menu_Open_Lens_32.Size = New System.Drawing.Size(256, 26)
        Me._Menu_Open_Lens_32.Text = "レンズファイルを開く..."
        '
        '_Menu_Wsave_4
        '
        Me.Menu_Wsave.SetIndex(Me._Menu_Wsave_4, CType(4, Short))
        Me._Menu_Wsave_4.Name = "_Menu_Wsave_4"
        Me._Menu_Wsave_4.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._Menu_Wsave_4.Size = New System.Drawing.Size(256, 26)
        Me._Menu_Wsave_4.Text = "上書き保存"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(253, 6)
        '
        'PrinSet
        '
        Me.PrinSet.Name = "PrinSet"
        Me.PrinSet.Size = New System.Drawing.Size(256, 26)
        Me.PrinSet.Text = "印刷設定"
        Me.PrinSet.Visible = False
        '
        '_SysDefault_6
        '
        Me.SysDefault.SetIndex(Me._SysDefault_6, CType(6, Short))
        Me._SysDefault_6.Name = "_SysDefault_6"
        Me._SysDefault_6.Size = New System.Drawing.Size(256, 26)
        Me._SysDefault_6.Text = "システム設定..."
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Size = New System.Drawing.Size(253, 6)
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Size = New System.Drawing.Size(253, 6)
        '
        '_Menu_Zoom_0
        '
        Me._Menu_Zoom_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.G2MugenTansaku, Me._G2tansaku_5, Me.G3Tansaku, Me._G4Tansaku_6, Me.G4Cam})
        Me.Menu_Zoom.SetIndex(Me._Menu_Zoom_0, CType(0, Short))
        Me._Menu_Zoom_0.Name = "_Menu_Zoom_0"
        Me._Menu_Zoom_0.Size = New System.Drawing.Size(105, 20)
        Me._Menu_Zoom_0.Text = "ズーム位置(&Z)"
        Me._Menu_Zoom_0.Visible = False
        '
        'G2MugenTansaku
        '
        Me.G2MugenTansaku.Name = "G2MugenTansaku"
        Me.G2MugenTansaku.Size = New System.Drawing.Size(224, 26)
        Me.G2MugenTansaku.Text = "２群探索..."
        '
        'G3Tansaku
        '
        Me.G3Tansaku.Name = "G3Tansaku"
        Me.G3Tansaku.Size = New System.Drawing.Size(224, 26)
        Me.G3Tansaku.Text = "３群探索..."
        '
        'G4Cam
        '
        Me.G4Cam.Name = "G4Cam"
        Me.G4Cam.Size = New System.Drawing.Size(224, 26)
        Me.G4Cam.Text = "4群カム設計"
        Me.G4Cam.Visible = False
        '
        '_SplineFit_0
        '
        Me.SplineFit.SetIndex(Me._SplineFit_0, CType(0, Short))
        Me._SplineFit_0.Name = "_SplineFit_0"
        Me._SplineFit_0.Size = New System.Drawing.Size(172, 26)
        Me._SplineFit_0.Text = "スプライン補間"
        '
        'MainMenu1
        '
        Me.MainMenu1.AllowItemReorder = True
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Menu_File_0, Me.MenuEdit, Me.Evaluation, Me.Optim, Me.Tools, Me._Menu_Zoom_0, Me.Fitting, Me._Help_0})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(1238, 24)
        Me.MainMenu1.TabIndex = 24
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParaSetOpen, Me.GeneralCond, Me.Sep11, Me.DrawCondition, Me.DrawOption, Me.AbeScale, Me.Seo1, Me.MenuEditIns, Me.MenuEditDel, Me.MenuEditCopy, Me.MenuEditCut, Me.MenuEditPaste, Me.Sep21, Me.NenuSetMag, Me.Scaling, Me.Sep22, Me.ReferCatalog, Me.MyCtlgSave})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Size = New System.Drawing.Size(72, 20)
        Me.MenuEdit.Text = "編集(&E）"
        '
        'ParaSetOpen
        '
        Me.ParaSetOpen.Name = "ParaSetOpen"
        Me.ParaSetOpen.Size = New System.Drawing.Size(244, 26)
        Me.ParaSetOpen.Text = "近軸条件の設定..."
        '
        'GeneralCond
        '
        Me.GeneralCond.Name = "GeneralCond"
        Me.GeneralCond.Size = New System.Drawing.Size(244, 26)
        Me.GeneralCond.Text = "評価条件の設定..."
        '
        'Sep11
        '
        Me.Sep11.Name = "Sep11"
        Me.Sep11.Size = New System.Drawing.Size(241, 6)
        '
        'DrawCondition
        '
        Me.DrawCondition.Name = "DrawCondition"
        Me.DrawCondition.Size = New System.Drawing.Size(244, 26)
        Me.DrawCondition.Text = "光路図描画光線の設定..."
        '
        'DrawOption
        '
        Me.DrawOption.Name = "DrawOption"
        Me.DrawOption.Size = New System.Drawing.Size(244, 26)
        Me.DrawOption.Text = "光路図描画条件の設定"
        '
        'AbeScale
        '
        Me.AbeScale.Name = "AbeScale"
        Me.AbeScale.Size = New System.Drawing.Size(244, 26)
        Me.AbeScale.Text = "評価グラフスケールの設定"
        '
        'Seo1
        '
        Me.Seo1.Name = "Seo1"
        Me.Seo1.Size = New System.Drawing.Size(241, 6)
        '
        'MenuEditIns
        '
        Me.MenuEditIns.Name = "MenuEditIns"
        Me.MenuEditIns.Size = New System.Drawing.Size(244, 26)
        Me.MenuEditIns.Text = "行の挿入"
        Me.MenuEditIns.Visible = False
        '
        'MenuEditDel
        '
        Me.MenuEditDel.Name = "MenuEditDel"
        Me.MenuEditDel.Size = New System.Drawing.Size(244, 26)
        Me.MenuEditDel.Text = "行の削除"
        Me.MenuEditDel.Visible = False
        '
        'MenuEditCopy
        '
        Me.MenuEditCopy.Name = "MenuEditCopy"
        Me.MenuEditCopy.Size = New System.Drawing.Size(244, 26)
        Me.MenuEditCopy.Text = "行の複写"
        Me.MenuEditCopy.Visible = False
        '
        'MenuEditCut
        '
        Me.MenuEditCut.Name = "MenuEditCut"
        Me.MenuEditCut.Size = New System.Drawing.Size(244, 26)
        Me.MenuEditCut.Text = "行の切取り"
        Me.MenuEditCut.Visible = False
        '
        'MenuEditPaste
        '
        Me.MenuEditPaste.Name = "MenuEditPaste"
        Me.MenuEditPaste.Size = New System.Drawing.Size(244, 26)
        Me.MenuEditPaste.Text = "行の貼付け"
        Me.MenuEditPaste.Visible = False
        '
        'Sep21
        '
        Me.Sep21.Name = "Sep21"
        Me.Sep21.Size = New System.Drawing.Size(241, 6)
        '
        'NenuSetMag
        '
        Me.NenuSetMag.Name = "NenuSetMag"
        Me.NenuSetMag.Size = New System.Drawing.Size(244, 26)
        Me.NenuSetMag.Text = "近軸横倍率指定..."
        Me.NenuSetMag.Visible = False
        '
        'Scaling
        '
        Me.Scaling.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EflScaling, Me.FactorScaling})
        Me.Scaling.Name = "Scaling"
        Me.Scaling.Size = New System.Drawing.Size(244, 26)
        Me.Scaling.Text = "レンズスケーリング"
        '
        'EflScaling
        '
        Me.EflScaling.Name = "EflScaling"
        Me.EflScaling.Size = New System.Drawing.Size(224, 26)
        Me.EflScaling.Text = "焦点距離スケーリング..."
        '
        'FactorScaling
        '
        Me.FactorScaling.Name = "FactorScaling"
        Me.FactorScaling.Size = New System.Drawing.Size(224, 26)
        Me.FactorScaling.Text = "定率スケーリング..."
        '
        'Sep22
        '
        Me.Sep22.Name = "Sep22"
        Me.Sep22.Size = New System.Drawing.Size(241, 6)
        '
        'ReferCatalog
        '
        Me.ReferCatalog.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyCatalog, Me.SchottCtlg, Me.HOYActlg, Me.OHARActlg, Me.HIKARIctlg, Me.SumitaCtlg})
        Me.ReferCatalog.Name = "ReferCatalog"
        Me.ReferCatalog.Size = New System.Drawing.Size(244, 26)
        Me.ReferCatalog.Text = "硝材カタログ参照"
        '
        'MyCatalog
        '
        Me.MyCatalog.Name = "MyCatalog"
        Me.MyCatalog.Size = New System.Drawing.Size(159, 26)
        Me.MyCatalog.Text = "Myカタログ..."
        '
        'SchottCtlg
        '
        Me.SchottCtlg.Name = "SchottCtlg"
        Me.SchottCtlg.Size = New System.Drawing.Size(159, 26)
        Me.SchottCtlg.Text = "Schott..."
        '
        'HOYActlg
        '
        Me.HOYActlg.Name = "HOYActlg"
        Me.HOYActlg.Size = New System.Drawing.Size(159, 26)
        Me.HOYActlg.Text = "HOYA..."
        '
        'OHARActlg
        '
        Me.OHARActlg.Name = "OHARActlg"
        Me.OHARActlg.Size = New System.Drawing.Size(159, 26)
        Me.OHARActlg.Text = "OHARA..."
        '
        'HIKARIctlg
        '
        Me.HIKARIctlg.Name = "HIKARIctlg"
        Me.HIKARIctlg.Size = New System.Drawing.Size(159, 26)
        Me.HIKARIctlg.Text = "HIKARI..."
        '
        'SumitaCtlg
        '
        Me.SumitaCtlg.Name = "SumitaCtlg"
        Me.SumitaCtlg.Size = New System.Drawing.Size(159, 26)
        Me.SumitaCtlg.Text = "Sumita..."
        '
        'MyCtlgSave
        '
        Me.MyCtlgSave.Name = "MyCtlgSave"
        Me.MyCtlgSave.Size = New System.Drawing.Size(120, 22)
        Me.MyCtlgSave.Text = "Myカタログへ追加"
        '
        'Evaluation
        '
        Me.Evaluation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParaxialTrace, Me.Seidel3abe, Me.RayTrace, Me.CalcRayAbe, Me.OPDmap, Me.SingleSpot, Me.MultipleSpot, Me.PSF, Me.EvalGeoImage, Me.EvalForDifImage, Me.MultiMTF})
        Me.Evaluation.Name = "Evaluation"
        Me.Evaluation.Size = New System.Drawing.Size(100, 20)
        Me.Evaluation.Text = "性能評価(&V)"
        '
        'ParaxialTrace
        '
        Me.ParaxialTrace.Name = "ParaxialTrace"
        Me.ParaxialTrace.Size = New System.Drawing.Size(237, 26)
        Me.ParaxialTrace.Text = "近軸特性"
        '
        'Seidel3abe
        '
        Me.Seidel3abe.Name = "Seidel3abe"
        Me.Seidel3abe.Size = New System.Drawing.Size(237, 26)
        Me.Seidel3abe.Text = "三次収差係数"
        '
        'RayTrace
        '
        Me.RayTrace.Name = "RayTrace"
        Me.RayTrace.Size = New System.Drawing.Size(237, 26)
        Me.RayTrace.Text = "光線追跡..."
        '
        'CalcRayAbe
        '
        Me.CalcRayAbe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RayAbeForObj, Me.RayAbeForObjGraph, Me.LongiAbe, Me.RayAbePlotCond})
        Me.CalcRayAbe.Name = "CalcRayAbe"
        Me.CalcRayAbe.Size = New System.Drawing.Size(237, 26)
        Me.CalcRayAbe.Text = "光線収差"
        '
        'RayAbeForObj
        '
        Me.RayAbeForObj.Name = "RayAbeForObj"
        Me.RayAbeForObj.Size = New System.Drawing.Size(311, 26)
        Me.RayAbeForObj.Text = "指定物体高の収差(数値表示)..."
        '
        'RayAbeForObjGraph
        '
        Me.RayAbeForObjGraph.Name = "RayAbeForObjGraph"
        Me.RayAbeForObjGraph.Size = New System.Drawing.Size(311, 26)
        Me.RayAbeForObjGraph.Text = "横収差（グラフ表示）..."
        '
        'LongiAbe
        '
        Me.LongiAbe.Name = "LongiAbe"
        Me.LongiAbe.Size = New System.Drawing.Size(311, 26)
        Me.LongiAbe.Text = "縦収差・主光線収差（数値・グラフ）..."
        '
        'RayAbePlotCond
        '
        Me.RayAbePlotCond.Name = "RayAbePlotCond"
        Me.RayAbePlotCond.Size = New System.Drawing.Size(311, 26)
        Me.RayAbePlotCond.Text = "収差図スケール設定..."
        Me.RayAbePlotCond.Visible = False
        '
        'OPDmap
        '
        Me.OPDmap.Name = "OPDmap"
        Me.OPDmap.Size = New System.Drawing.Size(237, 26)
        Me.OPDmap.Text = "波面収差マップ..."
        '
        'SingleSpot
        '
        Me.SingleSpot.Name = "SingleSpot"
        Me.SingleSpot.Size = New System.Drawing.Size(237, 26)
        Me.SingleSpot.Text = "スポットダイアグラム..."
        '
        'MultipleSpot
        '
        Me.MultipleSpot.Name = "MultipleSpot"
        Me.MultipleSpot.Size = New System.Drawing.Size(237, 26)
        Me.MultipleSpot.Text = "複数スポットダイアグラム..."
        '
        'PSF
        '
        Me.PSF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Fft_Psf, Me.Direct_Psf})
        Me.PSF.Name = "PSF"
        Me.PSF.Size = New System.Drawing.Size(237, 26)
        Me.PSF.Text = "点像強度分布"
        '
        'Fft_Psf
        '
        Me.Fft_Psf.Name = "Fft_Psf"
        Me.Fft_Psf.Size = New System.Drawing.Size(179, 26)
        Me.Fft_Psf.Text = "FFT PSF"
        '
        'Direct_Psf
        '
        Me.Direct_Psf.Name = "Direct_Psf"
        Me.Direct_Psf.Size = New System.Drawing.Size(179, 26)
        Me.Direct_Psf.Text = "直接積分 PSF"
        '
        'EvalGeoImage
        '
        Me.EvalGeoImage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpotDiagram, Me.SpotMulti, Me.GMTF})
        Me.EvalGeoImage.Name = "EvalGeoImage"
        Me.EvalGeoImage.Size = New System.Drawing.Size(237, 26)
        Me.EvalGeoImage.Text = "幾何光学的像評価"
        Me.EvalGeoImage.Visible = False
        '
        'SpotDiagram
        '
        Me.SpotDiagram.Name = "SpotDiagram"
        Me.SpotDiagram.Size = New System.Drawing.Size(237, 26)
        Me.SpotDiagram.Text = "スポットダイアグラム..."
        '
        'SpotMulti
        '
        Me.SpotMulti.Name = "SpotMulti"
        Me.SpotMulti.Size = New System.Drawing.Size(237, 26)
        Me.SpotMulti.Text = "複数スポットダイアグラム..."
        '
        'GMTF
        '
        Me.GMTF.Name = "GMTF"
        Me.GMTF.Size = New System.Drawing.Size(237, 26)
        Me.GMTF.Text = "幾何光学的MTF..."
        '
        'EvalForDifImage
        '
        Me.EvalForDifImage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PSPKirchhoff, Me.DMTFkirchhoff, Me.PSPfft, Me.DMTFfft})
        Me.EvalForDifImage.Name = "EvalForDifImage"
        Me.EvalForDifImage.Size = New System.Drawing.Size(237, 26)
        Me.EvalForDifImage.Text = "波動光学的像評価"
        Me.EvalForDifImage.Visible = False
        '
        'PSPKirchhoff
        '
        Me.PSPKirchhoff.Enabled = False
        Me.PSPKirchhoff.Name = "PSPKirchhoff"
        Me.PSPKirchhoff.Size = New System.Drawing.Size(260, 26)
        Me.PSPKirchhoff.Text = "点像強度分布(Kirchhoff)"
        Me.PSPKirchhoff.Visible = False
        '
        'DMTFkirchhoff
        '
        Me.DMTFkirchhoff.Enabled = False
        Me.DMTFkirchhoff.Name = "DMTFkirchhoff"
        Me.DMTFkirchhoff.Size = New System.Drawing.Size(260, 26)
        Me.DMTFkirchhoff.Text = "波動光学的MTF(Kirchhoff)"
        Me.DMTFkirchhoff.Visible = False
        '
        'PSPfft
        '
        Me.PSPfft.Name = "PSPfft"
        Me.PSPfft.Size = New System.Drawing.Size(260, 26)
        Me.PSPfft.Text = "点像強度分布..."
        '
        'DMTFfft
        '
        Me.DMTFfft.Name = "DMTFfft"
        Me.DMTFfft.Size = New System.Drawing.Size(260, 26)
        Me.DMTFfft.Text = "波動光学的MTF..."
        '
        'MultiMTF
        '
        Me.MultiMTF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FFT_Mtf, Me.Direct_Mtf})
        Me.MultiMTF.Name = "MultiMTF"
        Me.MultiMTF.Size = New System.Drawing.Size(237, 26)
        Me.MultiMTF.Text = "MTF"
        '
        'FFT_Mtf
        '
        Me.FFT_Mtf.Name = "FFT_Mtf"
        Me.FFT_Mtf.Size = New System.Drawing.Size(181, 26)
        Me.FFT_Mtf.Text = "FFT MTF"
        '
        'Direct_Mtf
        '
        Me.Direct_Mtf.Name = "Direct_Mtf"
        Me.Direct_Mtf.Size = New System.Drawing.Size(181, 26)
        Me.Direct_Mtf.Text = "直接積分 MTF"
        '
        'Optim
        '
        Me.Optim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVariables, Me.MenuVigSet, Me.MenuOperands, Me.MenuDlsOptim, Me.MenuGE_DLS, Me.MenuNMsimplexOptim, Me.MenuGE_NMS})
        Me.Optim.Name = "Optim"
        Me.Optim.Size = New System.Drawing.Size(102, 20)
        Me.Optim.Text = "自動補正(&O)"
        '
        'MenuVariables
        '
        Me.MenuVariables.Name = "MenuVariables"
        Me.MenuVariables.Size = New System.Drawing.Size(251, 26)
        Me.MenuVariables.Text = "変数設定..."
        '
        'MenuVigSet
        '
        Me.MenuVigSet.Name = "MenuVigSet"
        Me.MenuVigSet.Size = New System.Drawing.Size(251, 26)
        Me.MenuVigSet.Text = "ビネッティング設定..."
        Me.MenuVigSet.Visible = False
        '
        'MenuOperands
        '
        Me.MenuOperands.Name = "MenuOperands"
        Me.MenuOperands.Size = New System.Drawing.Size(251, 26)
        Me.MenuOperands.Text = "評価関数設定..."
        '
        'MenuDlsOptim
        '
        Me.MenuDlsOptim.Name = "MenuDlsOptim"
        Me.MenuDlsOptim.Size = New System.Drawing.Size(251, 26)
        Me.MenuDlsOptim.Text = "DLS実行設定..."
        '
        'MenuGE_DLS
        '
        Me.MenuGE_DLS.Name = "MenuGE_DLS"
        Me.MenuGE_DLS.Size = New System.Drawing.Size(251, 26)
        Me.MenuGE_DLS.Text = "Global Explorer実行設定..."
        '
        'MenuNMsimplexOptim
        '
        Me.MenuNMsimplexOptim.Name = "MenuNMsimplexOptim"
        Me.MenuNMsimplexOptim.Size = New System.Drawing.Size(251, 26)
        Me.MenuNMsimplexOptim.Text = "Simplex実行設定..."
        '
        'MenuGE_NMS
        '
        Me.MenuGE_NMS.Name = "MenuGE_NMS"
        Me.MenuGE_NMS.Size = New System.Drawing.Size(251, 26)
        Me.MenuGE_NMS.Text = "Global EXplorer(Simplex)"
        '
        'Tools
        '
        Me.Tools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSag, Me._BubunLens_1, Me._KinkyoriHosei_2, Me.Mnu_GraphReport})
        Me.Tools.Name = "Tools"
        Me.Tools.Size = New System.Drawing.Size(78, 20)
        Me.Tools.Text = "ツール(&T）"
        '
        'MenuSag
        '
        Me.MenuSag.Name = "MenuSag"
        Me.MenuSag.Size = New System.Drawing.Size(224, 26)
        Me.MenuSag.Text = "サグ計算..."
        '
        '_BubunLens_1
        '
        Me._BubunLens_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BubunTmag, Me.BubunObj, Me.BubunBack, Me.BubunOid, Me.ToolStripSeparator1, Me.BubunAllUnit})
        Me._BubunLens_1.Name = "_BubunLens_1"
        Me._BubunLens_1.Size = New System.Drawing.Size(224, 26)
        Me._BubunLens_1.Text = "部分解析"
        '
        'BubunTmag
        '
        Me.BubunTmag.Name = "BubunTmag"
        Me.BubunTmag.Size = New System.Drawing.Size(202, 26)
        Me.BubunTmag.Text = "近軸横倍率指定..."
        '
        'BubunObj
        '
        Me.BubunObj.Name = "BubunObj"
        Me.BubunObj.Size = New System.Drawing.Size(202, 26)
        Me.BubunObj.Text = "物体距離指定..."
        '
        'BubunBack
        '
        Me.BubunBack.Name = "BubunBack"
        Me.BubunBack.Size = New System.Drawing.Size(202, 26)
        Me.BubunBack.Text = "像点距離指定..."
        '
        'BubunOid
        '
        Me.BubunOid.Name = "BubunOid"
        Me.BubunOid.Size = New System.Drawing.Size(202, 26)
        Me.BubunOid.Text = "物像間距離指定..."
        Me.BubunOid.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(199, 6)
        '
        'BubunAllUnit
        '
        Me.BubunAllUnit.Name = "BubunAllUnit"
        Me.BubunAllUnit.Size = New System.Drawing.Size(202, 26)
        Me.BubunAllUnit.Text = "全レンズ単位"
        '
        '_KinkyoriHosei_2
        '
        Me._KinkyoriHosei_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMaeKuri, Me.MenuZenKuri, Me._InnerFocus_3})
        Me._KinkyoriHosei_2.Name = "_KinkyoriHosei_2"
        Me._KinkyoriHosei_2.Size = New System.Drawing.Size(224, 26)
        Me._KinkyoriHosei_2.Text = "近距離補正"
        '
        'MenuMaeKuri
        '
        Me.MenuMaeKuri.Name = "MenuMaeKuri"
        Me.MenuMaeKuri.Size = New System.Drawing.Size(177, 26)
        Me.MenuMaeKuri.Text = "前玉繰り出し..."
        '
        'MenuZenKuri
        '
        Me.MenuZenKuri.Name = "MenuZenKuri"
        Me.MenuZenKuri.Size = New System.Drawing.Size(177, 26)
        Me.MenuZenKuri.Text = "全体繰り出し..."
        '
        '_InnerFocus_3
        '
        Me._InnerFocus_3.Name = "_InnerFocus_3"
        Me._InnerFocus_3.Size = New System.Drawing.Size(177, 26)
        Me._InnerFocus_3.Text = "内部移動..."
        '
        'Mnu_GraphReport
        '
        Me.Mnu_GraphReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mnu_GraphFanSpd, Me.Mnu_GraphSpdMtf, Me.Mnu_GraphFanMtf})
        Me.Mnu_GraphReport.Name = "Mnu_GraphReport"
        Me.Mnu_GraphReport.Size = New System.Drawing.Size(224, 26)
        Me.Mnu_GraphReport.Text = "一覧グラフ"
        '
        'Mnu_GraphFanSpd
        '
        Me.Mnu_GraphFanSpd.Name = "Mnu_GraphFanSpd"
        Me.Mnu_GraphFanSpd.Size = New System.Drawing.Size(238, 26)
        Me.Mnu_GraphFanSpd.Text = "様式A（FAN/SPD付加）"
        '
        'Mnu_GraphSpdMtf
        '
        Me.Mnu_GraphSpdMtf.Name = "Mnu_GraphSpdMtf"
        Me.Mnu_GraphSpdMtf.Size = New System.Drawing.Size(238, 26)
        Me.Mnu_GraphSpdMtf.Text = "様式B（SPD/MTF付加）"
        '
        'Mnu_GraphFanMtf
        '
        Me.Mnu_GraphFanMtf.Name = "Mnu_GraphFanMtf"
        Me.Mnu_GraphFanMtf.Size = New System.Drawing.Size(238, 26)
        Me.Mnu_GraphFanMtf.Text = "様式C（FAN/MTF付加）"
        '
        'Fitting
        '
        Me.Fitting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._FitMenu_1, Me._SplineFit_0})
        Me.Fitting.Name = "Fitting"
        Me.Fitting.Size = New System.Drawing.Size(109, 20)
        Me.Fitting.Text = "フィッティング(&T)"
        Me.Fitting.Visible = False
        '
        'MnuShape
        '
        Me.MnuShape.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuShape.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCvSolve, Me.PikShape, Me.PikShapeNegative})
        Me.MnuShape.Name = "MnuCA"
        Me.MnuShape.Size = New System.Drawing.Size(208, 70)
        Me.MnuShape.Text = "面形状ｵﾌﾟｼｮﾝ指定"
        '
        'MnuCvSolve
        '
        Me.MnuCvSolve.Name = "MnuCvSolve"
        Me.MnuCvSolve.Size = New System.Drawing.Size(207, 22)
        Me.MnuCvSolve.Text = "曲率（半径）ソルブ"
        '
        'PikShape
        '
        Me.PikShape.Name = "PikShape"
        Me.PikShape.Size = New System.Drawing.Size(207, 22)
        Me.PikShape.Text = "面形状の正ピックアップ"
        '
        'PikShapeNegative
        '
        Me.PikShapeNegative.Name = "PikShapeNegative"
        Me.PikShapeNegative.Size = New System.Drawing.Size(207, 22)
        Me.PikShapeNegative.Text = "面形状の負ピックアップ"
        '
        'MnuThick
        '
        Me.MnuThick.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuThick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuThSolve, Me.PikTh, Me.PikThNegative})
        Me.MnuThick.Name = "ContextMenuStrip1"
        Me.MnuThick.Size = New System.Drawing.Size(208, 70)
        Me.MnuThick.Text = "面間隔指定"
        '
        'MnuThSolve
        '
        Me.MnuThSolve.Name = "MnuThSolve"
        Me.MnuThSolve.Size = New System.Drawing.Size(207, 22)
        Me.MnuThSolve.Text = "面間隔ソルブ"
        '
        'PikTh
        '
        Me.PikTh.Name = "PikTh"
        Me.PikTh.Size = New System.Drawing.Size(207, 22)
        Me.PikTh.Text = "面間隔の正ピックアップ"
        '
        'PikThNegative
        '
        Me.PikThNegative.Name = "PikThNegative"
        Me.PikThNegative.Size = New System.Drawing.Size(207, 22)
        Me.PikThNegative.Text = "面間隔の負ピックアップ"
        '
        'MnuIndex
        '
        Me.MnuIndex.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuIndex.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PikRN, Me.PikRNnegative, Me.NxAbbe})
        Me.MnuIndex.Name = "MnuIndex"
        Me.MnuIndex.Size = New System.Drawing.Size(208, 70)
        Me.MnuIndex.Text = "屈折率ｵﾌﾟｼｮﾝ指定"
        '
        'PikRN
        '
        Me.PikRN.Name = "PikRN"
        Me.PikRN.Size = New System.Drawing.Size(207, 22)
        Me.PikRN.Text = "硝材のピックアップ"
        '
        'PikRNnegative
        '
        Me.PikRNnegative.Name = "PikRNnegative"
        Me.PikRNnegative.Size = New System.Drawing.Size(207, 22)
        Me.PikRNnegative.Text = "屈折率の負ピックアップ"
        Me.PikRNnegative.Visible = False
        '
        'NxAbbe
        '
        Me.NxAbbe.Name = "NxAbbe"
        Me.NxAbbe.Size = New System.Drawing.Size(207, 22)
        Me.NxAbbe.Text = "アッベ数指定"
        Me.NxAbbe.Visible = False
        '
        'MnuSP
        '
        Me.MnuSP.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuSP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Aspheric, Me.Obstruct, Me.DAT})
        Me.MnuSP.Name = "ContextMenuStrip1"
        Me.MnuSP.Size = New System.Drawing.Size(120, 70)
        Me.MnuSP.Text = "付加データ"
        '
        'Aspheric
        '
        Me.Aspheric.Name = "Aspheric"
        Me.Aspheric.Size = New System.Drawing.Size(119, 22)
        Me.Aspheric.Text = "非球面"
        '
        'Obstruct
        '
        Me.Obstruct.Name = "Obstruct"
        Me.Obstruct.Size = New System.Drawing.Size(119, 22)
        Me.Obstruct.Text = "遮蔽"
        '
        'DAT
        '
        Me.DAT.Name = "DAT"
        Me.DAT.Size = New System.Drawing.Size(119, 22)
        Me.DAT.Text = "偏芯"
        Me.DAT.Visible = False
        '
        'MnuCA
        '
        Me.MnuCA.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuCA.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectON, Me.SelectOFF})
        Me.MnuCA.Name = "MnuThick"
        Me.MnuCA.Size = New System.Drawing.Size(181, 48)
        Me.MnuCA.Text = "有効径チェック"
        '
        'SelectON
        '
        Me.SelectON.Name = "SelectON"
        Me.SelectON.Size = New System.Drawing.Size(180, 22)
        Me.SelectON.Text = "有効径チェックOn"
        '
        'SelectOFF
        '
        Me.SelectOFF.Name = "SelectOFF"
        Me.SelectOFF.Size = New System.Drawing.Size(180, 22)
        Me.SelectOFF.Text = "有効径チェックOff"
        '
        'Lens
        '
        Me.Lens.AllowUserToAddRows = False
        Me.Lens.AllowUserToDeleteRows = False
        Me.Lens.AllowUserToResizeColumns = False
        Me.Lens.AllowUserToResizeRows = False
        Me.Lens.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Lens.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.Lens.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.Lens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Lens.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Lens.Location = New System.Drawing.Point(0, 140)
        Me.Lens.Name = "Lens"
        Me.Lens.RowHeadersWidth = 51
        Me.Lens.RowTemplate.Height = 24
        Me.Lens.Size = New System.Drawing.Size(275, 190)
        Me.Lens.TabIndex = 7
        Me.Lens.Visible = False
        '
        'MnuShapeSolve
        '
        Me.MnuShapeSolve.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuShapeSolve.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCV1Solve})
        Me.MnuShapeSolve.Name = "MnuShapeSolve"
        Me.MnuShapeSolve.Size = New System.Drawing.Size(224, 26)
        Me.MnuShapeSolve.Text = "面形状のソルブ指定"
        '
        'MnuCV1Solve
        '
        Me.MnuCV1Solve.Name = "MnuCV1Solve"
        Me.MnuCV1Solve.Size = New System.Drawing.Size(223, 22)
        Me.MnuCV1Solve.Text = "曲率(半径）のソルブ指定"
        '
        'MnuThicSolve
        '
        Me.MnuThicSolve.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MnuThicSolve.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuThic1Solve})
        Me.MnuThicSolve.Name = "MnuThicSolve"
        Me.MnuThicSolve.Size = New System.Drawing.Size(196, 26)
        Me.MnuThicSolve.Text = "面間隔の指定"
        '
        'MnuThic1Solve
        '
        Me.MnuThic1Solve.Name = "MnuThic1Solve"
        Me.MnuThic1Solve.Size = New System.Drawing.Size(195, 22)
        Me.MnuThic1Solve.Text = "面間隔のソルブ指定"
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "OpenFileDialog1"
        '
        'PrimeWavLenLabel
        '
        Me.PrimeWavLenLabel.BackColor = System.Drawing.SystemColors.Window
        Me.PrimeWavLenLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrimeWavLenLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PrimeWavLenLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrimeWavLenLabel.Location = New System.Drawing.Point(358, 111)
        Me.PrimeWavLenLabel.Name = "PrimeWavLenLabel"
        Me.PrimeWavLenLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrimeWavLenLabel.Size = New System.Drawing.Size(148, 21)
        Me.PrimeWavLenLabel.TabIndex = 25
        Me.PrimeWavLenLabel.Text = "主波長(Microns)"
        '
        'PrimeWavLenBox
        '
        Me.PrimeWavLenBox.AcceptsReturn = True
        Me.PrimeWavLenBox.BackColor = System.Drawing.SystemColors.Window
        Me.PrimeWavLenBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PrimeWavLenBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrimeWavLenBox.Enabled = False
        Me.PrimeWavLenBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PrimeWavLenBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrimeWavLenBox.Location = New System.Drawing.Point(512, 111)
        Me.PrimeWavLenBox.MaxLength = 0
        Me.PrimeWavLenBox.Name = "PrimeWavLenBox"
        Me.PrimeWavLenBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrimeWavLenBox.Size = New System.Drawing.Size(104, 15)
        Me.PrimeWavLenBox.TabIndex = 26
        Me.PrimeWavLenBox.TabStop = False
        Me.PrimeWavLenBox.Text = "Text1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 17)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'ParaxLabel
        '
        Me.ParaxLabel.AutoSize = True
        Me.ParaxLabel.ForeColor = System.Drawing.Color.Red
        Me.ParaxLabel.Location = New System.Drawing.Point(12, 98)
        Me.ParaxLabel.Name = "ParaxLabel"
        Me.ParaxLabel.Size = New System.Drawing.Size(98, 17)
        Me.ParaxLabel.TabIndex = 28
        Me.ParaxLabel.Text = "ParaxLabel"
        Me.ParaxLabel.Visible = False
        '
        'MIVIRO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1238, 460)
        Me.Controls.Add(Me.ParaxLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PrimeWavLenBox)
        Me.Controls.Add(Me.PrimeWavLenLabel)
        Me.Controls.Add(Me.LensListButton)
        Me.Controls.Add(Me.TraButton)
        Me.Controls.Add(Me.LensDrawButton)
        Me.Controls.Add(Me.EditCut)
        Me.Controls.Add(Me.EditPaste)
        Me.Controls.Add(Me.EditCopy)
        Me.Controls.Add(Me.ApertBox)
        Me.Controls.Add(Me.EflBox)
        Me.Controls.Add(Me.EditDel)
        Me.Controls.Add(Me.MagBox)
        Me.Controls.Add(Me.EditIns)
        Me.Controls.Add(Me.EditClose)
        Me.Controls.Add(Me.Kakunin)
        Me.Controls.Add(Me.EditCloseLabel)
        Me.Controls.Add(Me.EditLabel)
        Me.Controls.Add(Me.AspDataName)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.FIELDlabel)
        Me.Controls.Add(Me.EditorComment)
        Me.Controls.Add(Me.APERTlabel)
        Me.Controls.Add(Me.MagLabel)
        Me.Controls.Add(Me.EFLlabel)
        Me.Controls.Add(Me.AspDataLabel)
        Me.Controls.Add(Me.Lens)
        Me.Controls.Add(Me.FieldBox)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(125, 209)
        Me.Name = "MIVIRO"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MIVIRO"
        CType(Me.BubunLens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dentaku, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FitMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.G2tansaku, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.G4MoveA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.G4Tansaku, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Help, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HozonWithNamae, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InnerFocus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KinkyoriHosei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Memocho, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_End, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_File, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_New_Lens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_Open_Lens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_Wsave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Menu_Zoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplineFit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SysDefault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Version, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.MnuShape.ResumeLayout(False)
        Me.MnuThick.ResumeLayout(False)
        Me.MnuIndex.ResumeLayout(False)
        Me.MnuSP.ResumeLayout(False)
        Me.MnuCA.ResumeLayout(False)
        CType(Me.Lens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MnuShapeSolve.ResumeLayout(False)
        Me.MnuThicSolve.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
