''' <summary>
''' Files > Export as PDA aqx File...: dsp_scrna(9) then dsp_scrna(2, name), as the handler runs them.
''' </summary>
Public Class aqf_export_tests

    ' the header's unit and count, then each record's id followed by its doubles
    Private Shared Function read_aqf(ByVal fn As String, ByRef unit As Short, ByRef cnt As Integer) As List(Of Double())
        Dim r As New List(Of Double())
        Using br As New IO.BinaryReader(IO.File.OpenRead(fn))
            Assert.Equal(7729011, br.ReadInt32)
            br.ReadDouble()
            br.ReadDouble()
            unit = br.ReadInt16
            For i As Integer = 1 To 12
                br.ReadDouble()
            Next
            cnt = br.ReadInt32
            Do
                Dim id As Byte = br.ReadByte
                If id = 77 Then Exit Do
                Dim nd As Integer = If(id = 1, 4, If(id = 2 Or id = 20, 3, 2))
                r.Add(New Double() {id}.Concat(Enumerable.Range(1, nd).Select(Function(k) br.ReadDouble)).ToArray)
            Loop
            Assert.Equal(br.BaseStream.Length, br.BaseStream.Position)
        End Using
        Return r
    End Function

    Private Shared Function export(ByVal f As Object, ByRef unit As Short, ByRef cnt As Integer) As List(Of Double())
        Dim fn As String = IO.Path.GetTempFileName
        run_m(f, "dsp_scrna", CShort(9), "")
        run_m(f, "dsp_scrna", CShort(2), fn)
        Return read_aqf(fn, unit, cnt)
    End Function

    <Fact>
    Public Sub export_records()
        Dim f = plan_form()
        Dim unit As Short, cnt As Integer
        Dim r = export(f, unit, cnt)
        Assert.Equal(CShort(1000), unit)
        Assert.Equal(r.Count, cnt)
        ' the insert on WALLS and the segment on the switched-off layer OLD are left out
        Assert.Equal(New Double() {2, 20, 2, 4, 40, 50, 1, 1, 1}, r.Select(Function(x) x(0)).ToArray)
        Assert.Equal(New Double() {2, 1000, 2000, 500}, r(0))
        Assert.Equal(New Double() {40, 6000, -1000}, r(4))
        Assert.Equal(New Double() {50, 5000, -6000}, r(5))
        Assert.Equal(New Double() {1, 0, 0, 30000, -40000}, r(6))
        ' Advanced: ignore arc, ellipse line and ellipse circle conversion
        For Each m In New String() {"igarc", "igelli", "igellic"}
            CType(get_m(f, m), ToolStripMenuItem).PerformClick()
        Next
        r = export(f, unit, cnt)
        Assert.Equal(New Double() {2, 20, 4, 40, 50, 1}, r.Select(Function(x) x(0)).ToArray)
        Assert.Equal(6, cnt)
        end_form(f)
    End Sub

End Class
