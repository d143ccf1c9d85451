' Post-processes the active structural drawing after a settings dialog is confirmed. It maps RGB
' layer colours back to index colours and converts old 2D polylines. It adds annotation and fill
' layers and a text style, hatches columns, and rebuilds and hatches wall outlines. It widens bar
' lines, sorts beam leaders and texts into X or Y layers by angle, explodes MText and restyles all
' single-line text. Each step has its own transaction and selects with SelectAll and a filter, so
' it sees what earlier steps committed. Helpers open nested transactions, and ToPL chains wall
' curves into closed outlines and hatches them through EntityHatch.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

''' <summary>
''' Holds the TcYJK command and the helpers it calls. The helpers fetch the active or working
''' database themselves rather than receiving it, so they act on whatever drawing is current.
''' </summary>
Public Class YJK
    ''' <summary>
    ''' Registered as the TcYJK command. The whole run works on the active document, which stays
    ''' locked until the end or until the dialog is dismissed.
    ''' </summary>
    <CommandMethod("TcYJK")> Public Sub TcYJK()
        ' A runtime error stops the command: the failing step's transaction is disposed without
        ' its Commit, the later steps do not run, and the error is shown at the end.
        On Error GoTo 1001
        Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = MyDoc.Database
        ' The lock is released on both exits: right after a cancelled dialog, and after the error
        ' label at the end, which a normal run also falls through to.
        Dim myDocumentLock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument()
        Dim f As Form1
        f = New Form1()
        ' The steps below run only when the dialog is confirmed with OK.
        If f.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            myDocumentLock.Dispose()
            Exit Sub
        End If
        ' The dialog values are copied out as raw strings. The text step near the end turns HEIGHT
        ' and CC_RX into numbers with Val and passes TextSizeStyle to GetTextStyleID, while the
        ' check boxes are read later straight from f.
        Dim TextSizeStyle As String = f.ComboBox1.Text
        Dim DimStyle As String = f.ComboBox2.Text
        Dim DimText_Size As String = f.ComboBox3.Text
        Dim DimArrow_Size As String = f.ComboBox4.Text
        Dim HatchColor As String = f.ComboBox5.Text
        Dim HEIGHT As String = f.TextBox1.Text
        Dim BL_STOR_ As String = f.TextBox2.Text
        Dim LayerName As String = f.TextBox3.Text
        Dim Dim_Gap_FAC As String = f.TextBox4.Text
        Dim STOR_SH_ As String = f.TextBox5.Text
        Dim CC_RX As String = f.TextBox6.Text
        Dim CC_RY As String = f.TextBox7.Text
        Dim TRANSCN_ As String = f.TextBox8.Text
        Dim TRANSFN_ As String = f.TextBox9.Text
        Dim COL_FILL As String = f.TextBox10.Text

        ' The list position of each RGB string is used as its colour index, so the order of the
        ' Add calls matters: there are 256 entries, at positions 0 to 255. Some strings occur
        ' twice and IndexOf returns the first position, so "255,0,0", which sits at positions 1
        ' and 10, maps to 1, and "255,255,255", at 7 and 255, maps to 7.
        Dim AutoCadColor As New ArrayList
        '添加数组内容
        AutoCadColor.Add("0,0,0")
        AutoCadColor.Add("255,0,0")
        AutoCadColor.Add("255,255,0")
        AutoCadColor.Add("0,255,0")
        AutoCadColor.Add("0,255,255")
        AutoCadColor.Add("0,0,255")
        AutoCadColor.Add("255,0,255")
        AutoCadColor.Add("255,255,255")
        AutoCadColor.Add("128,128,128")
        AutoCadColor.Add("192,192,192")
        AutoCadColor.Add("255,0,0")
        AutoCadColor.Add("255,127,127")
        AutoCadColor.Add("204,0,0")
        AutoCadColor.Add("204,102,102")
        AutoCadColor.Add("153,0,0")
        AutoCadColor.Add("153,76,76")
        AutoCadColor.Add("127,0,0")
        AutoCadColor.Add("127,63,63")
        AutoCadColor.Add("76,0,0")
        AutoCadColor.Add("76,38,38")
        AutoCadColor.Add("255,63,0")
        AutoCadColor.Add("255,159,127")
        AutoCadColor.Add("204,51,0")
        AutoCadColor.Add("204,127,102")
        AutoCadColor.Add("153,38,0")
        AutoCadColor.Add("153,95,76")
        AutoCadColor.Add("127,31,0")
        AutoCadColor.Add("127,79,63")
        AutoCadColor.Add("76,19,0")
        AutoCadColor.Add("76,47,38")
        AutoCadColor.Add("255,127,0")
        AutoCadColor.Add("255,191,127")
        AutoCadColor.Add("204,102,0")
        AutoCadColor.Add("204,153,102")
        AutoCadColor.Add("153,76,0")
        AutoCadColor.Add("153,114,76")
        AutoCadColor.Add("127,63,0")
        AutoCadColor.Add("127,95,63")
        AutoCadColor.Add("76,38,0")
        AutoCadColor.Add("76,57,38")
        AutoCadColor.Add("255,191,0")
        AutoCadColor.Add("255,223,127")
        AutoCadColor.Add("204,153,0")
        AutoCadColor.Add("204,178,102")
        AutoCadColor.Add("153,114,0")
        AutoCadColor.Add("153,133,76")
        AutoCadColor.Add("127,95,0")
        AutoCadColor.Add("127,111,63")
        AutoCadColor.Add("76,57,0")
        AutoCadColor.Add("76,66,38")
        AutoCadColor.Add("255,255,0")
        AutoCadColor.Add("255,255,127")
        AutoCadColor.Add("204,204,0")
        AutoCadColor.Add("204,204,102")
        AutoCadColor.Add("153,153,0")
        AutoCadColor.Add("153,153,76")
        AutoCadColor.Add("127,127,0")
        AutoCadColor.Add("127,127,63")
        AutoCadColor.Add("76,76,0")
        AutoCadColor.Add("76,76,38")
        AutoCadColor.Add("191,255,0")
        AutoCadColor.Add("223,255,127")
        AutoCadColor.Add("153,204,0")
        AutoCadColor.Add("178,204,102")
        AutoCadColor.Add("114,153,0")
        AutoCadColor.Add("133,153,76")
        AutoCadColor.Add("95,127,0")
        AutoCadColor.Add("111,127,63")
        AutoCadColor.Add("57,76,0")
        AutoCadColor.Add("66,76,38")
        AutoCadColor.Add("127,255,0")
        AutoCadColor.Add("191,255,127")
        AutoCadColor.Add("102,204,0")
        AutoCadColor.Add("153,204,102")
        AutoCadColor.Add("76,153,0")
        AutoCadColor.Add("114,153,76")
        AutoCadColor.Add("63,127,0")
        AutoCadColor.Add("95,127,63")
        AutoCadColor.Add("38,76,0")
        AutoCadColor.Add("57,76,38")
        AutoCadColor.Add("63,255,0")
        AutoCadColor.Add("159,255,127")
        AutoCadColor.Add("51,204,0")
        AutoCadColor.Add("127,204,102")
        AutoCadColor.Add("38,153,0")
        AutoCadColor.Add("95,153,76")
        AutoCadColor.Add("31,127,0")
        AutoCadColor.Add("79,127,63")
        AutoCadColor.Add("19,76,0")
        AutoCadColor.Add("47,76,38")
        AutoCadColor.Add("0,255,0")
        AutoCadColor.Add("127,255,127")
        AutoCadColor.Add("0,204,0")
        AutoCadColor.Add("102,204,102")
        AutoCadColor.Add("0,153,0")
        AutoCadColor.Add("76,153,76")
        AutoCadColor.Add("0,127,0")
        AutoCadColor.Add("63,127,63")
        AutoCadColor.Add("0,76,0")
        AutoCadColor.Add("38,76,38")
        AutoCadColor.Add("0,255,63")
        AutoCadColor.Add("127,255,159")
        AutoCadColor.Add("0,204,51")
        AutoCadColor.Add("102,204,127")
        AutoCadColor.Add("0,153,38")
        AutoCadColor.Add("76,153,95")
        AutoCadColor.Add("0,127,31")
        AutoCadColor.Add("63,127,79")
        AutoCadColor.Add("0,76,19")
        AutoCadColor.Add("38,76,47")
        AutoCadColor.Add("0,255,127")
        AutoCadColor.Add("127,255,191")
        AutoCadColor.Add("0,204,102")
        AutoCadColor.Add("102,204,153")
        AutoCadColor.Add("0,153,76")
        AutoCadColor.Add("76,153,114")
        AutoCadColor.Add("0,127,63")
        AutoCadColor.Add("63,127,95")
        AutoCadColor.Add("0,76,38")
        AutoCadColor.Add("38,76,57")
        AutoCadColor.Add("0,255,191")
        AutoCadColor.Add("127,255,223")
        AutoCadColor.Add("0,204,153")
        AutoCadColor.Add("102,204,178")
        AutoCadColor.Add("0,153,114")
        AutoCadColor.Add("76,153,133")
        AutoCadColor.Add("0,127,95")
        AutoCadColor.Add("63,127,111")
        AutoCadColor.Add("0,76,57")
        AutoCadColor.Add("38,76,66")
        AutoCadColor.Add("0,255,255")
        AutoCadColor.Add("127,255,255")
        AutoCadColor.Add("0,204,204")
        AutoCadColor.Add("102,204,204")
        AutoCadColor.Add("0,153,153")
        AutoCadColor.Add("76,153,153")
        AutoCadColor.Add("0,127,127")
        AutoCadColor.Add("63,127,127")
        AutoCadColor.Add("0,76,76")
        AutoCadColor.Add("38,76,76")
        AutoCadColor.Add("0,191,255")
        AutoCadColor.Add("127,223,255")
        AutoCadColor.Add("0,153,204")
        AutoCadColor.Add("102,178,204")
        AutoCadColor.Add("0,114,153")
        AutoCadColor.Add("76,133,153")
        AutoCadColor.Add("0,95,127")
        AutoCadColor.Add("63,111,127")
        AutoCadColor.Add("0,57,76")
        AutoCadColor.Add("38,66,76")
        AutoCadColor.Add("0,127,255")
        AutoCadColor.Add("127,191,255")
        AutoCadColor.Add("0,102,204")
        AutoCadColor.Add("102,153,204")
        AutoCadColor.Add("0,76,153")
        AutoCadColor.Add("76,114,153")
        AutoCadColor.Add("0,63,127")
        AutoCadColor.Add("63,95,127")
        AutoCadColor.Add("0,38,76")
        AutoCadColor.Add("38,57,76")
        AutoCadColor.Add("0,63,255")
        AutoCadColor.Add("127,159,255")
        AutoCadColor.Add("0,51,204")
        AutoCadColor.Add("102,127,204")
        AutoCadColor.Add("0,38,153")
        AutoCadColor.Add("76,95,153")
        AutoCadColor.Add("0,31,127")
        AutoCadColor.Add("63,79,127")
        AutoCadColor.Add("0,19,76")
        AutoCadColor.Add("38,47,76")
        AutoCadColor.Add("0,0,255")
        AutoCadColor.Add("127,127,255")
        AutoCadColor.Add("0,0,204")
        AutoCadColor.Add("102,102,204")
        AutoCadColor.Add("0,0,153")
        AutoCadColor.Add("76,76,153")
        AutoCadColor.Add("0,0,127")
        AutoCadColor.Add("63,63,127")
        AutoCadColor.Add("0,0,76")
        AutoCadColor.Add("38,38,76")
        AutoCadColor.Add("63,0,255")
        AutoCadColor.Add("159,127,255")
        AutoCadColor.Add("51,0,204")
        AutoCadColor.Add("127,102,204")
        AutoCadColor.Add("38,0,153")
        AutoCadColor.Add("95,76,153")
        AutoCadColor.Add("31,0,127")
        AutoCadColor.Add("79,63,127")
        AutoCadColor.Add("19,0,76")
        AutoCadColor.Add("47,38,76")
        AutoCadColor.Add("127,0,255")
        AutoCadColor.Add("191,127,255")
        AutoCadColor.Add("102,0,204")
        AutoCadColor.Add("153,102,204")
        AutoCadColor.Add("76,0,153")
        AutoCadColor.Add("114,76,153")
        AutoCadColor.Add("63,0,127")
        AutoCadColor.Add("95,63,127")
        AutoCadColor.Add("38,0,76")
        AutoCadColor.Add("57,38,76")
        AutoCadColor.Add("191,0,255")
        AutoCadColor.Add("223,127,255")
        AutoCadColor.Add("153,0,204")
        AutoCadColor.Add("178,102,204")
        AutoCadColor.Add("114,0,153")
        AutoCadColor.Add("133,76,153")
        AutoCadColor.Add("95,0,127")
        AutoCadColor.Add("111,63,127")
        AutoCadColor.Add("57,0,76")
        AutoCadColor.Add("66,38,76")
        AutoCadColor.Add("255,0,255")
        AutoCadColor.Add("255,127,255")
        AutoCadColor.Add("204,0,204")
        AutoCadColor.Add("204,102,204")
        AutoCadColor.Add("153,0,153")
        AutoCadColor.Add("153,76,153")
        AutoCadColor.Add("127,0,127")
        AutoCadColor.Add("127,63,127")
        AutoCadColor.Add("76,0,76")
        AutoCadColor.Add("76,38,76")
        AutoCadColor.Add("255,0,191")
        AutoCadColor.Add("255,127,223")
        AutoCadColor.Add("204,0,153")
        AutoCadColor.Add("204,102,178")
        AutoCadColor.Add("153,0,114")
        AutoCadColor.Add("153,76,133")
        AutoCadColor.Add("127,0,95")
        AutoCadColor.Add("127,63,111")
        AutoCadColor.Add("76,0,57")
        AutoCadColor.Add("76,38,66")
        AutoCadColor.Add("255,0,127")
        AutoCadColor.Add("255,127,191")
        AutoCadColor.Add("204,0,102")
        AutoCadColor.Add("204,102,153")
        AutoCadColor.Add("153,0,76")
        AutoCadColor.Add("153,76,114")
        AutoCadColor.Add("127,0,63")
        AutoCadColor.Add("127,63,95")
        AutoCadColor.Add("76,0,38")
        AutoCadColor.Add("76,38,57")
        AutoCadColor.Add("255,0,63")
        AutoCadColor.Add("255,127,159")
        AutoCadColor.Add("204,0,51")
        AutoCadColor.Add("204,102,127")
        AutoCadColor.Add("153,0,38")
        AutoCadColor.Add("153,76,95")
        AutoCadColor.Add("127,0,31")
        AutoCadColor.Add("127,63,79")
        AutoCadColor.Add("76,0,19")
        AutoCadColor.Add("76,38,47")
        AutoCadColor.Add("51,51,51")
        AutoCadColor.Add("91,91,91")
        AutoCadColor.Add("132,132,132")
        AutoCadColor.Add("173,173,173")
        AutoCadColor.Add("214,214,214")
        AutoCadColor.Add("255,255,255")

        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim acLyrTbl As LayerTable
            acLyrTbl = tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            Dim sColor As String
            For Each aid As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord
                ' Every layer is opened for write because each one gets its lineweight reset
                ' below, whatever its colour.
                acLyrTblRec = tr.GetObject(aid, OpenMode.ForWrite)
                ' A layer colour whose text contains a comma is an RGB colour, and it is mapped
                ' back to an index through the list above. Indexed colours have no comma and are
                ' left as they are, and so are RGB colours that the list lacks.
                sColor = Trim(acLyrTblRec.Color.ToString) '获取颜色号
                If InStr(sColor, ",") > 0 And AutoCadColor.Contains(sColor) Then
                    '将10种标准色颜色索引改为全彩设置
                    acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, AutoCadColor.IndexOf(sColor))
                End If
                ' This layer is set to index 190 after the mapping above, so its result does not
                ' depend on its previous colour.
                If acLyrTblRec.Name = "墙洞门" Then
                    acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 190)
                End If
                ' The default weight is applied to every layer. A layer that CreateLayer later
                ' finds already present keeps this default, because CreateLayer does not touch
                ' existing layers.
                acLyrTblRec.LineWeight = LineWeight.ByLineWeightDefault
            Next
            tr.Commit()
        End Using
        '修正线宽
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            '首先转换二维多段线
            Dim filterlist(0) As TypedValue
            ' The Start code "POLYLINE" matches old-style polylines only; lightweight polylines
            ' have the type name LWPOLYLINE and are not selected here.
            filterlist(0) = New TypedValue(DxfCode.Start, "POLYLINE")
            Dim Filter As New SelectionFilter(filterlist)
            ' SelectAll returns a status other than OK when nothing matches, and then the step
            ' only commits an empty transaction; each later step follows the same pattern.
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    ' The nested transaction in Pline2dToPL opens this same object again to read
                    ' its vertices before this outer transaction erases it.
                    Dim ent As Entity = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    If TypeOf (ent) Is Polyline2d Then
                        ' Pline2dToPL adds the copy in its own nested transaction. The original is
                        ' erased on the next line, in this outer transaction.
                        Pline2dToPL(ent.ObjectId)
                        ' Only a Polyline2d is erased. 3D polylines and meshes, which the filter
                        ' selects too, get no copy and stay.
                        ent.Erase()
                    End If
                Next
            End If
            tr.Commit()
        End Using
        '创建辅助（标注）层
        CreateLayer("X方向梁集中标注", 2, "continuous", LineWeight.ByLineWeightDefault, False, True)
        CreateLayer("Y方向梁集中标注", 7, "continuous", LineWeight.ByLineWeightDefault, False, True)
        CreateLayer("X方向梁原位标注", 2, "continuous", LineWeight.ByLineWeightDefault, False, True)
        CreateLayer("Y方向梁原位标注", 7, "continuous", LineWeight.ByLineWeightDefault, False, True)
        '创建特殊字体引用》》Tssd_Rein用于箍筋字体
        CreateTextStyle("Tssd_Rein", "Tssdeng.shx", "Tssdchn.shx", 0.7)
        ' ShowLayer and HideLayer swallow their errors, so a missing layer is skipped without
        ' stopping the command.
        Call ShowLayer("梁附加箍筋")
        If f.CheckBox5.Checked Then
            Call HideLayer("楼板正筋钢筋")
        End If
        CreateLayer("墙边线", 3, "continuous", LineWeight.ByLineWeightDefault, False, True)
        ' Both fill layers are created before any hatching, because EntityHatch assigns each hatch
        ' to one of them by name and that needs the layer to exist.
        CreateLayer("墙填充", 104, "continuous", LineWeight.LineWeight013, False, True)
        CreateLayer("柱填充", 105, "continuous", LineWeight.LineWeight013, False, True)
        If f.CheckBox2.Checked Then
            '柱子RC图案填充
            Using tr As Transaction = Db.TransactionManager.StartTransaction
                Dim filterlist(0) As TypedValue
                filterlist(0) = New TypedValue(DxfCode.LayerName, "砼柱")
                Dim Filter As New SelectionFilter(filterlist)
                Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
                If psr.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet
                    ss = psr.Value
                    For Each sObj As SelectedObject In ss
                        ' Every entity on "砼柱" is cast to Polyline, so the layer must hold only
                        ' lightweight polylines; any other type raises a cast error that jumps to
                        ' the error label and ends the command.
                        Dim ent As Polyline = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                        ' EntityHatch returns Nothing when AutoCAD throws while building the
                        ' hatch, so the patterns are tried in order with their own scales: 50,
                        ' then 25, then 500. A column gets at most one hatch, since a later
                        ' pattern is tried only after the earlier one failed.
                        If EntityHatch(ent, "柱填充", "钢筋混凝土", 50) = Nothing Then
                            If EntityHatch(ent, "柱填充", "ARMORED", 25) = Nothing Then
                                '如无钢筋混凝土，装甲图案，就装AN31C图案
                                EntityHatch(ent, "柱填充", "AN31C", 500)
                            End If
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        End If
        '制作连续边墙
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(1) As TypedValue
            ' Only lightweight polylines on the wall layer are exploded here; lines and arcs
            ' already on it are left for the next step, which collects both.
            filterlist(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE")
            filterlist(1) = New TypedValue(DxfCode.LayerName, "砼墙")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    Dim ent As Polyline = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    Dim EntC As DBObjectCollection = New DBObjectCollection
                    ' Explode fills EntC with new segments that are not yet in the database and
                    ' keep the polyline's layer; they become part of the drawing only when AddEnt
                    ' appends each one to model space.
                    ent.Explode(EntC)
                    ent.Erase()
                    Dim dbent As Entity
                    For Each dbent In EntC
                        AddEnt(dbent)
                    Next
                Next
            End If
            ' This commit has to come before the next step, whose SelectAll must see the exploded
            ' segments on "砼墙".
            tr.Commit()
        End Using
        '制作布洛边墙
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(0) As TypedValue
            filterlist(0) = New TypedValue(DxfCode.LayerName, "砼墙")
            Dim Filter As New SelectionFilter(filterlist)
            ' This selection catches every entity on the wall layer, including the segments just
            ' added, and ToPL opens each one as a Curve.
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet = psr.Value
                Dim ObjIDs As ObjectId() = ss.GetObjectIds
                Dim ObjectIdC As ObjectIdCollection = New ObjectIdCollection
                Dim ObjID As ObjectId
                For Each ObjID In ObjIDs
                    ObjectIdC.Add(ObjID)
                Next
                ' A lone entity on the layer is not processed, so it is neither outlined nor
                ' erased.
                If ObjectIdC.Count > 1 Then
                    ' ToPL removes ids from ObjectIdC as it chains curves and leaves it empty,
                    ' which is why the erase loop below walks the ObjIDs array instead.
                    ToPL(ObjectIdC, "墙边线")
                    '删除多余的墙
                    For Each ObjID In ObjIDs
                        Dim acCurDb As Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
                        ' Each original is erased in its own transaction only after ToPL has read
                        ' its end points, so the outlines and their hatches already exist as
                        ' separate entities.
                        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                            Dim acEnt As Entity = acTrans.GetObject(ObjID, OpenMode.ForWrite, False)
                            acEnt.Erase()
                            acTrans.Commit()
                        End Using
                    Next
                End If
            End If
            tr.Commit()
        End Using
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            '选择梁附加箍筋
            Dim filterlist(0) As TypedValue
            filterlist(0) = New TypedValue(DxfCode.LayerName, "梁附加箍筋")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                Dim ObjIDs As ObjectId() = ss.GetObjectIds
                Dim ObjectIdC As ObjectIdCollection = New ObjectIdCollection
                Dim ObjID As ObjectId
                For Each ObjID In ObjIDs
                    ObjectIdC.Add(ObjID)
                Next
                ' As with the walls, a single entity is skipped. LinesToPL replaces each line with
                ' a two-vertex polyline of width 35 and erases the line.
                If ObjectIdC.Count > 1 Then
                    LinesToPL(ObjectIdC)
                End If
            End If
            tr.Commit()
        End Using
        '修改负筋，正筋，梁附加吊筋线宽
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(0) As TypedValue
            ' The comma-separated layer value matches any of the three layers. Every entity there
            ' must be a lightweight Polyline, because the cast raises an error for other types and
            ' ends the command; erased objects are opened too, since the last argument is True.
            filterlist(0) = New TypedValue(DxfCode.LayerName, "楼板负筋钢筋,楼板正筋钢筋,梁附加吊筋")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                Dim ObjIDs As ObjectId() = ss.GetObjectIds
                Dim ObjID As ObjectId
                For Each ObjID In ObjIDs
                    '修改线宽
                    Dim ent1 As Polyline = tr.GetObject(ObjID, OpenMode.ForWrite, True)
                    ' Widths are constant over the whole polyline in drawing units: 35 for the
                    ' "梁附加吊筋" layer and 45 for the two slab layers.
                    If ent1.Layer = "梁附加吊筋" Then
                        ent1.ConstantWidth = 35
                    Else
                        ent1.ConstantWidth = 45
                    End If
                Next
            End If
            tr.Commit()
        End Using
        '修改Line虚线类型
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(0) As TypedValue
            ' Every LINE in the drawing is selected and opened for write, but only those on "砼梁"
            ' with linetype "虚线" change: their linetype scale becomes 0.0005. ToUpper leaves these
            ' Chinese layer names as they are and affects only Latin letters.
            filterlist(0) = New TypedValue(DxfCode.Start, "LINE")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    Dim ent As Line = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    Dim nLayer As String = ent.Layer.ToUpper
                    Select Case nLayer
                        Case "砼梁"
                            If ent.Linetype = "虚线" Then
                                ent.LinetypeScale = 0.0005
                            End If
                        Case "钢梁"

                    End Select
                Next
            End If
            tr.Commit()
        End Using
        '将梁标注文字移动到X（Y）方向标注层
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(0) As TypedValue
            filterlist(0) = New TypedValue(DxfCode.LayerName, "梁标注引线")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    ' The leaders on this layer must be Line entities, since each one is cast to
                    ' Line.
                    Dim ent As Line = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    Dim j As Short
                    ' Angle is in radians from 0 up to 2π. This turns it into whole degrees, and
                    ' the next step folds values above 180 into 0 to 180. For example 270° becomes
                    ' 90 and lands on the X layer, while 10°, or 350° folded to 10, goes to Y.
                    j = Int(ent.Angle * 360 / 2 / Math.PI)
                    If j > 180 Then
                        j = Math.Abs(j - 360)
                    End If
                    ' Leaders between 45° and 135° inclusive, the ones nearer to vertical, go to
                    ' the X layer; all others go to the Y layer.
                    If (j >= 45) And (j <= 135) Then
                        ent.Layer = "X方向梁集中标注"
                    Else
                        ent.Layer = "Y方向梁集中标注"
                    End If
                Next
            End If
            tr.Commit()
        End Using
        '分解弧长文字
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim filterlist(0) As TypedValue
            ' MTEXT is exploded before the two TEXT steps below, so the single-line texts it
            ' produces are also deleted or restyled there.
            filterlist(0) = New TypedValue(DxfCode.Start, "MTEXT")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    Dim ent As MText = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    ' The text is written to the command line, which does not wait for the user.
                    MyDoc.Editor.WriteMessage(vbLf & "{0}", ent.Text)
                    Dim DBObCollection As DBObjectCollection = New DBObjectCollection
                    ' Explode leaves the MText in place and returns new pieces. AddEnt appends
                    ' each piece to model space, whatever space the MText was in, and only then is
                    ' the original erased.
                    ent.Explode(DBObCollection)
                    Dim dbent As Entity
                    For Each dbent In DBObCollection
                        AddEnt(dbent)
                    Next
                    ent.Erase()
                Next
            End If
            tr.Commit()
        End Using
        '删除正筋文字
        If f.CheckBox3.Checked Then
            Using tr As Transaction = Db.TransactionManager.StartTransaction
                Dim filterlist(1) As TypedValue
                filterlist(0) = New TypedValue(DxfCode.Start, "TEXT")
                filterlist(1) = New TypedValue(DxfCode.LayerName, "楼板正筋文字,楼板负筋文字")
                Dim Filter As New SelectionFilter(filterlist)
                Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
                If psr.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet
                    ss = psr.Value
                    For Each sObj As SelectedObject In ss
                        Dim ent As DBText = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                        ' Any text containing the substring "8@200" anywhere is erased; for
                        ' example both "C8@200" and "8@2000" match.
                        If InStr(ent.TextString, "8@200") > 0 Then
                            ent.Erase()
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        End If
        '修改文字样式、字号、角度，隐藏柱子图元
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            ' Every TEXT in the drawing passes through this step, including the pieces exploded
            ' from MText above.
            Dim filterlist(0) As TypedValue
            filterlist(0) = New TypedValue(DxfCode.Start, "TEXT")
            Dim Filter As New SelectionFilter(filterlist)
            Dim psr As PromptSelectionResult = MyDoc.Editor.SelectAll(Filter)
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet
                ss = psr.Value
                For Each sObj As SelectedObject In ss
                    Dim ent As DBText = tr.GetObject(sObj.ObjectId, OpenMode.ForWrite)
                    Dim pType As String = ent.Layer
                    If pType = "梁名称编号" Or pType = "梁集中标注" Then
                        ent.VerticalMode = TextVerticalMode.TextBase
                        ent.Height = 1
                    ElseIf pType = "梁原位标注" Then
                        ' VerticalMode is compared by its enum name. At rotation 0, TextTop text
                        ' moves 50 units down (angle −π/2) and any other text moves 50 units up;
                        ' at other rotations the shift is perpendicular to the text direction.
                        If ent.VerticalMode.ToString = "TextTop" Then
                            ent.AlignmentPoint = GetPointAR(ent.AlignmentPoint, 50, ent.Rotation - Math.PI / 2)
                        Else
                            ent.AlignmentPoint = GetPointAR(ent.AlignmentPoint, 50, ent.Rotation + Math.PI / 2)
                        End If
                    End If
                    If pType = "梁名称编号" Or pType = "梁集中标注" Then
                        '判断是X方向，还是Y方向
                        Dim j As Long
                        ' Rotation in radians becomes whole degrees, and values above 270 are
                        ' shifted by −360, so 350 becomes −10 and 315 becomes −45. The band from
                        ' −45 to 45, nearly horizontal text, goes to the X layer, while 90 or 180
                        ' goes to Y.
                        j = Int(ent.Rotation * 360 / Math.PI / 2)
                        If j > 270 Then
                            j = j - 360
                        End If
                        If (j >= -45) And (j <= 45) Then
                            ent.Layer = "X方向梁集中标注"
                        Else
                            ent.Layer = "Y方向梁集中标注"
                        End If
                    ElseIf pType = "梁原位标注" Then
                        Dim j As Long
                        j = Int(ent.Rotation * 360 / Math.PI / 2)
                        If j > 270 Then
                            j = j - 360
                        End If
                        If (j >= -45) And (j <= 45) Then
                            ent.Layer = "X方向梁原位标注"
                        Else
                            ent.Layer = "Y方向梁原位标注"
                        End If
                    End If
                    If pType = "墙表文字" Then
                        ' Every text, on any layer, receives the chosen style, height and width
                        ' factor. GetTextStyleID falls back to "Standard" for a name the drawing
                        ' lacks, and Val reads only the leading number of the box text, so "2.5mm"
                        ' gives 2.5.
                        ent.TextStyleId = GetTextStyleID(TextSizeStyle)
                        ent.Height = Val(HEIGHT)
                        ent.WidthFactor = Val(CC_RX)
                    Else
                        ent.TextStyleId = GetTextStyleID(TextSizeStyle)
                        ent.Height = Val(HEIGHT)
                        ent.WidthFactor = Val(CC_RX)
                    End If
                Next
            End If
            tr.Commit()
        End Using
        ' SendStringToExecute queues the string to run after this command returns, so the zoom to
        ' extents and the regeneration see every change above; each space in the string acts as
        ' Enter.
        MyDoc.SendStringToExecute("Z E REGEN ", False, False, False)
1001:
        ' The error that stopped the command is shown, and so is one that the last ShowLayer or
        ' HideLayer call skipped, because Err still holds it.
        If Err.Number > 0 Then
            MsgBox(Err.Description)
        End If
        myDocumentLock.Dispose()
    End Sub
    '获取文字样式的ID
    Function GetTextStyleID(ByVal StyleName As String) As ObjectId
        ' Looks a text style up by name in the working database and falls back to "Standard" when
        ' the name is absent. Returning from inside Using disposes the transaction without a
        ' commit, which is enough because it only reads.
        Dim tmpDB As Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Using tr As Transaction = tmpDB.TransactionManager.StartTransaction
            Dim acTxtStyTbl As TextStyleTable
            acTxtStyTbl = tr.GetObject(tmpDB.TextStyleTableId, OpenMode.ForWrite)
            If Not acTxtStyTbl.Has(StyleName) Then
                Return acTxtStyTbl("Standard")
            End If
            Return acTxtStyTbl(StyleName)
        End Using
    End Function
    '按指定极坐标（文字测试中用到）
    Function GetPointAR(ByVal P As Point3d, ByVal L As Double, ByVal A As Double) As Point3d
        ' Returns the point at distance L and angle A (radians from the X axis) from P, keeping
        ' P's Z. Example: P=(10,20,0), L=50, A=π/2 gives (10,70,0), up to rounding of Cos.
        Return New Point3d(P.X + Math.Cos(A) * L, P.Y + Math.Sin(A) * L, P.Z)
    End Function
    '显示图层
    Function ShowLayer(ByVal LayerName As String) As Integer
        ' With Resume Next, a missing name makes the table lookup fail, and every later line that
        ' depends on it fails silently, so the layer table is unchanged; Err keeps the error for
        ' the caller.
        On Error Resume Next
        Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = MyDoc.Database
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim acLyrTbl As LayerTable
            acLyrTbl = tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            Dim acLyrTblRec As LayerTableRecord
            acLyrTblRec = tr.GetObject(acLyrTbl.Item(LayerName), OpenMode.ForWrite)
            acLyrTblRec.IsOff = False
            tr.Commit()
        End Using
    End Function
    '隐藏图层
    Function HideLayer(ByVal LayerName As String) As Integer
        ' Works like ShowLayer but turns the layer off, with the same silent handling of a missing
        ' name.
        On Error Resume Next
        Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = MyDoc.Database
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim acLyrTbl As LayerTable
            acLyrTbl = tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            Dim acLyrTblRec As LayerTableRecord
            acLyrTblRec = tr.GetObject(acLyrTbl.Item(LayerName), OpenMode.ForWrite)
            acLyrTblRec.IsOff = True
            tr.Commit()
        End Using
    End Function
    '创建辅助点的图层
    Function CreateLayer(ByVal sLayerName As String, _
                                 Optional ByVal ColorIndex As Short = 0, _
                                 Optional ByVal LineType As String = "continuous", _
                                 Optional ByVal LineW As LineWeight = LineWeight.ByLineWeightDefault, _
                                 Optional ByVal CurrentLayer As Boolean = False, _
                                 Optional ByVal IsPrint As Boolean = True) As ObjectId
        ' Any error is shown in a message box, and the function then returns a default ObjectId,
        ' so the calling command carries on.
        Try
            Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim Db As Database = MyDoc.Database
            Using tr As Transaction = Db.TransactionManager.StartTransaction
                Dim acLyrTbl As LayerTable
                acLyrTbl = tr.GetObject(Db.LayerTableId, OpenMode.ForWrite)
                Dim acLyrTblRec As New LayerTableRecord
                If Not acLyrTbl.Has(sLayerName) Then
                    '注意设置图层颜色、图层名称、不能写到第3行去，理由请参看相关文献
                    acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, ColorIndex)
                    acLyrTblRec.Name = sLayerName '图层名称
                    acLyrTblRec.LineWeight = LineW '线宽
                    acLyrTblRec.IsPlottable = IsPrint '打印
                    acLyrTbl.UpgradeOpen()
                    acLyrTbl.Add(acLyrTblRec)
                    tr.AddNewlyCreatedDBObject(acLyrTblRec, True)
                End If
                tr.Commit()
                Return acLyrTblRec.ObjectId
            End Using
        Catch
            MsgBox(Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Replaces each line with a lightweight polyline on the same layer, one transaction per line.
    ''' Both vertices are inserted at index 0, so the end point comes first: a line from (0,0) to
    ''' (100,0) becomes a polyline from (100,0) to (0,0), 35 units wide. Each id must belong to a
    ''' Line, since it is cast to Line.
    ''' </summary>
    Private Sub LinesToPL(ByVal ObjectIdC As ObjectIdCollection)
        Dim DB As Database = HostApplicationServices.WorkingDatabase
        For Each ObjID As ObjectId In ObjectIdC
            '开始一个事务处理
            Using TR As Transaction = DB.TransactionManager.StartTransaction
                Dim line As Line = TR.GetObject(ObjID, OpenMode.ForWrite, True)
                '获取图层
                Dim sLayerName As String = line.Layer
                Dim pline As New Polyline()
                pline.AddVertexAt(0, New Point2d(line.StartPoint.X, line.StartPoint.Y), 0, 35, 35)
                pline.AddVertexAt(0, New Point2d(line.EndPoint.X, line.EndPoint.Y), 0, 35, 35)
                '将实体添加到模型空间
                pline.Layer = sLayerName
                ' AddEnt's transaction is nested in TR, so the new polyline and the erase of the
                ' line are both kept only when TR commits.
                AddEnt(pline)
                '删除原对象
                line.Erase()
                TR.Commit()
            End Using
        Next
    End Sub
    ''' <summary>
    ''' Copies a 2D polyline into a lightweight polyline on the same layer in model space, and the
    ''' caller erases the original. Positions come from VertexPosition, and Convert2d on a default
    ''' Plane keeps X and Y and drops Z. Each vertex keeps its bulge, so arcs survive, but every
    ''' segment takes the default start width as both its start and end width.
    ''' </summary>
    Private Sub Pline2dToPL(ByVal ID As ObjectId)
        Dim DB As Database = HostApplicationServices.WorkingDatabase
        Using TR As Transaction = DB.TransactionManager.StartTransaction
            '获取二维多段线
            Dim e2dPline As Polyline2d = TR.GetObject(ID, OpenMode.ForWrite, True)
            Dim ver2dEn As System.Collections.IEnumerator = e2dPline.GetEnumerator
            Dim defaultWidth As Double = e2dPline.DefaultStartWidth
            Dim index As Integer = 0
            Dim pline As New Polyline()
            While ver2dEn.MoveNext
                Dim ver2dId As ObjectId = ver2dEn.Current
                ' Opening through the ObjectId uses the top transaction, here TR, so the vertices
                ' are released with it.
                Dim ver2d As Vertex2d = ver2dId.GetObject(OpenMode.ForRead)
                Dim vPt As Point3d = e2dPline.VertexPosition(ver2d)
                Dim vBulge As Double = ver2d.Bulge
                pline.AddVertexAt(index, _
                 vPt.Convert2d(New Plane()), vBulge, defaultWidth, defaultWidth)
                index += 1
            End While
            pline.Layer = e2dPline.Layer
            ' Without copying Closed, a closed source would lose the segment from the last vertex
            ' back to the first.
            If e2dPline.Closed Then
                pline.Closed = True
            End If
            AddEnt(pline)
            TR.Commit()
        End Using
    End Sub
    '连接墙体
    Private Sub ToPL(ByVal ObjectIdC As ObjectIdCollection, ByVal LName As String)
        ' Builds one closed outline from the curves in ObjectIdC, then recurses for the curves
        ' left over. The chain starts with the first curve. A later curve whose start or end lies
        ' within 1 drawing unit of either chain end adds its other end there. Only end points are
        ' used, so arcs become straight chords. Curves are removed from ObjectIdC itself, so the
        ' caller's collection ends up empty.
        Dim pline As New Polyline
        ' UNDEL keeps the loop running while each pass attaches a curve. It turns False after a
        ' full pass in which no curve touched the chain, or when the collection is empty.
        Dim UNDEL As Boolean = True
        Dim DB As Database = HostApplicationServices.WorkingDatabase
        While UNDEL
            ' After each attached curve, GoTo leaves the For Each, and the While starts it again
            ' from the first remaining id, because the collection was just changed. Example: with
            ' A from (0,0) to (100,0) and B from (100,0.5) to (100,200), A seeds the chain, then
            ' B's start lies 0.5 from the last vertex, so (100,200) is appended.
            For Each ObjID As ObjectId In ObjectIdC
                Using tr As Transaction = DB.TransactionManager.StartTransaction
                    ' Each id must open as a Curve, and erased objects are refused because the
                    ' last argument is False.
                    Dim acCurve As Curve = tr.GetObject(ObjID, OpenMode.ForWrite, False)
                    If pline.NumberOfVertices = 0 Then
                        pline.AddVertexAt(0, acCurve.StartPoint.Convert2d(New Plane()), 0, 0, 0)
                        pline.AddVertexAt(1, acCurve.EndPoint.Convert2d(New Plane()), 0, 0, 0)
                        ObjectIdC.Remove(ObjID)
                        UNDEL = True
                        GoTo 1002
                    End If
                    If acCurve.StartPoint.DistanceTo(pline.GetPoint3dAt(0)) <= 1 Then
                        pline.AddVertexAt(0, acCurve.EndPoint.Convert2d(New Plane()), 0, 0, 0)
                        ObjectIdC.Remove(ObjID)
                        UNDEL = True
                        GoTo 1002
                    End If
                    If acCurve.EndPoint.DistanceTo(pline.GetPoint3dAt(0)) <= 1 Then
                        pline.AddVertexAt(0, acCurve.StartPoint.Convert2d(New Plane()), 0, 0, 0)
                        ObjectIdC.Remove(ObjID)
                        UNDEL = True
                        GoTo 1002
                    End If
                    If acCurve.StartPoint.DistanceTo(pline.GetPoint3dAt(pline.NumberOfVertices - 1)) <= 1 Then
                        pline.AddVertexAt(pline.NumberOfVertices, acCurve.EndPoint.Convert2d(New Plane()), 0, 0, 0)
                        ObjectIdC.Remove(ObjID)
                        UNDEL = True
                        GoTo 1002
                    End If
                    If acCurve.EndPoint.DistanceTo(pline.GetPoint3dAt(pline.NumberOfVertices - 1)) <= 1 Then
                        pline.AddVertexAt(pline.NumberOfVertices, acCurve.StartPoint.Convert2d(New Plane()), 0, 0, 0)
                        ObjectIdC.Remove(ObjID)
                        UNDEL = True
                        GoTo 1002
                    End If
                    ' A curve that touches neither end sets UNDEL False, but a later curve in the
                    ' same pass can still attach and set it back to True.
                    UNDEL = False
                    tr.Commit()
                End Using
            Next
1002:
            If ObjectIdC.Count < 1 Then
                UNDEL = False
            End If
        End While
        ' The chain is closed whether or not its ends meet, so a gap between the last and the
        ' first vertex becomes a straight closing segment.
        pline.Layer = LName
        pline.Closed = True
        ' The outline has to be in the database before EntityHatch runs, because EntityHatch uses
        ' its ObjectId as the hatch boundary.
        AddEnt(pline)
        ' Uses the same pattern fallback as the column hatch, on "墙填充": scale 50, then 25, then
        ' 500.
        If EntityHatch(pline, "墙填充", "钢筋混凝土", 50) = Nothing Then
            If EntityHatch(pline, "墙填充", "ARMORED", 25) = Nothing Then
                EntityHatch(pline, "墙填充", "AN31C", 500)
            End If
        End If
        If ObjectIdC.Count > 0 Then
            ' Every call removes at least the seed curve, so the recursion ends; each group of
            ' connected curves becomes its own closed outline with its own hatch.
            ToPL(ObjectIdC, LName)
        End If
    End Sub
    ''' <summary>
    ''' Adds to model space an associative hatch of the named predefined pattern, on layer LName,
    ''' bounded by Ent, which must already be in the database. An AutoCAD runtime exception leaves
    ''' the transaction uncommitted, so the appended hatch is discarded and Nothing is returned, and
    ''' callers use that to try another pattern. Other exception types are not caught here.
    ''' </summary>
    Function EntityHatch(ByVal Ent As Entity, ByVal LName As String, ByVal HName As String, ByVal Scale As Double) As Entity
        Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = MyDoc.Database
        Dim acHatch As New Hatch
        Try
            Using tr As Transaction = Db.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim ObjectIdC As ObjectIdCollection = New ObjectIdCollection
                ObjectIdC.Add(Ent.ObjectId)
                ' The hatch is appended before its pattern and loop are set, because an
                ' associative loop ties the hatch to Ent, and that needs both objects in the
                ' database.
                acBlkTblRec.AppendEntity(acHatch)
                tr.AddNewlyCreatedDBObject(acHatch, True)
                acHatch.SetDatabaseDefaults()
                '设置填充比例
                acHatch.PatternScale = Scale
                '设置填充图层
                acHatch.Layer = LName
                '设置为预定义的填充图案
                acHatch.SetHatchPattern(HatchPatternType.PreDefined, HName)
                '设置填充边界是否与边界相关联
                acHatch.Associative = True
                acHatch.AppendLoop(Autodesk.AutoCAD.DatabaseServices.HatchLoopTypes.Outermost, ObjectIdC)
                acHatch.EvaluateHatch(True)
                '完成填充
                tr.Commit()
            End Using
            Return acHatch
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Appends an entity that is not yet in a database to model space, whatever the current space,
    ''' and returns its new id. Called inside another transaction, this one is nested, and its
    ''' change is kept only if the outer one commits.
    ''' </summary>
    Function AddEnt(ByVal E As Entity) As ObjectId
        Dim MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = MyDoc.Database
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = tr.GetObject(Db.BlockTableId, OpenMode.ForWrite)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            acBlkTblRec.AppendEntity(E)
            tr.AddNewlyCreatedDBObject(E, True)
            tr.Commit()
            Return E.ObjectId
        End Using
    End Function
    ''' <summary>
    ''' 新建文字样式
    ''' </summary>
    ''' <param name="StyleName">样式名</param>
    ''' <param name="FontName">字体名</param>
    ''' <param name="BigFontName">大字体名</param>
    ''' <param name="TextXScale">宽度系数</param>
    Function CreateTextStyle(ByVal StyleName As String, ByVal FontName As String, _
                             Optional ByVal BigFontName As String = "", _
                             Optional ByVal TextXScale As Double = 0.7) As ObjectId
        ' Returns the id of StyleName and creates the style only when it is absent; an existing
        ' style keeps its settings.
        Dim DB As Database = HostApplicationServices.WorkingDatabase
        Using TR As Transaction = DB.TransactionManager.StartTransaction
            Dim acTxtStyTbl As TextStyleTable
            acTxtStyTbl = TR.GetObject(DB.TextStyleTableId, OpenMode.ForWrite)
            If acTxtStyTbl.Has(StyleName) = False Then
                Dim acTxtStyTblRec As New TextStyleTableRecord()
                Dim TextStyleID As ObjectId
                acTxtStyTblRec.Name = StyleName
                ' Without a big font name, the style is built from a font descriptor for FontName.
                ' With one, both names are set as font file names, as for the SHX pair passed by
                ' TcYJK.
                If BigFontName = "" Then
                    Dim fd As New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(FontName, False, False, 0, 0)
                    acTxtStyTblRec.Font = fd
                Else
                    acTxtStyTblRec.FileName = FontName
                    acTxtStyTblRec.BigFontFileName = BigFontName
                End If
                acTxtStyTblRec.XScale = TextXScale
                TextStyleID = acTxtStyTbl.Add(acTxtStyTblRec)
                TR.AddNewlyCreatedDBObject(acTxtStyTblRec, True)
                ' The result is returned through the function name, and the Else branch does the
                ' same with the existing style's id.
                CreateTextStyle = TextStyleID
                TR.Commit()
            Else
                CreateTextStyle = acTxtStyTbl(StyleName)
            End If
        End Using
    End Function
End Class
