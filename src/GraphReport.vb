' Partial Windows Forms class that builds the GraphReport window and declares its menu items, two
' picture boxes, two text boxes and its private drawing state. The constructor runs the designer's
' InitializeComponent, and Dispose releases the designer's component container before the base
' form is torn down. The private fields hold scale and origin values, text buffers, wave and
' amplitude maps, and fixed-size raw-data tables. Win32 PrintWindow and BitBlt are declared for
' capturing window pixels.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base Form must be constructed before InitializeComponent creates child controls and
        ' adds them to it.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so the managed container is
        ' released on that path and left alone during finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, so the base form always releases its own handle and child controls.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents DrawOption As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomIn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomOut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomOutDefault As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoom As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveRight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveLeft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveUp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveDown As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveOrigin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Move_Renamed As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CopyGraph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AddSingleRay As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents UpdateDraw As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToOrig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawQ As System.Windows.Forms.PictureBox
    Friend WithEvents DrawR As System.Windows.Forms.PictureBox
    Friend WithEvents FreeText As System.Windows.Forms.TextBox
    Friend WithEvents ParaxText As System.Windows.Forms.TextBox
    Friend WithEvents AbeScale As System.Windows.Forms.ToolStripMenuItem

#Region " ----- Declarations ----- "

    ''' <summary>
    ''' Same value as SRCCOPY below; the raster operation copies source pixels straight to the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY2 = &HCC0020 ' (DWORD) dest = source

    Dim TempScale As Double
    Dim TempXzero As Double
    Dim TempYzero As Double

    Dim UserText As String
    Dim ParaText As String

    'Graphics Mode
    Dim WaveMap(,) As Double
    Dim AmpMap(,) As Double
    Dim WaveMapTemp(,) As Double
    Dim WorkY() As Double
    Dim WorkX() As Double
    Dim ExitY(,) As Double
    Dim ExitX(,) As Double
    Dim Frequency As Double
    ''' <summary>
    ''' In VB.NET a trailing As applies to every name in the list, so all eight of these are Double.
    ''' </summary>
    Dim RSw, RS, RSC, RSS, RMC, RMS, RM, TotalWgt As Double


    'Storage of the raw data for each draw window
    Dim MtfRS(5, 21), MtfRM(5, 21) As Double
    Dim MtfRMC(5, 21), MtfRMS(5, 21) As Double

    Dim iFrq As Short

    Dim Pic_width As Double
    Dim Pic_height As Double

#End Region

#Region " ----- Copy the GraphReport Window To The Clipboard ----- "

    ''' <summary>
    ''' Asks the window to paint itself into the given device context; IntPtr handles keep the
    ''' declaration correct on both 32-bit and 64-bit processes.
    ''' </summary>
    Private Declare Function PrintWindow Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean

    ''' <summary>
    ''' Copies a width by height block of pixels between two device contexts using the raster
    ''' operation passed in dwRop.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    Private Const SRCCOPY = &HCC0020 ' (DWORD) dest = source

#End Region

#Region " ----- Wavefronts - Variables ----- "

    ''' <summary>
    ''' All three are Short, so values are limited to the range -32768 to 32767.
    ''' </summary>
    Dim iwStart, iwEnd, iWave As Short

#End Region

End Class
