' Shared helper routines and module-wide state: drawing brushes, pens and fonts, path and
' file-name string handling, reading and writing one registry value, and checks on typed numeric
' text. The geometry helpers turn a bearing in degrees into x/y offsets, using sine for x and
' cosine for y, and get_bearing does the reverse. get_xy and get_xy_dub return nothing; they write
' pixel_x and pixel_y, so callers must read those fields straight after the call. get_napp_path
' and chk_openable also overwrite the shared tp and sr fields.
Option Explicit On
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Drawing.Drawing2D 

Module routines

    ''' <summary>
    ''' Declared with ByVal String so the caller pre-sizes pszPath and the call writes the folder
    ''' path into it; a return of 0 means success, as get_napp_path tests.
    ''' </summary>
    Declare Function SHGetFolderPath Lib "shfolder" _
        Alias "SHGetFolderPathA" _
        (ByVal hwndOwner As Int32, _
         ByVal nFolder As Int32, _
         ByVal hToken As Int32, _
         ByVal dwFlags As Int32, _
         ByVal pszPath As String) As Int32

    Friend user_load_path, user_save_path As String
    ''' <summary>
    ''' Line break used when building message box texts.
    ''' </summary>
    Friend nl As String = vbCrLf

    Friend gp_brush As New SolidBrush(System.Drawing.Color.Green)
    Friend gp_pen As New Pen(Color.Green)

    Friend pb_txt8_bold As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
    Friend pb_txt8 As New Font("Microsoft Sans Serif", 8)
    Friend pb_txt10 As New Font("Microsoft Sans Serif", 10)
    Friend pb_txt10_bold As New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
    Friend pb_txt_n8 As New Font("arial narrow", 8)

    Friend Const pi_2 As Single = 6.2831855
    Friend Const pi12 As Single = 0.2617994
    ''' <summary>
    ''' Shared reader, writer and scratch strings. chk_openable reuses sr and get_napp_path
    ''' overwrites tp, so a caller holding a value in either loses it.
    ''' </summary>
    Friend sr As IO.StreamReader, sw As IO.StreamWriter, changes As Boolean, tp, tp2 As String

    ''' <summary>
    ''' Multiplying by this turns degrees into radians for Math.Sin and Math.Cos; dividing by it
    ''' turns Math.Atan's radians back into degrees.
    ''' </summary>
    Friend Const one_degree As Single = 0.017453292
    ''' <summary>
    ''' Output of get_xy and get_xy_dub, valid only until the next call to either.
    ''' </summary>
    Friend pixel_x, pixel_y As Double

    Friend oapp_path, napp_path As String

    ''' <summary>
    ''' Writes edc under a fixed subkey and value name; skey and rkey do not affect where it goes.
    ''' CreateSubKey opens the key if it already exists, and any exception becomes False.
    ''' </summary>
    Friend Function set_regk(ByVal skey As String, ByVal rkey As String, ByVal edc As String) As Boolean

        Try
            Dim rk As Microsoft.Win32.RegistryKey
            rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ACSSmkp")
            rk.SetValue("Avina", edc)
            rk.Close()

        Catch
            Return False

        End Try
        Return True

    End Function
    ''' <summary>
    ''' Reads the value that set_regk writes; because of CreateSubKey, the subkey is created on the
    ''' first read. An exception returns "", and a missing value leaves ce as Nothing.
    ''' </summary>
    Friend Function get_regk(ByVal skey As String, ByVal rkey As String) As String

        Dim ce As String = ""
        Try
            Dim rk As Microsoft.Win32.RegistryKey
            rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ACSSmkp")
            ce = rk.GetValue("Avina")
            rk.Close()

        Catch
            Return ""

        End Try
        Return ce

    End Function

    ''' <summary>
    ''' Resolves a shell folder, appends ifp with no separator added, and returns the result with a
    ''' trailing backslash. With uk = 0 it only checks that the folder exists and returns "" if not;
    ''' any other uk creates the folder. A failed call shows a message and returns "".
    ''' </summary>
    Friend Function get_napp_path(ByVal uk As Byte, ByVal ifp As String) As String

        Dim path, result As String, a As Int16, xrot As Long

        ' A 500-character null buffer for the call to fill; the path ends at the first null left
        ' in it.
        path = ""
        For a = 0 To 499
            path += Chr(0)
        Next

        xrot = SHGetFolderPath(0, &H1C, 0, 0, path)

        If xrot = 0 Then
            tp = ""
            For a = 1 To 500
                If Mid(path, a, 1) = Chr(0) Then Exit For
                tp += Mid(path, a, 1)
            Next
            tp += ifp
            If uk = 0 Then
                result = Dir(tp, vbDirectory)
                If result <> "" Then
                    Return tp + "\"
                Else
                    Return ""
                End If
            Else
                My.Computer.FileSystem.CreateDirectory(tp)
                Return tp + "\"
            End If
        Else
            If xrot = 1 Then
                MsgBox("The folder does not exist")
            Else
                If xrot = -2147024809 Then
                    MsgBox("An invalid folder ID was specified")

                End If

            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Returns the three characters after a dot in the fourth-last place. For example, with "a.txt"
    ''' Len is 5 and Mid at 2 is ".", so Mid(3,3) gives "txt". Names of four or fewer characters, or
    ''' extensions not exactly three long, give "".
    ''' </summary>
    Friend Function get_term(ByVal fname As String) As String

        If Len(fname) > 4 Then
            If Mid(fname, Len(fname) - 3, 1) = "." Then
                Return Mid(fname, Len(fname) - 2, 3)
            End If
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Replaces the last three characters with term, e.g. ("csv", "data.txt") gives "data.csv";
    ''' names shorter than three characters raise an error in Mid.
    ''' </summary>
    Friend Function add_remove_term(ByVal term As String, ByVal fname As String) As String

        Return Mid(fname, 1, Len(fname) - 3) + term

    End Function

    ''' <summary>
    ''' Counts closing square brackets only; opening ones are neither counted nor matched.
    ''' </summary>
    Friend Function cnt_brackets(ByVal fg As String) As Int16

        Dim a As Int16, br As Int16 = 0

        For a = 1 To Len(fg)
            If Mid(fg, a, 1) = "]" Then br += 1
        Next
        Return br

    End Function

    ''' <summary>
    ''' Overwrites des if it exists; any error shows both paths and returns False.
    ''' </summary>
    Friend Function copy_file(ByVal sor As String, ByVal des As String) As Boolean

        On Error GoTo erm
        My.Computer.FileSystem.CopyFile(sor, des, True)
        Return True
erm:
        MsgBox("File Copy Error. " + nl + "Files...." + sor + "  -   " + des, MsgBoxStyle.Critical, "Error")
        Return False

    End Function

    ''' <summary>
    ''' Length of the vector (distx, disty), e.g. (3, -4) gives 5.
    ''' </summary>
    Friend Function get_dist(ByVal distx As Double, ByVal disty As Double) As Double

        distx = Math.Abs(distx)
        disty = Math.Abs(disty)
        Return ((distx ^ 2 + disty ^ 2) ^ 0.5)

    End Function

    ''' <summary>
    ''' Straight-line distance between two points in Double; get_distance does the same in Single.
    ''' </summary>
    Friend Function get_distance_double(ByVal sourcex As Double, ByVal sourcey As Double, ByVal targx As Double, ByVal targy As Double) As Double

        targx = Math.Abs(targx - sourcex)
        targy = Math.Abs(targy - sourcey)
        Return ((targx ^ 2 + targy ^ 2) ^ 0.5)

    End Function

    Friend Function get_distance(ByVal sourcex As Single, ByVal sourcey As Single, ByVal targx As Single, ByVal targy As Single) As Single

        targx = Math.Abs(targx - sourcex)
        targy = Math.Abs(targy - sourcey)
        Return ((targx ^ 2 + targy ^ 2) ^ 0.5)

    End Function

    ''' <summary>
    ''' After trimming, accepts only the digits 0-9; signs, decimal points, inner spaces and an
    ''' empty string all give False.
    ''' </summary>
    Friend Function chk_numerals_only(ByVal cnum As String) As Boolean   'check numerals are anly numerals without any characters in the string

        Dim i As Int16

        cnum = Trim(cnum)
        If cnum = "" Then Return False
        For i = 1 To Len(cnum)
            If Asc(Mid(cnum, i, 1)) < 48 Then Return False
            If Asc(Mid(cnum, i, 1)) > 57 Then Return False
        Next
        Return True

    End Function

    ''' <summary>
    ''' Checks that the file opens for reading by opening and closing it through the shared sr, and
    ''' shows the system message on failure.
    ''' </summary>
    Friend Function chk_openable(ByVal nam As String) As Boolean

        Try
            sr = New IO.StreamReader(nam)
            sr.Close()
            Return True

        Catch E As Exception

            MsgBox("A File Error has occurred. Windows has returned the following message:" + routines.nl + routines.nl + E.Message, MsgBoxStyle.Critical, "File Error")
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Returns everything before the last backslash: "C:\a\b" gives "C:\a", and "C:\a\" also gives
    ''' "C:\a". Text with no backslash comes back whole.
    ''' </summary>
    Friend Function remove_last_dir(ByVal aq As String) As String   'remove the lying far right directory name and slash
        Dim a As Int16
        Dim tp, rs As String
        rs = ""
        tp = ""
        For a = 1 To Len(aq)
            If Mid(aq, a, 1) = "\" Then rs = tp
            tp += Mid(aq, a, 1)
        Next
        If rs = "" Then rs = tp
        Return rs

    End Function
    ''' <summary>
    ''' Cuts at the first dot anywhere in the string, so "my.file.txt" gives "my", and a dot in a
    ''' folder name cuts the path there.
    ''' </summary>
    Friend Function remove_tag(ByVal aq As String) As String    'tag being the final .?????? after the file name
        Dim a As Int16
        Dim tp As String
        tp = ""
        For a = 1 To Len(aq)
            If Mid(aq, a, 1) = "." Then Exit For
            tp += Mid(aq, a, 1)
        Next
        Return tp

    End Function

    ''' <summary>
    ''' Keeps the path up to and including the last backslash, e.g. "C:\a\b.txt" gives "C:\a\"; no
    ''' backslash gives "".
    ''' </summary>
    Friend Function remove_filename(ByVal aq As String) As String
        Dim a As Int16, setl As Int16 = -1

        For a = 1 To Len(aq)
            If Mid(aq, a, 1) = "\" Then setl = a
        Next
        If setl = -1 Then Return ""
        Return Microsoft.VisualBasic.Left(aq, setl)

    End Function

    ''' <summary>
    ''' Skips leading characters until the first digit or dot, then lets Val read from there and
    ''' returns the number as text. For "abc12.5x", af stops at 4, rot becomes "12.5x", and Val
    ''' gives 12.5, so the result is "12.5". A sign before the first digit is skipped with the other
    ''' leading text, and no digit or dot returns "".
    ''' </summary>
    Friend Function get_a_value(ByVal rot As String) As String
        Dim af As Int16
        Dim skye As Boolean
        If rot = "" Then Return ""
        On Error GoTo erak
        skye = False
        For af = 1 To Len(rot)
            If (Asc(Mid(rot, af, 1)) > 47) And (Asc(Mid(rot, af, 1)) < 58) Then
                skye = True
                Exit For
            Else
                If Mid(rot, af, 1) = "." Then
                    skye = True
                    Exit For
                End If
            End If
        Next
        If skye = True Then
            If af > 1 Then rot = Microsoft.VisualBasic.Right(rot, Len(rot) - (af - 1))
            Return Val(rot)
        End If
        Return ""
erak:
        ' On a runtime error the message is shown and 0 is returned, which converts to "0".
        MsgBox("Error Occurred in function get_a_value. Setting to zero:  " + rot)
        Return 0

    End Function

    ''' <summary>
    ''' The angle is in degrees with 0 along +y; x is the sine part, so 90 degrees gives x = dist.
    ''' </summary>
    Friend Function get_ofst_x(ByVal sank As Single, ByVal dist As Single) As Double

        Return Math.Sin(sank * one_degree) * dist

    End Function

    ''' <summary>
    ''' y is the cosine part, so 0 degrees gives y = dist and 180 gives -dist.
    ''' </summary>
    Friend Function get_ofst_y(ByVal sank As Single, ByVal dist As Single) As Double

        Return Math.Cos(sank * one_degree) * dist

    End Function

    ''' <summary>
    ''' Scales the direction by a different extent in each band: below 91 uses et and nt, below 181
    ''' et and st, below 271 wt and st, and otherwise wt and nt, then rounds to roun decimals. For
    ''' sank 45, et 100, nt 50 and roun 0, x = Round(70.71) = 71 and y = Round(35.36) = 35. The
    ''' bands test &lt; 91, so 90.5 still falls in the first.
    ''' </summary>
    Friend Sub get_xy(ByVal sank As Single, ByVal nt As Double, ByVal st As Double, ByVal et As Double, ByVal wt As Double, ByVal roun As Byte)

        If sank < 91 Then
            pixel_x = Math.Round(Math.Sin(sank * one_degree) * et, roun)
            pixel_y = Math.Round(Math.Cos(sank * one_degree) * nt, roun)
        Else
            If sank < 181 Then
                pixel_x = Math.Round(Math.Sin(sank * one_degree) * et, roun)
                pixel_y = Math.Round(Math.Cos(sank * one_degree) * st, roun)
            Else
                If sank < 271 Then
                    pixel_x = Math.Round(Math.Sin(sank * one_degree) * wt, roun)
                    pixel_y = Math.Round(Math.Cos(sank * one_degree) * st, roun)
                Else
                    pixel_x = Math.Round(Math.Sin(sank * one_degree) * wt, roun)
                    pixel_y = Math.Round(Math.Cos(sank * one_degree) * nt, roun)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same band choice as get_xy, without rounding.
    ''' </summary>
    Friend Sub get_xy_dub(ByVal sank As Single, ByVal nt As Double, ByVal st As Double, ByVal et As Double, ByVal wt As Double)

        If sank < 91 Then
            pixel_x = Math.Sin(sank * one_degree) * et
            pixel_y = Math.Cos(sank * one_degree) * nt
        Else
            If sank < 181 Then
                pixel_x = Math.Sin(sank * one_degree) * et
                pixel_y = Math.Cos(sank * one_degree) * st
            Else
                If sank < 271 Then
                    pixel_x = Math.Sin(sank * one_degree) * wt
                    pixel_y = Math.Cos(sank * one_degree) * st
                Else
                    pixel_x = Math.Sin(sank * one_degree) * wt
                    pixel_y = Math.Cos(sank * one_degree) * nt
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Text after the last backslash, e.g. "C:\a\b.txt" gives "b.txt"; without a backslash it gives
    ''' "", not the whole string.
    ''' </summary>
    Friend Function get_filename(ByVal aq As String) As String
        Dim a As Int16, setl As Int16 = -1

        For a = 1 To Len(aq)
            If Mid(aq, a, 1) = "\" Then setl = a
        Next
        If setl = -1 Then Return ""
        Return Microsoft.VisualBasic.Right(aq, Len(aq) - setl)

    End Function
    ''' <summary>
    ''' Bearing in degrees from source to target, 0 toward +y and rising through +x. Atan of
    ''' |dx|/|dy| gives the base angle, then the quadrant corrects it: (1,-1) gives 180-45 = 135,
    ''' (-1,-1) gives 180+45 = 225, and (-1,1) gives 360-45 = 315. When dy = 0 the division gives
    ''' infinity and Atan gives 90 (270 when dx &lt; 0); identical points give NaN.
    ''' </summary>
    Friend Function get_bearing(ByVal sourcex As Double, ByVal sourcey As Double, ByVal targx As Double, ByVal targy As Double) As Double
        Dim ra As Double

        sourcex = targx - sourcex
        sourcey = targy - sourcey
        ra = Math.Atan(Math.Abs(sourcex) / Math.Abs(sourcey)) / one_degree

        If (sourcex > 0) And (sourcey < 0) Then ra = 180 - ra
        If (sourcex <= 0) And (sourcey <= 0) Then ra = 180 + ra
        If (sourcex < 0) And (sourcey > 0) Then ra = 360 - ra

        Return ra

    End Function

    ''' <summary>
    ''' Same computation as get_bearing.
    ''' </summary>
    Friend Function get_bearingz(ByVal sourcex As Double, ByVal sourcey As Double, ByVal targx As Double, ByVal targy As Double) As Double
        Dim ra As Double

        sourcex = targx - sourcex
        sourcey = targy - sourcey
        ra = Math.Atan(Math.Abs(sourcex) / Math.Abs(sourcey)) / one_degree

        If (sourcex > 0) And (sourcey < 0) Then ra = 180 - ra
        If (sourcex <= 0) And (sourcey <= 0) Then ra = 180 + ra
        If (sourcex < 0) And (sourcey > 0) Then ra = 360 - ra

        Return ra

    End Function


    ''' <summary>
    ''' Allows one leading + or - followed by at least one character, then digits with at most one
    ''' dot; a bare "." or "-." still passes.
    ''' </summary>
    Friend Function chk_num_text(ByVal cnum As String) As Boolean

        Dim i As Int16
        Dim decnt As Byte = 0
        cnum = Trim(cnum)
        If cnum = "" Then Return False
        If Asc(Mid(cnum, 1, 1)) = 45 Or Asc(Mid(cnum, 1, 1)) = 43 Then
            If Len(cnum) < 2 Then Return False
            cnum = Microsoft.VisualBasic.Right(cnum, Len(cnum) - 1)
        End If
        For i = 1 To Len(cnum)
            If Asc(Mid(cnum, i, 1)) = 46 Then
                decnt += 1
            Else
                If Asc(Mid(cnum, i, 1)) < 48 Then Return False
                If Asc(Mid(cnum, i, 1)) > 57 Then Return False
            End If
        Next
        If decnt > 1 Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Checks comma-separated numbers and returns the field count, e.g. "1.5,-2,3" gives 3. In each
    ''' field only the first character may be - or a space, and a second dot returns -1. Any other
    ''' character gives -3, a trailing comma gives -2, and an empty string gives 0.
    ''' </summary>
    Friend Function chk_mult_negnumber_string_is_lega(ByVal rot As String) As Int16
        'for comma seperated values ... can be negative thouygh
        Dim a, bcd As Int16, qw, setc, cm As Boolean, er As Boolean
        bcd = 1
        If rot = "" Then Return 0
        setc = False
        cm = False
        For a = 1 To Len(rot)
            qw = False
            er = False
            If setc = False Then
                If Mid(rot, a, 1) = "-" Then qw = True
                If Mid(rot, a, 1) = " " Then qw = True
            End If
            ' Set after the first character of a field, so - and space pass only at the start of
            ' one; a comma clears it again.
            setc = True
            If Mid(rot, a, 1) = "," Then
                er = True
                qw = True
                setc = False
                cm = False
                bcd = bcd + 1
            Else
                If (Asc(Mid(rot, a, 1)) <= 57) And (Asc(Mid(rot, a, 1)) >= 48) Then qw = True
                If Mid(rot, a, 1) = "." Then
                    If cm Then Return -1
                    qw = True
                    cm = True
                End If
            End If
            If qw = False Then Return -3
        Next
        ' er is reset for every character, so here it holds only if the string ended with a comma.
        If er Then Return -2
        Return bcd

    End Function

    ''' <summary>
    ''' Digits always pass and anything above '9' fails. With tstr = 0 the only other character
    ''' allowed is the dot, any number of times; with any other tstr, every character below '0',
    ''' such as -, space or comma, passes.
    ''' </summary>
    Friend Function chk_number_string_is_legal(ByVal rot As String, ByVal tstr As Byte) As Boolean

        Dim a As Int16
        If rot = "" Then Return False
        For a = 1 To Len(rot)
            If Asc(Mid(rot, a, 1)) > 57 Then Return False
            If Asc(Mid(rot, a, 1)) < 48 Then
                If (tstr = 0) And (Mid(rot, a, 1) <> ".") Then Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Allows - only as the first character, plus digits and dots; the number of dots is not
    ''' limited.
    ''' </summary>
    Friend Function chk_negnumber_string_is_legal(ByVal rot As String) As Boolean

        Dim a As Int16, er As Boolean
        If rot = "" Then Return False
        For a = 1 To Len(rot)
            er = False
            If (a = 1) Then If Mid(rot, a, 1) = "-" Then er = True
            If (Asc(Mid(rot, a, 1)) <= 57) And (Asc(Mid(rot, a, 1)) >= 48) Then er = True
            If Mid(rot, a, 1) = "." Then er = True
            If er = False Then Return False
        Next
        Return True

    End Function

End Module
