' Runs a modal progress form that, on its first activation, loads the job's material and member
' data and then adds any missing concrete, steel and rebar materials to the active Revit document.
' Load puts a marker in the Tag, Activated does the work only while that marker is present, and
' FormClosing refuses every close until the Tag is cleared, so the form stays open for the whole
' run. GetAllMaterialMap fills RevitUtils' material arrays and the SIRCADdata lists.
' CreateMissingMaterials reads those same shared arrays to decide what to add, then refills them.
' The caller receives the outcome as the form's DialogResult.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports App.Resources

Public Class GetMaterialsForm

#Region "初期化処理"
    Private Sub GetMaterialMap_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Load stores this marker, so the work starts only on an activation that still sees it;
        ' the Tag is switched to a second marker before any work begins, which keeps repeat
        ' Activated events (the DoEvents loops below can deliver them) from starting the block
        ' again.
        If Me.Tag.ToString = EncodedStringTable.DecodeText008() Then
            '処理中は前面に表示する
            Me.BringToFront()
            ' Repaints the form now, before the long synchronous work blocks normal painting.
            Me.Refresh()
            Me.Tag = EncodedStringTable.DecodeText009()

            ' Setting Maximum to 0 leaves the gauge empty until each stage sets its own range.
            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""

            '正常終了
            Dim result As DialogResult = DialogResult.OK
            '実行
            If GetAllMaterialMap(RevitData.RevitCommandData) = False Then
                '失敗
                result = DialogResult.Abort
            End If
            ' Material creation runs even when loading returns False, and it cannot change the
            ' result chosen above.
            CreateMissingMaterials(RevitData.RevitCommandData)
            GuageLbl.Text = ""

            '処理終了
            Me.Tag = ""
            ' Tag must be "" before the result ends the dialog, because FormClosing cancels every
            ' close while Tag holds anything else.
            Me.DialogResult = result
        End If
    End Sub

#End Region

#Region "フォームを閉じようとしたとき"
    Private Sub GetMaterialMap_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '処理中は閉じない
        If Me.Tag.ToString() = "" Then
        Else
            ' Any Tag that is not empty blocks the close, including the marker set in Load. This
            ' applies to a close by the user and to the close that assigning DialogResult starts.
            e.Cancel = True
        End If
    End Sub
#End Region

#Region "フォーム読込時"
    Private Sub GetMaterialMap_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The marker that the first Activated event checks and consumes.
        Me.Tag = EncodedStringTable.DecodeText008()

        Me.Text = Commons.YearFolderName
        GuageLbl.Text = ""
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        ' Preset to Abort, so only a finished Activated run replaces it.
        Me.DialogResult = DialogResult.Abort
    End Sub

#End Region


#Region "すべての資材情報を取得する"
    ''' <summary>
    ''' Loads the existing Revit materials into RevitUtils' arrays, reads the job's material files
    ''' and detail records into SIRCADdata, and reloads the part-name map. It reaches its single
    ''' Return True after every step; exceptions from the called readers pass to the caller.
    ''' </summary>
    Private Function GetAllMaterialMap(commandData As ExternalCommandData) As Boolean

        Dim uiApp As UIApplication = commandData.Application
        Dim Doc As Document = uiApp.ActiveUIDocument.Document

        GuageLbl.Text = EncodedStringTable.DecodeReadCaption()
        GuageLbl.Refresh()
        '状態表示用すこし遅延
        Dim presentTime As DateTime = Now
        ' Pumps messages for about one second so the caption repaints and can be seen before the
        ' heavy work starts.
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Now > DateAdd(DateInterval.Second, 1, presentTime)

        Guage.Minimum = 0
        Guage.Value = 0
        ' The range comes from the grid's Z positions, but only the final step moves the value,
        ' straight to Maximum.
        Guage.Maximum = UBound(SIRCADdata.BasicGrid.Zpos)
        Guage.Style = ProgressBarStyle.Blocks

        'コンクリート
        RevitUtils.GetAllMaterial(uiApp)
        ' A count of 0 gives ReDim (-1), which is an empty array, so the copy loop simply does not
        ' run.
        ReDim RevitUtils.con_Materials(RevitUtils.m_concretes.Count - 1)
        For i As Integer = 0 To RevitUtils.m_concretes.Count - 1
            RevitUtils.con_Materials(i) = RevitUtils.m_concretes(i)
        Next
        '鋼材
        ReDim RevitUtils.steel_Materials(RevitUtils.m_steels.Count - 1)
        For i As Integer = 0 To RevitUtils.m_steels.Count - 1
            RevitUtils.steel_Materials(i) = RevitUtils.m_steels(i)
        Next
        '鉄筋
        ReDim RevitUtils.rebar_Materials(RevitUtils.m_other.Count - 1)
        For i As Integer = 0 To RevitUtils.m_other.Count - 1
            RevitUtils.rebar_Materials(i) = RevitUtils.m_other(i)
        Next

        ' Each reader fills SIRCADdata as a side effect; a False result does not stop the
        ' remaining loads.
        If SIRCADReadHAI.ReadMateFile_Conc() = False Then
        End If

        If SIRCADReadHAI.ReadMateFile_Steel() = False Then
        End If

        If SIRCADReadHAI.ReadMateFile_Bar() = False Then
        End If

        ' Each list is loaded from the detail records under its own decoded key.
        SIRCADdata.WallList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeWallKey())
        SIRCADdata.FloorList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeFloorKey())
        SIRCADdata.BraceList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeAt556Len6())
        SIRCADdata.SlabList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeSlabKey())
        SIRCADdata.OpeningList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeOpeningKey())
        SIRCADdata.StairList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeStairKey())
        SIRCADdata.SupportList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeSupportKey())
        SIRCADdata.SupportListUpper = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeSupportUpperKey())
        SIRCADdata.SecondaryAdList = SIRCADReadHAI.LoadDetailRecords(EncodedStringTable.DecodeSecondaryKey())
        SIRCADdata.ShapeList = SIRCADReadHAI.LoadRebarSizes()
        SIRCADdata.ItemList = SIRCADReadHAI.LoadConcTypes()

        ' The map path is the data folder, the decoded map file name and the extension that
        ' BasicTool derives from the job name.
        Commons.ReloadPartNameMap(BasicTool.DataPath() & EncodedStringTable.DecodeMapFileName() & BasicTool.JobExtension(BasicTool.JobName()))
        Guage.Value = Guage.Maximum
        Guage.Style = ProgressBarStyle.Blocks
        Return True
    End Function
#End Region

#Region "コンクリートマテリアル名の接頭語を返す"
    ''' <summary>
    ''' The concrete name prefix depends on QuavoniaFlag. Flag 1 selects a different prefix.
    ''' </summary>
    Private Function yobi() As String
        If SCNPCheck.QuavoniaFlag = 1 Then
            Return EncodedStringTable.DecodeText440()
        Else
            Return EncodedStringTable.DecodeConcretePrefix()
        End If
    End Function
#End Region

#Region "鋼材マテリアル名の接頭語を返す"
    Private Function Shikikeisu() As String
        ' With flag 1 there is no prefix, so a steel material is named by its mapped name alone.
        If SCNPCheck.QuavoniaFlag = 1 Then
            Return ""
        Else
            Return EncodedStringTable.DecodeSteelPrefix()
        End If
    End Function
#End Region

#Region "マテリアル作成処理"
    ''' <summary>
    ''' Adds the materials the job needs but the document lacks, in this order: concrete by
    ''' strength, concrete by grade, steel and rebar. It then rebuilds RevitUtils' arrays so later
    ''' code sees the new materials. It relies on the arrays that GetAllMaterialMap filled.
    ''' </summary>
    Private Sub CreateMissingMaterials(commandData As ExternalCommandData)

        Dim uiApp As UIApplication = commandData.Application
        Dim Doc As Document = uiApp.ActiveUIDocument.Document
        Dim presentTime As DateTime = Now

        GuageLbl.Text = EncodedStringTable.DecodeCreateCaption()
        GuageLbl.Refresh()
        '状態表示用すこし遅延
        presentTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Now > DateAdd(DateInterval.Second, 1, presentTime)

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = UBound(SIRCADdata.BasicGrid.Zpos)
        Guage.Style = ProgressBarStyle.Blocks

        Dim offset As Integer = 0
        ' Names created in this run, so that a strength repeated in the job is not created twice.
        Dim con_names As New List(Of String)

        'コンクリートのマテリアル
        If UBound(SIRCADdata.MaterialArray_Conc) > 0 Then

            ' The job's material arrays are 1-based, so slot 0 is skipped. The UBound > 0 check
            ' guards against an array with only that slot.
            For i As Integer = 1 To SIRCADdata.MaterialArrayNum_Conc
                Dim fc As String = SIRCADdata.MaterialArray_Conc(i).ConcFC

                '既存のマテリアルに無い場合Trueを保持
                Dim f_like As Boolean = True
                For j As Integer = 0 To RevitUtils.m_concretes.Count - 1
                    Dim m_name As String = RevitUtils.con_Materials(j).MaterialName
                    ' A substring match: strength 24 counts as present if any existing concrete
                    ' name contains the characters 24 anywhere.
                    If InStr(m_name, fc) > 0 Then
                        f_like = False
                        Exit For
                    End If
                Next j
                If f_like Then

                    Dim g_name As String = yobi() & fc
                    Try
                        ' Any exception inside this Try is discarded, and the loop moves on to the
                        ' next strength.
                        If con_names.Contains(g_name) = False Then
                            Dim elemID As ElementId = Material.Create(Doc, g_name)
                            Dim m_element As Material = Doc.GetElement(elemID)
                            con_names.Add(g_name)

                            ' New concrete is drawn mid grey (192,192,192) for shading and for cut
                            ' and surface patterns.
                            m_element.Color = New Autodesk.Revit.DB.Color(CType(192, Byte), CType(192, Byte), CType(192, Byte))
                            m_element.CutForegroundPatternColor = New Autodesk.Revit.DB.Color(CType(192, Byte), CType(192, Byte), CType(192, Byte))
                            m_element.SurfaceForegroundPatternColor = New Autodesk.Revit.DB.Color(CType(192, Byte), CType(192, Byte), CType(192, Byte))

                            Dim Fc_val As Single = SIRCADdata.MaterialArray_Conc(i).ConcFC
                            ' Example: ConcFC 30 gives SetFc 24, so unit weight is set to 24 /
                            ' 0.010764 ≈ 2229.6.
                            Dim fcam As Single = SetFc(SIRCADdata.MaterialArray_Conc(i).ConcFC)

                            Dim p As Parameter = m_element.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_UNIT_WEIGHT)
                            If p IsNot Nothing Then
                                p.Set(fcam / 0.010764)
                            End If

                            Dim p1 As Parameter = m_element.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_CONCRETE_COMPRESSION)
                            If p1 IsNot Nothing Then
                                ' Example: ConcFC 30 sets compression to 30 × 304615.384 ≈
                                ' 9138461.5.
                                p1.Set(SIRCADdata.MaterialArray_Conc(i).ConcFC * 304615.384)
                            End If

                            Dim p2 As Parameter = m_element.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_POISSON_MOD1)
                            If p2 IsNot Nothing Then
                                p2.SetValueString(0.2)
                            End If

                            'ヤング係数を計算する
                            Dim yetu As Single = 0
                            Dim p3 As Parameter = m_element.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_YOUNG_MOD1)
                            ' Example with Fc 30 (fcam 24): 33500 × (23/24) × 2 × (30/60) × (1/3)
                            ' ≈ 10701.4.
                            yetu = 33500.0 * ((fcam - 1) / 24) * 2 * (Fc_val / 60) * (1 / 3)
                            If p3 IsNot Nothing Then
                                p3.Set(yetu)
                            End If

                            ' Borrows the structural asset of the first concrete material
                            ' RevitUtils found, rather than creating a new asset.
                            m_element.StructuralAssetId = RevitUtils.m_concretes(0).Material.StructuralAssetId
                            m_element.MaterialClass = EncodedStringTable.DecodeConcreteClass()
                            m_element.MaterialCategory = EncodedStringTable.DecodeConcreteClass()
                        End If
                    Catch er As Exception
                    End Try


                End If
            Next

        End If

        'コンクリート種別ごとのマテリアルを生成
        If SIRCADdata.ItemList.Count > 0 Then

            Dim col As New FilteredElementCollector(Doc)
            Dim cateFilter As New ElementCategoryFilter(BuiltInCategory.OST_Materials)
            ' Reads the document again, so this list includes the concrete materials created just
            ' above.
            Dim materialList_col = col.WherePasses(cateFilter).WhereElementIsNotElementType().ToElements.OfType(Of Material)().ToList()

            Dim materialList_beam_all As New List(Of Material)

            For Each mat As Material In materialList_col

                ' A template candidate matches the concrete class by class or by category, or has
                ' a material type parameter that reads 2.
                If (mat.MaterialClass = EncodedStringTable.DecodeConcreteClass()) OrElse (mat.MaterialCategory = EncodedStringTable.DecodeConcreteClass()) Then
                    materialList_beam_all.Add(mat)
                Else
                    Dim p1 As Parameter = mat.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_TYPE)
                    If p1 IsNot Nothing Then
                        If p1.AsInteger() = 2 Then
                            materialList_beam_all.Add(mat)
                        End If
                    End If

                End If
            Next

            For Each elem As ConcreteGrade In SIRCADdata.ItemList

                Dim name As String = yobi() & elem.GetGradeText()
                ' Case-insensitive exact match against every material, not only concrete; an
                ' existing name means no new material for this grade.
                Dim f_like As Boolean = Not materialList_col.Any(Function(m) m.Name.ToUpper() = name.ToUpper())
                If f_like = True Then
                    ' The template is the first concrete candidate whose upper-cased name contains
                    ' the grade's FC, formatted with the decoded pattern. Without a template, the
                    ' grade is skipped.
                    Dim editMaterrial = materialList_beam_all.Find(Function(m) m.Name.ToUpper.Contains(String.Format(EncodedStringTable.DecodeAt17032Len10(), elem.FC)))

                    If Not editMaterrial Is Nothing Then

                        Dim mat As Material = editMaterrial.Duplicate(name)
                        If Not mat Is Nothing Then

                            Dim p1 As Parameter = mat.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_LIGHT_WEIGHT)

                            ' The light-weight flag is 1 only when the concrete type starts with
                            ' the decoded cement prefix, and 0 otherwise.
                            If elem.ConcType.StartsWith(EncodedStringTable.DecodeCementTypePrefix()) Then
                                p1.Set(1)
                            Else
                                p1.Set(0)

                            End If

                            ' Adding the copy to both lists lets a later grade find it, both as an
                            ' existing name and as a template.
                            materialList_beam_all.Add(mat)
                            materialList_col.Add(mat)

                        End If

                    End If

                End If

            Next
        End If


        '鉄骨マテリアル生成開始
        Dim steel_names As New List(Of String)

        If UBound(SIRCADdata.MaterialArray_Steel) > 0 Then
            '鋼材の種類数分を作成
            Dim steel_names_0 As New List(Of String)
            ' Each steel entry holds four material names, at MM(1) through MM(4).
            For i As Integer = 1 To SIRCADdata.MaterialArrayNum_Steel
                For j As Integer = 1 To 4
                    steel_names_0.Add(SIRCADdata.MaterialArray_Steel(i).MM(j))
                Next
            Next
            If Not SIRCADdata.SGGsta Is Nothing Then
                ' The SGGsta loop also starts at 1 and adds both the left and the right material
                ' of each entry.
                For i As Integer = 1 To SIRCADdata.SGGsta.Length - 1
                    steel_names_0.Add(SIRCADdata.SGGsta(i).LMM)
                    steel_names_0.Add(SIRCADdata.SGGsta(i).RMM)
                Next
            End If

            ' Duplicates are removed so each steel name is mapped and checked only once.
            steel_names_0 = steel_names_0.Distinct.ToList

            For Each s_name As String In steel_names_0
                ' GetSMat maps a job steel name to a material name; an empty result means no
                ' material is created for it.
                Dim room As String = MakeBuzaiForm.GetSMat(s_name)
                If room = "" Then
                    '無かった時
                Else
                    '既存のマテリアルに無い場合Trueを保持
                    Dim f_like As Boolean = True
                    For j As Integer = 0 To RevitUtils.m_steels.Count - 1
                        Dim m_name As String = RevitUtils.steel_Materials(j).MaterialName
                        ' Steel uses a case-insensitive exact match, unlike the substring match
                        ' for concrete and rebar. It compares the mapped name without the prefix
                        ' added below.
                        If m_name.ToUpper = room.ToUpper Then
                            f_like = False
                            Exit For
                        End If
                    Next j

                    If f_like Then

                        Dim g_name As String = Shikikeisu() & room
                        Try
                            If steel_names.Contains(g_name) = False Then
                                ' Copying the first existing steel material carries over its
                                ' properties; only when no steel exists is a bare material made,
                                ' in light grey (247,247,247).
                                If RevitUtils.m_steels.Count > 0 Then
                                    RevitUtils.m_steels(0).Material.Duplicate(g_name)
                                Else
                                    Dim elemID As ElementId = Material.Create(Doc, g_name)
                                    Dim m_element As Material = Doc.GetElement(elemID)
                                    m_element.Color = New Autodesk.Revit.DB.Color(CType(247, Byte), CType(247, Byte), CType(247, Byte))
                                    m_element.CutForegroundPatternColor = New Autodesk.Revit.DB.Color(CType(247, Byte), CType(247, Byte), CType(247, Byte))
                                    m_element.SurfaceForegroundPatternColor = New Autodesk.Revit.DB.Color(CType(247, Byte), CType(247, Byte), CType(247, Byte))
                                    m_element.MaterialClass = EncodedStringTable.DecodeSteelClass()
                                    m_element.MaterialCategory = EncodedStringTable.DecodeSteelClass()
                                End If
                                steel_names.Add(g_name)
                            End If
                        Catch ex As Exception

                            '何度も走って登録する為　例外は無視
                        End Try

                    End If
                End If
            Next
        End If

        '鉄筋マテリアル生成開始
        Dim bar_names As New List(Of String)
        ' Starts at 1 like the other job arrays. Each rebar string is used unchanged as the
        ' material name.
        For i As Integer = 1 To UBound(SIRCADdata.MaterialArray_RebarStrs)
            Dim m_name1 As String = SIRCADdata.MaterialArray_RebarStrs(i)

            '既存のマテリアルに無い場合Trueを保持
            Dim f_like As Boolean = True
            For j As Integer = 0 To UBound(RevitUtils.rebar_Materials)
                Dim m_name11 As String = RevitUtils.rebar_Materials(j).MaterialName
                ' Substring match again: an existing rebar material whose name contains this
                ' string counts as present.
                If InStr(m_name11, m_name1) > 0 Then
                    f_like = False
                    Exit For
                End If
            Next j

            If f_like Then

                Dim g_name As String = m_name1
                Try
                    If bar_names.Contains(g_name) = False Then
                        ' Rebar materials are created with their name only; no colour, class or
                        ' parameters are set.
                        Material.Create(Doc, g_name)
                        bar_names.Add(g_name)
                    End If
                Catch ex As Exception

                    '何度も走って登録する為　例外は無視
                End Try
            End If

        Next

        '読込用配列の作成
        RevitUtils.GetAllMaterial(uiApp)
        ' Rebuilt after creation so the shared arrays include the new materials for later lookups.
        ReDim RevitUtils.con_Materials(RevitUtils.m_concretes.Count - 1)
        For i As Integer = 0 To RevitUtils.m_concretes.Count - 1
            RevitUtils.con_Materials(i) = RevitUtils.m_concretes(i)
        Next
        '鋼材
        ReDim RevitUtils.steel_Materials(RevitUtils.m_steels.Count - 1)
        For i As Integer = 0 To RevitUtils.m_steels.Count - 1
            RevitUtils.steel_Materials(i) = RevitUtils.m_steels(i)
        Next
        '鉄筋
        ReDim RevitUtils.rebar_Materials(RevitUtils.m_other.Count - 1)
        For i As Integer = 0 To RevitUtils.m_other.Count - 1
            RevitUtils.rebar_Materials(i) = RevitUtils.m_other(i)
        Next

        Guage.Value = Guage.Maximum
        Guage.Style = ProgressBarStyle.Blocks
    End Sub

#End Region

#Region "Fcに応じた値を返す"
    ''' <summary>
    ''' Maps concrete strength to a value in three bands. Example: 30 gives 24, 40 gives 24.5 and 50
    ''' gives 25.
    ''' </summary>
    Private Function SetFc(Fc As Single) As Single

        If Fc <= 36 Then
            Return 24
        ElseIf 36 < Fc And Fc <= 48 Then
            Return 24.5
        ElseIf 48 < Fc Then
            Return 25
        End If
        ' Reached only when Fc is NaN, because every comparison with NaN is false.
        Return 0
    End Function
#End Region

End Class
