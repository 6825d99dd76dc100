' Handles the main form's startup, preferences, DXF loading and on-screen navigation over an
' entity table held in shared arrays: lipoka holds per-entity codes, lipod holds coordinates, and
' lipoo_total is the entry count. Loading runs a fixed chain: read, sort, set limits and units,
' range checks, counting and layer-list building, then zoom to the full extent. Navigation is a
' small state machine in moge. Buttons set a mode, mouse down records a first corner or starts a
' middle-button pan, mouse move pans or drags a rubber band, and mouse up applies the window and
' returns to mode 1. The view is a centre point (pview_x, pview_y) plus pzoom_rate, the map units
' per pixel.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zeroes the type code of each entry coded 50 or 5 whose first point lies outside the
    ''' load_map_x1..x2 / y1..y2 box, and returns how many were zeroed. A point exactly on the box
    ''' edge is kept because the tests are strict.
    ''' </summary>
    Private Function scabb_ins() As Integer
        Dim tel As Boolean
        Dim Total As Integer
        Total = 0
        ' Every entry is visited, so the count includes entries whose code was already zeroed
        ' earlier only if their code is still 50 or 5.
        For gp_int = 0 To lipoo_total - 1
            tel = False
            If lipoka(0, gp_int) = 50 Or lipoka(0, gp_int) = 5 Then
                If lipod(0, gp_int) < load_map_x1 Then tel = True
                If lipod(0, gp_int) > load_map_x2 Then tel = True
                If lipod(1, gp_int) < load_map_y1 Then tel = True
                If lipod(1, gp_int) > load_map_y2 Then tel = True
            End If
            If tel = True Then
                Total = Total + 1
                lipoka(0, gp_int) = 0
            End If
        Next gp_int
        Return Total
    End Function
    ''' <summary>
    ''' Counts entries with any checked coordinate beyond ±2147483648; the count is returned whether
    ''' or not guj asks for the entries to be zeroed, so it can be used as a dry run.
    ''' </summary>
    Private Function scabb(ByVal guj As Boolean) As Integer
        'guj true mark as erase
        Dim tel As Boolean
        Dim Total As Integer
        Total = 0
        For gp_int = 0 To lipoo_total - 1
            tel = False
            If lipod(0, gp_int) < -2147483648.0# Then tel = True
            If lipod(0, gp_int) > 2147483648.0# Then tel = True
            If lipod(1, gp_int) < -2147483648.0# Then tel = True
            If lipod(1, gp_int) > 2147483648.0# Then tel = True
            ' Only entries coded 20 to 23 have their second point (lipod rows 2 and 3)
            ' range-checked; all other codes are judged on the first point alone.
            If lipoka(0, gp_int) = 20 Or lipoka(0, gp_int) = 21 Or lipoka(0, gp_int) = 22 Or lipoka(0, gp_int) = 23 Then
                If lipod(2, gp_int) < -2147483648.0# Then tel = True
                If lipod(2, gp_int) > 2147483648.0# Then tel = True
                If lipod(3, gp_int) < -2147483648.0# Then tel = True
                If lipod(3, gp_int) > 2147483648.0# Then tel = True
            End If
            If tel = True Then
                Total = Total + 1
                If guj = True Then
                    lipoka(0, gp_int) = 0
                End If
            End If
        Next gp_int
        Return Total
    End Function
    ''' <summary>
    ''' Rebuilds nlayers_count from scratch: every counter is reset, then each entry whose lipoka(2)
    ''' is -1 adds one to the counter of its layer index in lipoka(1).
    ''' </summary>
    Private Sub recount_layer_ents()

        ' With no layers the reset loop would run from 0 to -1 as a Short, so the routine leaves
        ' the counts untouched.
        If total_nlayers = 0 Then Exit Sub
        For cas1_short = 0 To CShort(total_nlayers - 1)
            nlayers_count(cas1_short) = 0
        Next cas1_short
        For gp_int = 0 To lipoo_total - 1
            If lipoka(2, gp_int) = -1 Then
                ' A negative layer index is reported with a message box instead of being counted,
                ' and the loop carries on with the next entry.
                If lipoka(1, gp_int) > total_nlayers Or lipoka(1, gp_int) < 0 Then
                    MsgBox("Layer Count Error")
                Else
                    nlayers_count(lipoka(1, gp_int)) = nlayers_count(lipoka(1, gp_int)) + 1
                End If
            End If
        Next gp_int
    End Sub
    ''' <summary>
    ''' Resets all nine counters and tallies entries by the type code in lipoka(0). Codes outside
    ''' the listed nine, including zero for erased entries, are counted nowhere.
    ''' </summary>
    Private Sub countar()
        orga_line_l_tot_counta = 0
        orga_line_p_tot_counta = 0
        orga_line_a_tot_counta = 0
        orga_line_e_tot_counta = 0
        orga_circle_c_count = 0
        orga_circle_e_count = 0
        orga_circle_p_count = 0
        orga_point_counta = 0
        orga_blok_counta = 0
        For gp_int = 0 To lipoo_total - 1
            If lipoka(0, gp_int) = 20 Then orga_line_l_tot_counta = orga_line_l_tot_counta + 1
            If lipoka(0, gp_int) = 21 Then orga_line_e_tot_counta = orga_line_e_tot_counta + 1
            If lipoka(0, gp_int) = 22 Then orga_line_a_tot_counta = orga_line_a_tot_counta + 1
            If lipoka(0, gp_int) = 23 Then orga_line_p_tot_counta = orga_line_p_tot_counta + 1
            If lipoka(0, gp_int) = 10 Then orga_circle_c_count = orga_circle_c_count + 1
            If lipoka(0, gp_int) = 11 Then orga_circle_e_count = orga_circle_e_count + 1
            If lipoka(0, gp_int) = 12 Then orga_circle_p_count = orga_circle_p_count + 1
            If lipoka(0, gp_int) = 30 Then orga_point_counta = orga_point_counta + 1
            If lipoka(0, gp_int) = 50 Then orga_blok_counta = orga_blok_counta + 1
        Next gp_int

    End Sub
    ''' <summary>
    ''' Runs once from Form1_Load. On Error Resume Next means any failing step, such as a missing
    ''' prefs file line, is skipped silently and the rest of startup still runs.
    ''' </summary>
    Private Sub startup()
        On Error Resume Next
        show_met(1)
        oapp_path = Reflection.Assembly.GetExecutingAssembly.Location
        oapp_path = remove_filename(oapp_path)
        changes = False
        ' The settings folder is looked up with mode 0 first, then mode 1. The form closes, and the
        ' prefs are neither loaded nor saved, if both return empty.
        napp_path = get_napp_path(0, "\PlanBuilder")
        If napp_path = "" Then
            napp_path = get_napp_path(1, "\PlanBuilder")
            If napp_path = "" Then
                MsgBox("Can not create Settings Folder", MsgBoxStyle.Critical)
                Me.Close()
                Exit Sub
            End If
        End If
        ' The file log is cleared before load_prefs so that entries missing from the prefs file do
        ' not keep stale values.
        clr_file_log()
        Call load_prefs()
        Call load_the_file_log()
        ' This is the starting zoom of 12 map units per pixel; dsp_zall replaces it once a drawing
        ' loads.
        pzoom_rate = 12
        dsp_scrna(0, "")
        dsp_olab()
        ' p3 stays disabled until a DXF load has been attempted in
        ' OpenDxFFileToolStripMenuItem_Click.
        p3.Enabled = False
        d_cursor()

    End Sub
    ''' <summary>
    ''' The three cursor helpers do nothing while the form is minimized; otherwise they set the
    ''' picture box cursor for idle, picking and panning.
    ''' </summary>
    Private Sub d_cursor()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        pb_main.Cursor = Cursors.Default
    End Sub
    Private Sub x_cursor()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        pb_main.Cursor = Cursors.Cross
    End Sub
    Private Sub a_cursor()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        pb_main.Cursor = Cursors.SizeAll
    End Sub
    ''' <summary>
    ''' Shortens paths over 60 characters to the text up to and including the first backslash, then
    ''' "----", then the tail starting at the first backslash beyond position Len-60. For example,
    ''' an 80-character path keeps its drive prefix plus a tail of at most 60 characters that starts
    ''' on a folder boundary.
    ''' </summary>
    Private Function trim_fname(ByVal bue As String) As String
        Dim rue, rie As Short
        If Len(bue) > 60 Then
            For rue = 1 To Len(bue)
                If Mid(bue, rue, 1) = "\" Then Exit For
            Next rue
            ' If no backslash lies past Len-60, rie ends at Len+1, and the Mid length becomes 0,
            ' so only the prefix and "----" remain.
            For rie = 1 To Len(bue)
                If Mid(bue, rie, 1) = "\" And rie > Len(bue) - 60 Then Exit For
            Next rie
            bue = Mid(bue, 1, rue) & "----" & Mid(bue, rie, Len(bue) - rie + 1)
        End If
        Return bue
    End Function
    ''' <summary>
    ''' Converts a pixel on the picture box into map coordinates. The pixel's offset from the bitmap
    ''' centre is scaled by pzoom_rate and added to the view centre. For example, with m_bit_width
    ''' 800, xc 500 and zoom 2, got_map_x is pview_x + 200. The results go to the shared got_map_x
    ''' and got_map_y fields, not a return value.
    ''' </summary>
    Private Sub get_map_poz(ByVal xc As Short, ByVal yc As Short)
        xc = CShort(xc - m_bit_width / 2)
        yc = CShort(yc - m_bit_height / 2)
        got_map_x = pview_x + (xc * pzoom_rate)
        got_map_y = pview_y + (yc * pzoom_rate)
    End Sub
    ''' <summary>
    ''' Loads a DXF and prepares it for display, returning False at the first failed stage. notyeti
    ''' is set back to False only on the success path.
    ''' </summary>
    Private Function load_dxf_filaa(ByVal cux As String) As Boolean
        Dim res As Short

        notyeti = True

        If loada_dxf2(cux) = 0 Then Return False

        sort_staka()
        set_limits()
        set_units()
        ' Both range checks signal failure with a negative result; chk_range returning 1 means
        ' units must be reset, and limits and units recomputed in the same order as the first
        ' pass.
        res = chk_insert_range()
        If res < 0 Then Return False
        res = chk_range()
        If res < 0 Then Return False
        If res = 1 Then
            reset_unitz()
            set_limits()
            set_units()
        End If

        ' Counting and the layer list are built only after the range handling, so they reflect the
        ' final data.
        countar()
        load_rtf()
        notyeti = False
        dsp_zall()
        Return True
    End Function
    ''' <summary>
    ''' Empties the layer list, the centre-layer list and both labels before a new load, so nothing
    ''' from the previous drawing is shown during loading.
    ''' </summary>
    Private Sub clr_shop()
        show_met(1)
        If rtf.Items.Count <> 0 Then rtf.Items.Clear()
        llab.Text = ""
        If tcent.Items.Count <> 0 Then tcent.Items.Clear()
        olab.Text = ""
        olab.Refresh()

    End Sub
    ''' <summary>
    ''' Rebuilds the checked layer list in nlayers index order. rtf_SelectedIndexChanged relies on
    ''' list positions matching nlayers_stata indices.
    ''' </summary>
    Private Sub load_rtf()
        If rtf.Items.Count <> 0 Then rtf.Items.Clear()

        For cas1_short = 0 To CShort(total_nlayers - 1)
            rtf.Items.Add(nlayers(cas1_short), nlayers_stata(cas1_short))
        Next cas1_short

    End Sub
    ''' <summary>
    ''' Fits the whole loaded extent into the view, then redraws.
    ''' </summary>
    Private Sub dsp_zall()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        dsp_all(load_map_x1, load_map_y1, load_map_x2, load_map_y2)
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' Picks the zoom that fits the given box in the picture box. Map units per pixel are computed
    ''' for each axis, and the larger one is kept so both dimensions fit. The view is then centred
    ''' on the box. For example, a 1000 by 500 box in a 500 by 500 pixel area gives 2 and 1, so the
    ''' zoom is 2. No redraw happens here; callers follow with dsp_scrna.
    ''' </summary>
    Private Sub dsp_all(ByVal lx1 As Double, ByVal ly1 As Double, ByVal lx2 As Double, ByVal ly2 As Double)
        px1 = lx2 - lx1
        py1 = ly2 - ly1
        px1 = px1 / pb_main.Width
        py1 = py1 / pb_main.Height
        If px1 > py1 Then
            pzoom_rate = px1
        Else
            pzoom_rate = py1
        End If
        pview_y = ly1 + (ly2 - ly1) / 2
        pview_x = lx1 + (lx2 - lx1) / 2
    End Sub
    ''' <summary>
    ''' The prompt appears only when something is loaded and changes is set. Answering No cancels
    ''' closing and skips saving prefs; otherwise the prefs are always written.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If lipoo_total <> 0 And changes = True Then
            Dim ra As Short
            ra = MsgBox("You have made changes. " & nl & nl & "You can save the current drawing and settings as a PlanBuilder File for future use." & nl & nl & "Do you wish to continue and close the Plan Builder?" & nl & nl & "Select the Yes Selector to continue with Quit", MsgBoxStyle.YesNo, "Quit ArborQuest Plan Builder")
            If ra = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        save_prefs()
    End Sub
    ''' <summary>
    ''' A missing prefs file leaves the defaults in place. A first line that does not equal
    ''' pbpref_id causes the rest of the file to be ignored. The layout read here must match the one
    ''' written by save_prefs: the id, two skipped lines, then seven file log entries.
    ''' </summary>
    Private Sub load_prefs()
        Dim cas2_short As Short
        Dim fnd As String

        fnd = Dir(napp_path & "planbuilder_prefs.txt")
        If fnd = "" Then Exit Sub
        sr = New StreamReader(napp_path & "planbuilder_prefs.txt")

        tp = sr.ReadLine
        If pbpref_id = tp Then
            tp = sr.ReadLine
            'last view
            tp = sr.ReadLine
            'last cad
            For cas2_short = 0 To 6
                file_loga(cas2_short) = sr.ReadLine
            Next cas2_short
        End If
        sr.Close()
    End Sub
    Private Sub save_prefs()
        Dim cas2_short As Short
        ' no settings folder, so nothing is saved
        If napp_path = "" Then Exit Sub
        ' FileMode.Create truncates any existing prefs file, so the whole layout is rewritten each
        ' time.
        sw = New StreamWriter(File.Open(napp_path & "planbuilder_prefs.txt", FileMode.Create))
        sw.WriteLine(pbpref_id)
        'last view
        sw.WriteLine(0)
        'last cad
        sw.WriteLine("")
        For cas2_short = 0 To 6
            sw.WriteLine(file_loga(cas2_short))
        Next cas2_short
        sw.Close()
    End Sub
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        startup()
    End Sub
    ''' <summary>
    ''' Dividing the units per pixel by 1.4 shows less of the map, which zooms in; zoomout
    ''' multiplies by the same factor, so one of each returns to the same zoom.
    ''' </summary>
    Private Sub zoomin()
        pzoom_rate = pzoom_rate / 1.4
    End Sub
    Private Sub zoomout()
        pzoom_rate = pzoom_rate * 1.4
    End Sub
    ''' <summary>
    ''' Zooms out only while last_widdy is above 40; otherwise the click just resets the mode to 1
    ''' and its prompt.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        If last_widdy > 40 Then
            zoomout()
            dsp_scrna(0, "")
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        zoomin()
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' ignore_rtf is raised while the list is rebuilt during a load so these events do not write
    ''' into nlayers_stata or redraw mid-load.
    ''' </summary>
    Private Sub rtf_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtf.SelectedIndexChanged
        If ignore_rtf = True Then Exit Sub
        If rtf.SelectedIndex = -1 Then Exit Sub
        ' Copies the checked state of the selected item into the layer visibility array at the
        ' same index, then redraws.
        nlayers_stata(rtf.SelectedIndex) = rtf.GetItemChecked(rtf.SelectedIndex)
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' Returns True when the user declines to discard unsaved changes; callers abort the load on
    ''' True.
    ''' </summary>
    Private Function chk_load_change() As Boolean
        'True cancel Loda
        Dim ra As Short
        If lipoo_total <> 0 And changes = True Then
            ra = MsgBox("You have made changes." & nl & nl & "You can save the current drawing and settings as a PlanBuilder File for future use." & nl & nl & "Select the Yes Selector to continue Load File.", MsgBoxStyle.YesNo, "Load File")
            If ra = MsgBoxResult.No Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Sub OpenDxFFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenDxFFileToolStripMenuItem.Click

        If chk_load_change() = True Then Exit Sub
        ofd.InitialDirectory = load_dxf_filename
        ofd.FileName = get_filename(load_dxf_filename)
        ofd.Filter = "CAD Files [DXF]|*.dxf"
        ofd.Title = "Open DXF CAD File"
        ' The chosen name is stored in load_dxf_filename before the openability check, so the next
        ' dialog starts there even if this open fails.
        If ofd.ShowDialog = DialogResult.OK Then
            chk_fc()
            load_dxf_filename = ofd.FileName
            If chk_openable(ofd.FileName) = False Then
                MsgBox("Can Not Open File - Check it is not currently Open in another application such as AutoCAD", MsgBoxStyle.Critical, "File Error")
                Exit Sub
            End If
            ignore_rtf = True
            clr_shop()
            set_clear_scr(True)
            ' The save file names and the changes flag are set only on a successful load. The
            ' panel is enabled and the layer events are re-enabled whatever the result.
            If load_dxf_filaa(ofd.FileName) = True Then
                dxf_tag = get_filename(ofd.FileName)
                pbs_tag = ""
                pbx_filename = remove_tag(ofd.FileName)
                save_aqf_filename = remove_tag(ofd.FileName)
                changes = True
            End If
            show_met(0)
            p3.Enabled = True
            ignore_rtf = False
        End If
    End Sub
    ''' <summary>
    ''' After the save dialog, the controls are disabled around the dsp_scrna calls in modes 9, 2
    ''' and 0, the second of which receives the chosen file name, and then re-enabled.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        If lipoo_total = 0 Then Exit Sub
        sfd.InitialDirectory = save_aqf_filename
        sfd.FileName = get_filename(save_aqf_filename)
        sfd.Filter = "ArborTrail Map Files [AQF]|*.aqf"
        sfd.Title = "Save as ArborTrail Map File"
        If sfd.ShowDialog = DialogResult.OK Then
            save_aqf_filename = sfd.FileName
            disableit(False)
            dsp_scrna(9, "")
            dsp_scrna(2, save_aqf_filename)
            dsp_scrna(0, "")
            disableit(True)
        End If
    End Sub
    ''' <summary>
    ''' Adds the selected layer to the centre-layer list unless an equal item is already there, and
    ''' sets changes only when something is added.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        If rtf.SelectedIndex = -1 Then Exit Sub
        If tcent.Items.Count <> 0 Then
            For x1 = 0 To tcent.Items.Count - 1
                If tcent.Items(CInt(x1)) = rtf.Items(rtf.SelectedIndex) Then Exit Sub
            Next x1
        End If
        tcent.Items.Add(rtf.Items(rtf.SelectedIndex))
        dsp_scrna(0, "")
        changes = True
    End Sub
    ''' <summary>
    ''' Buttons 4 to 7 shift the view centre by scroll_rate map units, horizontally here and in
    ''' Button5, and vertically in Button6 and Button7, and each one returns to mode 1.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        pview_x = pview_x + scroll_rate
        dsp_scrna(0, "")
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        pview_x = pview_x - scroll_rate
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' Dispatches on the current mode. The middle and right buttons act only in mode 1, and the
    ''' left button acts in modes 1, 2, 103, 3 and 50.
    ''' </summary>
    Private Sub pb_main_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb_main.MouseDown
        If lipoo_total = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            ' Mode 300 marks a middle-button pan. midd_x and midd_y hold the last pixel seen, so
            ' MouseMove can pan by increments.
            If moge = 1 Then
                moge = 300
                midd_x = e.X
                midd_y = e.Y
                a_cursor()
                Exit Sub
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If moge = 1 Then
                zoomout()
                dsp_scrna(0, "")
                moge = 1
                dsp_mlab(1)
                Exit Sub
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' In modes 1 and 2 a left click re-centres the view on the clicked map point and zooms
            ' in one step, leaving mode 1 active.
            If moge = 1 Then
                get_map_poz(CShort(e.X), CShort(e.Y))
                pview_x = got_map_x
                pview_y = got_map_y
                zoomin()
                dsp_scrna(0, "")
                moge = 1
                dsp_mlab(1)
                Exit Sub
            End If
            If moge = 2 Then
                get_map_poz(CShort(e.X), CShort(e.Y))
                pview_x = got_map_x
                pview_y = got_map_y
                zoomin()
                dsp_scrna(0, "")
                moge = 1
                dsp_mlab(1)
                Exit Sub
            End If
            ' The three window modes record the first corner both in map units (hold_view_x/y) and
            ' in pixels. The moving-corner pixel fields start at the same spot, and the screen is
            ' copied before moving to the second-corner mode that MouseMove and MouseUp handle.
            If moge = 103 Then
                get_map_poz(CShort(e.X), CShort(e.Y))
                hold_view_x = got_map_x
                hold_view_y = got_map_y
                hold_view_xp = e.X
                hold_view_yp = e.Y
                hold_sview_xp = e.X
                hold_sview_yp = e.Y
                copy_scrn()
                moge = 104
                x_cursor()
                dsp_mlab(104)
                Exit Sub
            End If
            If moge = 3 Then
                get_map_poz(CShort(e.X), CShort(e.Y))
                hold_view_x = got_map_x
                hold_view_y = got_map_y
                hold_view_xp = e.X
                hold_view_yp = e.Y
                hold_sview_xp = e.X
                hold_sview_yp = e.Y
                copy_scrn()
                moge = 4
                dsp_mlab(4)
                Exit Sub
            End If
            If moge = 50 Then
                get_map_poz(CShort(e.X), CShort(e.Y))
                hold_view_x = got_map_x
                hold_view_y = got_map_y
                hold_view_xp = e.X
                hold_view_yp = e.Y
                hold_sview_xp = e.X
                hold_sview_yp = e.Y
                copy_scrn()
                moge = 51
                dsp_mlab(6)
                Exit Sub
            End If
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If lipoo_total = 0 Then Exit Sub
        pview_y = pview_y - scroll_rate
        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If lipoo_total = 0 Then Exit Sub
        pview_y = pview_y + scroll_rate
        moge = 1
        dsp_mlab(1)
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' Each resize redraws, so the view keeps its centre and zoom while the drawing area size
    ''' changes.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        dsp_scrna(0, "")
    End Sub
    Private Sub ToolStripMenuItem1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.DragLeave

    End Sub
    ''' <summary>
    ''' The memory figure assumes 32 bytes per entity, rounded to kilobytes of 1000; for example,
    ''' 5000 entities show 160k.
    ''' </summary>
    Private Sub dsp_olab()
        tp = ""
        tp = tp & "Total AQF Entities: " & tota_linez + tota_pointz + tota_circlez + tota_inserts & nl
        tp = tp & "Total AQF Memory: " & Math.Round((tota_linez + tota_pointz + tota_circlez + tota_inserts) * 32 / 1000, 0) & "k"
        olab.Text = tp
    End Sub
    ''' <summary>
    ''' Maps a mode number to its prompt; unlisted modes and an empty drawing give a blank label.
    ''' </summary>
    Private Sub dsp_mlab(ByVal o As Short)
        tp = ""
        If o = 1 Then tp = "Use the Mouse Wheel to Drag/Zoom the Display."
        If o = 2 Then tp = "Pick Point on Map and use Left Button to Centre/Zoom"
        If o = 3 Then tp = "Pick and HOLD FIRST corner of the Zoom Window."
        If o = 4 Then tp = "Pick SECOND corner of Zoom Window and release Mouse."
        If o = 103 Then tp = "Pick and HOLD FIRST corner of the New Plan Window."
        If o = 104 Then tp = "Pick SECOND corner of Plan Window and release Mouse."
        If o = 5 Then tp = "Pick and HOLD FIRST corner of the Erase Window."
        If o = 6 Then tp = "Pick SECOND corner of Erase Window and release Mouse."
        If lipoo_total = 0 Then tp = ""
        mlab.Text = tp
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 2
        dsp_mlab(2)
        x_cursor()
    End Sub
    Private Sub pb_main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_main.Click

    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If lipoo_total = 0 Then Exit Sub
        moge = 3
        dsp_mlab(3)
        x_cursor()
    End Sub
    ''' <summary>
    ''' Mode 300 applies the final pan step, using the same scaling as MouseMove. Modes 104, 51 and
    ''' 4 finish a window; each swaps corners so hold_view_x2/y2 are the smaller coordinates and
    ''' hold_view_x/y the larger, whatever direction was dragged.
    ''' </summary>
    Private Sub pb_main_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb_main.MouseUp
        If lipoo_total = 0 Then Exit Sub
        If moge = 300 Then
            x1 = midd_x - e.X
            y1 = midd_y - e.Y
            midd_x = e.X
            midd_y = e.Y
            x1 = x1 * pzoom_rate
            y1 = y1 * pzoom_rate
            pview_x = pview_x + x1
            pview_y = pview_y + y1
            moge = 1
            dsp_scrna(0, "")
            d_cursor()
            Exit Sub
        End If
        If moge = 104 Then
            moge = 0
            get_map_poz(CShort(e.X), CShort(e.Y))
            hold_view_x2 = got_map_x
            hold_view_y2 = got_map_y
            Dim gg As Single
            If hold_view_x2 > hold_view_x Then
                gg = CSng(hold_view_x2)
                hold_view_x2 = hold_view_x
                hold_view_x = gg
            End If
            If hold_view_y2 > hold_view_y Then
                gg = CSng(hold_view_y2)
                hold_view_y2 = hold_view_y
                hold_view_y = gg
            End If
            ' A window with zero width or height is ignored rather than passed on as a zero-sized
            ' extent.
            If hold_view_x2 = hold_view_x Or hold_view_y2 = hold_view_y Then
                'skip
            Else
                If MsgBox("Do You wish to proceed and create the plan from the selected area?" & nl & "The existing Plan will be lost." & nl & nl & "Select Yes to Proceed with the conversion.", MsgBoxStyle.YesNo, "Cut new Plan") = MsgBoxResult.Yes Then
                    dsp_all(hold_view_x2, hold_view_y2, hold_view_x, hold_view_y)
                End If
            End If
            dsp_scrna(0, "")
            moge = 1
            dsp_mlab(1)
        End If
        ' Erase runs only after confirmation and in a fixed order: reset the erase counters, run
        ' dsp_scrna mode 5, remove_empty, recompute units and limits, then recount types and
        ' layers, so the counts match what remains.
        If moge = 51 Then
            moge = 0
            get_map_poz(CShort(e.X), CShort(e.Y))
            hold_view_x2 = got_map_x
            hold_view_y2 = got_map_y
            Dim gg As Single
            If hold_view_x2 > hold_view_x Then
                gg = CSng(hold_view_x2)
                hold_view_x2 = hold_view_x
                hold_view_x = gg
            End If
            If hold_view_y2 > hold_view_y Then
                gg = CSng(hold_view_y2)
                hold_view_y2 = hold_view_y
                hold_view_y = gg
            End If
            If hold_view_x2 = hold_view_x Or hold_view_y2 = hold_view_y Then
                'skip
            Else
                dsp_scrna(6, "")

                If MsgBox("Do you wish to continue and Erase the selected Entities?" & nl & nl & "Select the Yes to continue with Erase", MsgBoxStyle.YesNo, "Erase Entities") = MsgBoxResult.Yes Then
                    erase_c_count = 0
                    erase_p_count = 0
                    erase_l_count = 0
                    erase_b_count = 0
                    dsp_scrna(5, "")
                    remove_empty()
                    reset_unitz()
                    set_limits()
                    set_units()
                    countar()
                    recount_layer_ents()
                End If
            End If
            dsp_scrna(0, "")
            moge = 1
            dsp_mlab(1)
        End If
        ' Zoom window: the view is fitted to the dragged rectangle through dsp_all.
        If moge = 4 Then
            moge = 0
            get_map_poz(CShort(e.X), CShort(e.Y))
            hold_view_x2 = got_map_x
            hold_view_y2 = got_map_y
            Dim gg As Single
            If hold_view_x2 > hold_view_x Then
                gg = CSng(hold_view_x2)
                hold_view_x2 = hold_view_x
                hold_view_x = gg
            End If
            If hold_view_y2 > hold_view_y Then
                gg = CSng(hold_view_y2)
                hold_view_y2 = hold_view_y
                hold_view_y = gg
            End If
            If hold_view_x2 = hold_view_x Or hold_view_y2 = hold_view_y Then
                'skip
            Else
                dsp_all(hold_view_x2, hold_view_y2, hold_view_x, hold_view_y)
            End If
            dsp_scrna(0, "")
            moge = 1
            dsp_mlab(1)
        End If
        ' Whatever mode was pending, releasing any button leaves the form idle in mode 1 with the
        ' default cursor.
        d_cursor()
        moge = 1
        dsp_mlab(1)

    End Sub
    Private Sub pb_main_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb_main.MouseMove
        If lipoo_total = 0 Then Exit Sub
        If moge = 300 Then
            x1 = midd_x - e.X
            y1 = midd_y - e.Y
            midd_x = e.X
            midd_y = e.Y
            ' Pixel deltas become map deltas at the current zoom. Dragging 10 pixels right at zoom
            ' 2 gives x1 = -20, so the map follows the cursor.
            x1 = x1 * pzoom_rate
            y1 = y1 * pzoom_rate

            ' The view moves by x1 and y1 once, in the branch below; no movement at all skips the
            ' redraw.
            If pview_x = pview_x + x1 Then
                If pview_y = pview_y + y1 Then Exit Sub
                pview_x = pview_x + x1
                pview_y = pview_y + y1
                dsp_scrna(0, "")
            Else
                pview_x = pview_x + x1
                pview_y = pview_y + y1
                dsp_scrna(0, "")
            End If
            Exit Sub
        End If
        ' While a window is being dragged, only the moving corner pixel is updated, and dsp_cscrna
        ' redraws the rubber band without moving the view.
        If moge = 4 Or moge = 104 Or moge = 51 Then
            hold_sview_xp = e.X
            hold_sview_yp = e.Y
            dsp_cscrna()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Fits the full drawing in the view and returns to mode 1.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If lipoo_total = 0 Then Exit Sub
        dsp_zall()
        moge = 1
        dsp_mlab(1)
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        'REMOVE
        If lipoo_total = 0 Then Exit Sub
        moge = 1
        dsp_mlab(1)
        ' Removes the selected centre layer when one is selected; the changes flag is left as it
        ' is.
        If tcent.Items.Count = 0 Then Exit Sub
        If tcent.SelectedIndex < 0 Then Exit Sub
        tcent.Items.RemoveAt(tcent.SelectedIndex)
        dsp_scrna(0, "")
    End Sub
    ''' <summary>
    ''' Builds the about text around the version value and shows it in an information box.
    ''' </summary>
    Private Sub AboutArborQuestToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutMisaTroToolStripMenuItem.Click
        Dim saz As String
        Dim spe As String
        spe = "About ArborTrail Plan Builder"
        saz = "ArborTrail Plan Builder " & " Version: " & version & "   (Copyright Sam Porter 2006-2010)" & nl & nl
        saz = saz & "Design & Programming by " & "  SAM PORTER" & nl & nl
        saz = saz & "Web Site" & "     " & "www.planbuilder.example" & nl & nl
        saz = saz & "This program is copyright so may not be copied, sold or modified. "
        saz = saz & "Visit the website for full instructions and help notes." & nl & nl
        saz = saz & "This program is a support program for the 'MS Windows Mobile' Program ArborTrail." & nl
        MsgBox(saz, MsgBoxStyle.Information, spe)
    End Sub
    Private Sub VisitWebsiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisitWebsiteToolStripMenuItem.Click
        ' Errors from launching the web page are ignored, so a missing browser leaves the form
        ' unaffected.
        On Error Resume Next
        System.Diagnostics.Process.Start("http://www.planbuilder.example/products.htm")
    End Sub
    ''' <summary>
    ''' Shows help text for codes 1 to 3. Code 0 shows nothing, and any other code opens an empty
    ''' box.
    ''' </summary>
    Private Sub infoz(ByVal fc As Short)
        tp = ""

        If fc = 1 Then
            tp = tp & "These selectors allow you to ignore lines with small lengths (the quantity of lines which are within the size range is enclosed within the brackets)." & nl
            tp = tp & "If your drawing is very large and you need to trim down the entity count, these functions can help although detail within the drawing will be lost."
        End If
        If fc = 2 Then
            tp = tp & "If a particular layer has known tree centres then you can use this button to add it to the tree centre layer list so that ArborQuest can later identify and display pickable centre crosshairs during tree plotting." & nl
            tp = tp & "A layer will only be acceptable if it contains circles or points."
        End If
        If fc = 3 Then
            tp = tp & "This box shows the size of the generated ArborQuest file based upon the current settings. The lower the Entity count then the faster the plan will be redrawn within ArborQuest." & nl
            tp = tp & "You can reduce the Entity count by switching some unnecessary layers off and if necessary also switching some line sizes off."
        End If

        If fc = 0 Then Exit Sub
        MsgBox(tp, MsgBoxStyle.Information, "ArborQuest Plan Builder - Help")
    End Sub
    ''' <summary>
    ''' Starts the plan-window pick; the next left press records the first corner in mode 103.
    ''' </summary>
    Private Sub CutNewPlanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If lipoo_total = 0 Then Exit Sub
        moge = 103
        dsp_mlab(103)
    End Sub
End Class
