' Holds the state of a Windows Forms window: the designer-built menu items, separators, labels and
' panel, plus counters, fixed-size parallel arrays, bitmaps, a binary writer and many coordinate
' and scratch fields that the rest of the partial class shares. The constructor builds the
' controls through InitializeComponent before any other member can use them. Dispose releases the
' designer's component container only when called with disposing set to True, then always hands
' off to the base Form.
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent creates and lays out the controls; until it runs, every WithEvents field
    ''' below is Nothing, so it must come first in the constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed objects are released only on an explicit Dispose (disposing True); on the
        ' finalizer path those objects may already be collected, so only the base call runs.
        If disposing Then
            ' components stays Nothing when the designer placed no container-owned components on
            ' the form, so this check keeps Dispose from throwing a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so the Form still releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private ignore_rtf As Boolean
    ''' <summary>
    ''' These controls are created and assigned by InitializeComponent; WithEvents lets Handles
    ''' clauses attach event handlers to whatever instance the field holds.
    ''' </summary>
    Friend WithEvents DetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InputDrawingEntitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sbcm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents hcm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents odsl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents olab As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents hlent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAndEraseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveAllDisplayedPointEntitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAllDisplayedCircleEntitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents llab As System.Windows.Forms.Label
    Friend WithEvents plab As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents igarc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents igelli As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents igellic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
#End Region

    Private pre_count As Integer
    Private dxf_tag As String = ""
    Private pbs_tag As String = ""
    Private rect_x As Single
    Private rect_y As Single
    Private rect_w As Single
    Private rect_h As Single
    Private erase_c_count As Integer
    Private erase_l_count As Integer
    Private erase_p_count As Integer
    Private erase_b_count As Integer
    Private error_counta_m As Integer
    Private error_count_l210 As Integer
    Private error_count_i210 As Integer
    Private error_count_arc_1 As Integer
    Private error_count_nest As Integer
    Private total_nlayers As Short = 0
    ''' <summary>
    ''' A VB bound of 12 gives 13 slots, indices 0 to 12, in each of these three parallel arrays; a
    ''' layer name, its Boolean state and its count share one index, and total_nlayers, starting at
    ''' 0, is a separate Short.
    ''' </summary>
    Private nlayers(12) As String
    Private nlayers_stata(12) As Boolean
    Private nlayers_count(12) As Integer
    Friend file_loga(7) As String
    Private pbpref_id As String = "FN12edc009_1"

    Private Const lb_rate As Int16 = 100
    ''' <summary>
    ''' With a second bound of 0 these arrays start as one column (4 by 1 for lipod and lipoka, 2 by
    ''' 1 for lipos); ReDim Preserve can only resize the last dimension, so the column count is the
    ''' one that can change without losing contents.
    ''' </summary>
    Friend lipod(3, 0) As Double
    Friend lipoo_total As Integer = 0
    Friend lip_bounda As Integer
    Friend lipoka(3, 0) As Short
    Friend lipos(1, 0) As Single

    Private Const pa_tot As Int16 = 360
    ''' <summary>
    ''' With pa_tot at 360 this array has 361 rows, indices 0 to 360, each holding two Doubles in
    ''' columns 0 and 1.
    ''' </summary>
    Private preview_plot_array(pa_tot, 1) As Double
    Private nx1 As Single
    Private ny1 As Single
    Private nw1 As Single
    Private nh1 As Single

    Private adv_form As Form
    Friend advice_f As Boolean = False
    Private via As Boolean
    Private dr As Boolean
    Private tota_linez As Integer
    Private tota_circlez As Integer
    Private tota_pointz As Integer
    Private tota_inserts As Integer
    Private tota_c_circlez As Integer
    Private tota_c_pointz As Integer
    Private tota_c_inserts As Integer
    Private notyeti As Boolean = True
    Private dxf_size As Integer
    Private orga_line_l_tot_counta As Integer
    Private orga_line_p_tot_counta As Integer
    Private orga_line_e_tot_counta As Integer
    Private orga_line_a_tot_counta As Integer

    Private orga_circle_c_count As Integer
    Private orga_circle_e_count As Integer
    Private orga_circle_p_count As Integer
    Private orga_point_counta As Integer
    Private orga_blok_counta As Integer

    Private sig(9) As Integer
    Private scroll_rate As Single
    Private moge As Int16 = 1

    Private got_map_x As Double
    Private got_map_y As Double

    Private version As String = "1.08"
    Private load_dxf_filename As String = ""
    Private save_aqf_filename As String = ""
    Private pbx_filename As String = ""

    Private xw As BinaryWriter

    Private m_bit As Bitmap
    Private s_bit As Bitmap

    Friend map_running As Boolean = False
    Friend gp_pen As New Pen(System.Drawing.Color.Black)
    ''' <summary>
    ''' Both identifiers are compile-time Integer constants, so any code comparing against them sees
    ''' fixed values that no instance can change.
    ''' </summary>
    Friend Const aqf_file_id As Integer = 7729011 ' my aqf file signature
    Friend Const psx_file_id As Integer = 8812199
    Friend load_orga_unit As Int16
    Private loopa As Int16
    Friend nuk As ProgressBar
    Friend nuk_w As Integer
    Friend fl_pointer As Integer

    Private gp_short As Int16
    Friend gp_byte As Byte
    Friend gp_integer As Integer
    Friend gp_double As Double
    Friend gp_single As Single
    Private add_rate As Integer
    Private gp_dx_integer1 As Integer
    Private gp_dx_integer2 As Integer
    Private gp_dx_short1 As Int16
    Private gp_dx_byte1 As Byte
    Private bt_flag As Boolean
    Private xti_flag As Boolean
    Private x1_flaga As Boolean
    Private x2_flag As Boolean
    Private y1_flag As Boolean
    Private y2_flag As Boolean
    Private z1_flag As Boolean
    Private z2_flaga As Boolean
    Private z3_flag As Boolean
    Private z4_flag As Boolean
    Private gp_int As Integer
    Private gp_int1 As Integer
    Private gp_int2 As Integer
    Private gp_int3 As Integer
    Private gp_dubar As Double
    Private bti As String
    Private xti As String
    Friend x1 As Double
    Friend x2 As Double
    Friend y1 As Double
    Friend y2 As Double
    Friend x3 As Double
    Friend y3 As Double
    Friend x4 As Double
    Friend x5 As Double
    Friend y4 As Double
    Friend z1 As Double
    Friend z2 As Double
    Friend z3 As Double
    Friend z4 As Double
    Friend sx1 As Single
    Friend sx2 As Single
    Friend sy1 As Single
    Friend sy2 As Single
    ''' <summary>
    ''' The initializer runs when the form is constructed, while sx2 still holds its default 0, so
    ''' last_widdy starts as a boxed Single 0; Single is a value type, so later changes to sx2 do
    ''' not show through last_widdy.
    ''' </summary>
    Friend last_widdy As Object = sx2

    Friend load_map_stat As Boolean

    Friend load_map_x1 As Double
    Friend load_map_x2 As Double
    Friend load_map_y1 As Double
    Friend load_map_y2 As Double

    Friend hold_view_xp As Double
    Friend hold_view_yp As Double
    Friend hold_sview_xp As Double
    Friend hold_sview_yp As Double
    Friend pview_x As Double
    Friend pview_y As Double

    Friend pzoom_rate As Double
    Friend view_xx As Double
    Friend view_yy As Double
    Friend zoom_rrate As Double
    Friend m_gra As Graphics

    Friend hold_view_x As Double
    Friend hold_view_y As Double
    Friend hold_view_x2 As Double
    Friend hold_view_y2 As Double

    Friend midd_x As Single
    Friend midd_y As Single

    Friend org_view_x As Double
    Friend org_view_y As Double

    Friend m_bit_width As Integer
    Friend m_bit_height As Integer

    Friend cas1_short As Short
    Friend cas1_single As Single
    Friend cas2_single As Single
    Friend cas3_single As Single
    Friend cas4_single As Single
    Friend cas5_single As Single
    Friend cas6_single As Single

    Friend cas1_Double As Double
    Friend cas2_Double As Double
    Friend cas3_Double As Double
    Friend cas4_Double As Double
    Friend cas5_Double As Double
    Friend cas6_Double As Double
    Friend px1 As Double
    Friend px2 As Double
    Friend py1 As Double
    Friend py2 As Double

    ''' <summary>
    ''' run_stata is a Byte, so it holds 0 to 255 and starts at 0.
    ''' </summary>
    Friend run_stata As Byte = 0
    Friend run_vx As Single
    Friend run_vy As Single
    Friend run_vz As Single
End Class
