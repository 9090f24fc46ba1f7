' Defines the designer half of a Windows Forms window: a picture box, a menu strip of items, and
' VB6-compatibility arrays that group menu items under shared event handlers. It also binds native
' GDI and user32 functions for copying pixels between device contexts and for window activation.
' The constructor runs the base form setup before InitializeComponent builds the controls. Dispose
' releases the designer's component container before the base form frees its own resources.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AspG
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents AspP As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Each VB6-compatibility menu item array raises one event for every item it holds and passes
    ''' that item's index, so a single handler can branch on which entry fired.
    ''' </summary>
    Public WithEvents CenterSect As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents MnuZoom As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents MnuZoomIn As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents MnuZoomOut As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents MnuZoomOutDefault As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents PLdiff As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents PLsame As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents PLscale As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents PlotNumeric As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents Zahyo As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents _PlotNumeric_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _PLsame_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _PLdiff_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _PLscale_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _Zahyo_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents D3MeshControl As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents D3ColorGrad As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents D2ColorMap As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents D2GreyMap As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _CenterSect_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents D3plotControl As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuZoomIn_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuZoomOut_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuZoomOutDefault_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuZoom_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoveRight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoveLeft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoveUp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoveDown As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoveOrigin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMove As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Copy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' BitBlt copies a rectangle of nWidth by nHeight pixels from hdcSrc at (nXSrc, nYSrc) to
    ''' hdcDest at (nXDest, nYDest). It returns False if the copy fails.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll", EntryPoint:="BitBlt")> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function


    Private Declare Function GetForegroundWindow Lib "user32" () As Long

    Private Declare Function SetActiveWindow Lib "USER32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' This is the standard raster operation that writes source pixels over the destination
    ''' unchanged, for use as BitBlt's dwRop.
    ''' </summary>
    Const SRCCOPY As Integer = &HCC0020

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base Form constructor must run before InitializeComponent adds controls and menus to
        ' it.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, not during finalization, so managed
        ' components are released only in that case.
        If Disposing Then
            ' The components field stays Nothing when the designer registered no components, so
            ' the check avoids a null call.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases, so the form's own handle and child controls are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub
End Class
