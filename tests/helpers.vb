''' <summary>
''' Reaches Form1's private members, writes the files a test reads, and answers the message boxes
''' that a call shows.
''' </summary>
Module helpers

    Private Const bf As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Friend Function new_form() As dxf_convert.Form1
        Dim f As New dxf_convert.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Friend Sub end_form(ByVal f As dxf_convert.Form1)
        set_m(Nothing, "changes", False)
        f.Close()
        f.Dispose()
    End Sub

    ' a member of Form1, or of the routines module when f is Nothing
    Friend Function get_m(ByVal f As Object, ByVal n As String) As Object
        Dim t As Type = If(f Is Nothing, GetType(dxf_convert.Form1).Assembly.GetType("dxf_convert.routines"), f.GetType)
        Dim fi As FieldInfo = t.GetField(n, bf)
        If fi IsNot Nothing Then Return fi.GetValue(f)
        Return t.GetProperty(n, bf).GetValue(f, Nothing)
    End Function

    Friend Sub set_m(ByVal f As Object, ByVal n As String, ByVal v As Object)
        Dim t As Type = If(f Is Nothing, GetType(dxf_convert.Form1).Assembly.GetType("dxf_convert.routines"), f.GetType)
        t.GetField(n, bf).SetValue(f, v)
    End Sub

    Friend Function run_m(ByVal f As Object, ByVal n As String, ByVal ParamArray a() As Object) As Object
        Return f.GetType.GetMethod(n, bf).Invoke(f, a)
    End Function

    ' raises a click handler as the control would
    Friend Sub click(ByVal f As Object, ByVal n As String)
        run_m(f, n, Nothing, EventArgs.Empty)
    End Sub

    ' runs act, answering every message box it shows with ans; returns how many were shown
    Friend Function answer(ByVal ans As DialogResult, ByVal act As Action) As Integer
        Dim n As Integer = 0
        Dim t As New Timer
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   If o.Modal Then
                                       o.DialogResult = ans
                                       n = n + 1
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return n
    End Function

    ' a DXF file from its pairs, written one to a line; "|" separates them
    Friend Function dxf_file(ByVal pairs As String) As String
        Dim fn As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(fn, Replace(pairs, "|", vbCrLf) & vbCrLf)
        Return fn
    End Function

    ' layers WALLS, TREES (a tree-centre layer) and OLD (off); on WALLS a circle, an ellipse circle,
    ' a point, an insert and a line of each kind L, A, E; on TREES a circle, a point and an insert;
    ' on OLD a polyline segment
    Friend Const plan As String = _
        "8812199|0|1000|11|0|0|30000|-40000|2500|0|0|" & _
        "CIRCLE(C)|L0|X-1|Q-1|A1000|B2000|C500|END|" & _
        "CIRCLE(C)|L1|X-1|Q-1|A8000|B-8000|C500|END|" & _
        "CIRCLE(E)|L0|X-1|Q-1|A2000|B2000|C300|END|" & _
        "POINT(P)|L0|X-1|Q-1|A3000|B-4000|END|" & _
        "POINT(P)|L1|X-1|Q-1|A6000|B-1000|END|" & _
        "INSERT(B)|L1|X-1|A5000|B-6000|U1|Q-1|V1|W0|Y0|END|" & _
        "INSERT(B)|L0|X-1|A7000|B-3000|U1|Q-1|V1|W0|Y1|END|" & _
        "LINE(L)|L0|X-1|Q-1|A0|B0|C30000|D-40000|E50000|END|" & _
        "LINE(A)|L0|X-1|Q-1|A0|B0|C1000|D-1000|E1414|END|" & _
        "LINE(E)|L0|X-1|Q-1|A0|B-1000|C1000|D-2000|E1414|END|" & _
        "LINE(P)|L2|X-1|Q-1|A0|B0|C0|D-1000|E1000|END|" & _
        "K3|LAYER|MWalls|NTrue|O7|END|LAYER|MTrees|NTrue|O3|END|LAYER|MOld|NFalse|O1|END|" & _
        "P1|CLAYER|MTrees|END|ENDSTAK"

    ' a form with the plan opened as Files > Open Plan Builder File... opens it
    Friend Function plan_form() As dxf_convert.Form1
        Dim f = new_form()
        run_m(f, "loada_pb", dxf_file(plan))
        Return f
    End Function

    ' counts of pixels of colour c in the drawing
    Friend Function pixels(ByVal f As Object, ByVal c As Color) As Integer
        Dim b As Bitmap = CType(get_m(f, "pb_main"), PictureBox).Image
        Dim n As Integer = 0
        For x As Integer = 0 To b.Width - 1
            For y As Integer = 0 To b.Height - 1
                If b.GetPixel(x, y).ToArgb = c.ToArgb Then n = n + 1
            Next
        Next
        Return n
    End Function

    ' the drawn totals of dspar: lines, circles, points, inserts, then the tree-centre circles,
    ' points and inserts
    Friend Function totals(ByVal f As Object) As Integer()
        Return New String() {"tota_linez", "tota_circlez", "tota_pointz", "tota_inserts", "tota_c_circlez", "tota_c_pointz", "tota_c_inserts"}.Select(Function(n) CInt(get_m(f, n))).ToArray
    End Function

    ' rows of kind k as (x1, y1, x2, y2)
    Friend Function rows_of(ByVal f As Object, ByVal k As Short) As List(Of Double())
        Dim ka As Short(,) = get_m(f, "lipoka")
        Dim da As Double(,) = get_m(f, "lipod")
        Dim r As New List(Of Double())
        For i As Integer = 0 To get_m(f, "lipoo_total") - 1
            If ka(0, i) = k Then r.Add(New Double() {da(0, i), da(1, i), da(2, i), da(3, i)})
        Next
        Return r
    End Function

    Friend Function import_dxf(ByVal f As Object, ByVal pairs As String) As Boolean
        Dim ok As Boolean
        answer(DialogResult.Yes, Sub() ok = run_m(f, "load_dxf_filaa", dxf_file(pairs)))
        Return ok
    End Function

End Module
