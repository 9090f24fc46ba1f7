' Declares the fields of a partial Windows Forms form: a tooltip, menu items, separators, labels,
' and two integers with a grid text-editing control. The DesignerGenerated attribute marks it as
' designer-maintained. Fields declared WithEvents can be bound to handlers through Handles clauses
' in any part of the partial class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This field is Public and not WithEvents, so code outside the form can reach it, but its
    ''' events cannot be bound with Handles.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' With WithEvents, assigning a new item to this field moves every Handles-bound handler from
    ''' the old item to the new one.
    ''' </summary>
    Friend WithEvents Fft_Psf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Direct_Psf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _BubunLens_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BubunTmag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BubunObj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _KinkyoriHosei_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZenKuri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMaeKuri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _InnerFocus_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BubunOid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BubunAllUnit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BubunBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_GraphReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_GraphFanSpd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_GraphSpdMtf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_GraphFanMtf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ParaxLabel As System.Windows.Forms.Label
    Friend WithEvents Sep11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AbeScale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Seo1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents G4Cam As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Holds 0 until assigned.
    ''' </summary>
    Private colNo As Integer
    Private rowNo As Integer
    ''' <summary>
    ''' Holds Nothing until assigned. It is not WithEvents, so handlers for this editing control
    ''' have to be attached with AddHandler.
    ''' </summary>
    Private TextEditCtrl As System.Windows.Forms.DataGridViewTextBoxEditingControl
End Class
