''' <summary>
''' The plug-in's jobs on drawings opened through the AutoCAD stand-in, as AutoCAD would run them. The
''' tests share the active document, so they are in one class and run one at a time.
''' </summary>
Public Class YJKTests
    ' Layer 墙边线, colour 5 and off.
    Private Const Drawing As String = "0
SECTION
2
TABLES
0
LAYER
2
墙边线
62
-5
0
ENDSEC
0
EOF
"
    ''' <summary>
    ''' The sample drawing is read from the test output folder; the TcYJK tests run on it, and the
    ''' failing-step test copies it with one extra entity.
    ''' </summary>
    Private ReadOnly Sample As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.dxf")

    ' Opens Drawing from a folder of its own, holding no pattern file, as the active document.
    Private Function OpenDrawing() As YJK
        ' A new GUID folder for each call means no earlier drawing or other file sits beside this
        ' one.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "drawing.dxf")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, Drawing)
        ' The opened document is made active before the YJK is created, and the tests reach it
        ' again through Application.DocumentManager.MdiActiveDocument.
        Application.DocumentManager.MdiActiveDocument = Application.DocumentManager.Open(path)
        Return New YJK
    End Function

    ''' <summary>
    ''' Looks up the working database's layer table on each call rather than keeping it, so a later
    ''' call sees the table as it is then.
    ''' </summary>
    Private Function Layers() As LayerTable
        Return HostApplicationServices.WorkingDatabase.LayerTableId.GetObject(OpenMode.ForRead)
    End Function

    <Fact>
    Public Sub EntityHatchLeavesNoHatchForAPatternNoFileDefinesAndHatchesWithAN31C()
        Dim yjk As YJK = OpenDrawing()
        Dim square As New Polyline With {.Closed = True}
        For Each corner As Point2d In {New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 10), New Point2d(0, 10)}
            ' Each vertex is inserted at NumberOfVertices, that is, appended at the end, giving a
            ' closed 10 by 10 square from 0,0 to 10,10.
            square.AddVertexAt(square.NumberOfVertices, corner, 0, 0, 0)
        Next
        yjk.AddEnt(square)
        ' The editor's SelectAll returns Error status when no entity matches, so a status check on
        ' this HATCH filter shows whether any hatch exists in model space.
        Dim hatches As New SelectionFilter({New TypedValue(DxfCode.Start, "HATCH")})
        Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ' EntityHatch should return Nothing for ARMORED, and the next check confirms that the
        ' attempt also left no hatch entity behind.
        Assert.Null(yjk.EntityHatch(square, "墙填充", "ARMORED", 25))
        Assert.Equal(PromptStatus.Error, editor.SelectAll(hatches).Status)
        Dim hatch As Hatch = yjk.EntityHatch(square, "墙填充", "AN31C", 500)
        Assert.Equal("AN31C", hatch.PatternName)
        ' Exactly one hatch must exist now, the one just returned, so the ARMORED attempt added
        ' nothing.
        Assert.Equal({hatch.ObjectId}, editor.SelectAll(hatches).Value.GetObjectIds())
    End Sub

    <Fact>
    Public Sub GetTextStyleIDFallsBackToStandard()
        Dim yjk As YJK = OpenDrawing()
        Dim created As ObjectId = yjk.CreateTextStyle("Tssd_Rein", "Tssdeng.shx", "Tssdchn.shx")

        Assert.Equal(created, yjk.GetTextStyleID("Tssd_Rein"))
        ' A missing style name should give the id of the Standard text style, not a null id.
        Assert.Equal("Standard", CType(yjk.GetTextStyleID("NoSuchStyle").GetObject(OpenMode.ForRead), TextStyleTableRecord).Name)
    End Sub

    <Fact>
    Public Sub CreateLayerLeavesAnExistingLayerAsItIs()
        Dim yjk As YJK = OpenDrawing()

        ' 墙边线 already exists, so CreateLayer returns a null id, and its colour 3 must neither
        ' replace colour 5 nor turn the layer on.
        Assert.True(yjk.CreateLayer("墙边线", 3).IsNull)
        Dim layer As LayerTableRecord = Layers()("墙边线").GetObject(OpenMode.ForRead)
        Assert.Equal("5", layer.Color.ToString())
        Assert.True(layer.IsOff)
    End Sub

    <Fact>
    Public Sub ShowLayerAndHideLayerTurnALayerOnAndOffAndPassOverAMissingOne()
        Dim yjk As YJK = OpenDrawing()
        ' The asserts read this one record after each call rather than reopening it from the
        ' table.
        Dim layer As LayerTableRecord = Layers()("墙边线").GetObject(OpenMode.ForRead)

        yjk.ShowLayer("墙边线")
        Assert.False(layer.IsOff)
        yjk.HideLayer("墙边线")
        Assert.True(layer.IsOff)
        ' Showing or hiding a missing layer must not throw and must not create the layer.
        yjk.ShowLayer("NoSuchLayer")
        yjk.HideLayer("NoSuchLayer")
        Assert.False(Layers().Has("NoSuchLayer"))
    End Sub

    ''' <summary>
    ''' Counts the forms other than Form1 that the timer meets during a run; RunTcYJK resets it at
    ''' the start.
    ''' </summary>
    Private MessageBoxes As Integer

    ' Runs TcYJK on the drawing and returns the listing. The dialog is filled in and confirmed, or, unless
    ' confirm, closed as its close box does; each message box is counted and closed.
    Private Function RunTcYJK(drawing As String, confirm As Boolean) As String
        MessageBoxes = 0
        ' A Windows Forms timer ticks through the message loop of the thread that runs the
        ' command, so it fires while a modal dialog or message box is pumping messages.
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                ' The open forms are copied to a list first, since closing a form changes
                ' Application.OpenForms during the loop.
                For Each form As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                    If TypeOf form IsNot Form1 Then MessageBoxes += 1
                    If TypeOf form IsNot Form1 OrElse Not confirm Then
                        form.Close()
                        Continue For
                    End If
                    ' Style Tssd_Rein, height 250 and width factor 0.8 are the values that the
                    ' sample test expects on the TEXT line for 说明.
                    form.Controls("ComboBox1").Text = "Tssd_Rein"
                    form.Controls("TextBox1").Text = "250"
                    form.Controls("TextBox6").Text = "0.8"
                    For Each box As String In {"CheckBox2", "CheckBox3", "CheckBox5"}
                        CType(form.Controls(box), Windows.Forms.CheckBox).Checked = True
                    Next
                    ' Clicking AcceptButton confirms the dialog as pressing Enter would.
                    form.AcceptButton.PerformClick()
                Next
            End Sub
        Dim output As New IO.StringWriter, console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(output)
        timer.Start()
        ' Main takes the drawing path and then the command name; the timer runs for the whole
        ' command, and every run here must end with exit code 0.
        Dim exitCode As Integer = RunCommand.Main({drawing, "tcyjk"})
        timer.Stop()
        System.Console.SetOut(console)
        Assert.Equal(0, exitCode)
        Return output.ToString()
    End Function

    <Fact>
    Public Sub TcYJKTidiesTheSampleDrawing()
        Dim listing As String = RunTcYJK(Sample, True)

        ' A confirmed run on the sample must raise no message box, so no step may fail.
        Assert.Equal(0, MessageBoxes)
        For Each expected As String In {
                "Command: Z E REGEN",
                "LAYER 梁附加箍筋 colour 11 lineweight ByLineWeightDefault on",
                "LAYER 楼板正筋钢筋 colour 1,2,3 lineweight ByLineWeightDefault off",
                "LAYER 墙洞门 colour 190 lineweight ByLineWeightDefault on",
                "LAYER Y方向梁原位标注 colour 7",
                "LWPOLYLINE 旧多段线 0,1000 100,1000 100,1100 width 20 closed", "POLYLINE 三维多段线",
                "HATCH 柱填充 pattern AN31C scale 500",
                "LWPOLYLINE 墙边线 0,200 0,0 1000,0 1000,200 0,200 width 0 closed",
                "LWPOLYLINE 墙边线 2000,200 2000,0 3000,0 3000,200 2000,200 width 0 closed",
                "LWPOLYLINE 梁附加箍筋 50,2100 50,2000 width 35",
                "LWPOLYLINE 楼板负筋钢筋 0,3000 500,3000 width 45",
                "LWPOLYLINE 楼板正筋钢筋 0,3100 500,3100 width 45",
                "LWPOLYLINE 梁附加吊筋 0,3200 100,3300 width 35",
                "LINE 砼梁 0,4000 1000,4000 linetype 虚线 scale 0.0005",
                "LINE X方向梁集中标注 0,5000 0,5100", "LINE Y方向梁集中标注 0,5000 100,5000",
                "LINE X方向梁集中标注 0,5000 0,4900", "LINE Y方向梁集中标注 0,5000 -100,4964",
                "第一行" & vbCrLf & "第二行", "TEXT 说明 ""第二行"" at 0,5500 alignment 0,0 height 250 rotation 0 style Tssd_Rein width factor 0.8",
                "TEXT 楼板正筋文字 ""C10@150""",
                "TEXT X方向梁集中标注 ""KL1(2)""", "TEXT Y方向梁集中标注 ""200x500""",
                "TEXT X方向梁原位标注 ""2C20"" at 0,8000 alignment 0,7950",
                "TEXT Y方向梁原位标注 ""3C22"" at 1000,8000 alignment 950,8000"}
            Assert.Contains(expected, listing)
        Next
        ' Regex.Matches counts the occurrences; two wall hatches must appear, as many as the two
        ' 墙边线 outlines listed above.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(listing, "HATCH 墙填充 pattern AN31C").Count)
        ' The vbLf prefix matches only a line that begins with POLYLINE 旧多段线, since the expected
        ' LWPOLYLINE 旧多段线 line also contains that text.
        For Each gone As String In {vbLf & "POLYLINE 旧多段线", " 砼墙 ", "MTEXT", "C8@200"}
            Assert.DoesNotContain(gone, listing)
        Next
    End Sub

    <Fact>
    Public Sub TcYJKLeavesTheDrawingAsItIsWhenTheDialogIsClosed()
        Dim listing As String = RunTcYJK(Sample, False)

        ' With the dialog closed, nothing may change: there is no regen, 墙洞门 keeps colour 1 and
        ' lineweight 30, and the MTEXT stays.
        Assert.DoesNotContain("Command: Z E REGEN", listing)
        Assert.Contains("LAYER 墙洞门 colour 1 lineweight 30 on", listing)
        Assert.Contains("MTEXT 说明", listing)
    End Sub

    <Fact>
    Public Sub TcYJKStopsAtAFailingStepAndShowsTheError()
        ' A TEXT on 砼墙 is no curve, so the wall outlines can't be made.
        Dim drawing As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".dxf")
        ' A TEXT entity is inserted as the first entity of the ENTITIES section, and DXF group
        ' code 8 gives its layer as 砼墙.
        IO.File.WriteAllText(drawing, IO.File.ReadAllText(Sample).Replace("ENTITIES" & vbLf, "ENTITIES" & vbLf & "0" & vbLf & "TEXT" & vbLf & "8" & vbLf & "砼墙" & vbLf))
        Dim listing As String = RunTcYJK(drawing, True)

        ' Exactly one message box is expected, the one that shows the error of the failing step.
        Assert.Equal(1, MessageBoxes)
        ' The 砼墙 line stays, no outline is drawn, and the 说明 MTEXT that a confirmed run converts
        ' is still there.
        Assert.Contains("LINE 砼墙 0,0 1000,0", listing)
        Assert.DoesNotContain("墙边线 0,200", listing)
        Assert.Contains("MTEXT 说明", listing)
    End Sub

    <Fact>
    Public Sub RunCommandSaysSoWhenNoMethodCarriesTheCommand()
        ' An unknown command name makes Main return 1.
        Assert.Equal(1, RunCommand.Main({Sample, "NoSuchCommand"}))
    End Sub
End Class
