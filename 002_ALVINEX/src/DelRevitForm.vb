' Collects grids, family instances other than title blocks placed on sheets, walls, floors and all
' elements of two categories given by number from the active Revit document, then deletes them one
' at a time while a progress bar advances. Load sets Tag to "ok". The first activation then
' switches Tag to "Activate", runs LoopByDLLFiles, clears Tag and sets the dialog result.
' FormClosing refuses to close while Tag is not empty. The result is OK when LoopByDLLFiles
' returns True and Abort otherwise, including after an exception it caught.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB


Public Class DelRevitForm

    ''' <summary>
    ''' Runs the deletion only on the activation that still sees "ok" from Load; because Tag becomes
    ''' "Activate" at once, activations fired by BringToFront, Activate or DoEvents during the work
    ''' skip the body.
    ''' </summary>
    Private Sub DelRevitForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim ProceedWithActivated = False

        If (Me.Tag.ToString = "ok") Then
            Me.BringToFront()
            Me.Refresh()
            Me.Tag = "Activate"

            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            Me.Guage.Maximum = 0
            Me.GuageLbl.Text = ""
            Dim result As DialogResult = Windows.Forms.DialogResult.OK

            ' Reads the Revit command data through RevitData, so that must be set before the form
            ' is shown.
            ProceedWithActivated = LoopByDLLFiles(RevitData.RevitCommandData)

            If (ProceedWithActivated = False) Then
                result = Windows.Forms.DialogResult.Abort
            End If

            Me.GuageLbl.Text = ""

            ' Tag must be "" before the result ends the dialog, or FormClosing cancels the close.
            Me.Tag = ""
            Me.DialogResult = result
        End If
    End Sub

    '执行FormClosing的一些事件 
    Private Sub DenseLayerForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An empty Tag means no work is pending or running; "ok" or "Activate" cancels any close
        ' request.
        If (Me.Tag.ToString = "") Then
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub DelRevitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The "ok" marker arms the single run in the Activated handler.
        Me.Tag = "ok"
        Me.Text = Commons.YearFolderName
        Me.GuageLbl.Text = ""


        Me.Guage.Minimum = 0
        Me.Guage.Value = 0
        Me.Guage.Maximum = 0
        Me.Guage.Style = ProgressBarStyle.Blocks

        Me.DialogResult = Windows.Forms.DialogResult.Abort

    End Sub

    '删除Revit中多余的模型
    Private Function LoopByDLLFiles(ByVal cdata As ExternalCommandData) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim uiapp As Autodesk.Revit.UI.UIApplication = cdata.Application
            Dim RvtDoc As Autodesk.Revit.DB.Document = uiapp.ActiveUIDocument.Document
            ' Every element to delete is gathered into this set first and deleted in a later pass,
            ' so no iterator is walked while the document changes.
            Dim rvtSet As ElementSet = uiapp.Application.Create.NewElementSet()

            Dim count1 As Integer = 0
            Dim StartTime As Date = Now()

            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            ' Collection uses a fixed 0–100 scale that jumps straight to 100 when gathering ends;
            ' the real per-element scale is set before deletion.
            Me.Guage.Maximum = 100
            Me.Guage.Style = ProgressBarStyle.Blocks
            Me.GuageLbl.Text = Language.k_ti_Transform_Trans_PrimitiveFromOldModel
            Me.GuageLbl.Refresh()

            StartTime = Now()

            '轴线标记
            Dim Filter_a As FilteredElementCollector
            Dim It_a As FilteredElementIterator
            Filter_a = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            ' Filtering by class already yields only Grid objects, so the TryCast check guards a
            ' case the filter should not produce.
            It_a = Filter_a.OfClass(GetType(Grid)).GetElementIterator()
            Dim ele_a As Element
            Dim GridObject As Grid
            While (It_a.MoveNext() = True)
                ele_a = It_a.Current
                GridObject = TryCast(ele_a, Grid)

                If (Not GridObject Is Nothing) Then
                    rvtSet.Insert(ele_a)
                    count1 += 1
                End If
            End While

            '连梁、结构柱
            Dim Filter_b As FilteredElementCollector
            Dim It_b As FilteredElementIterator
            Filter_b = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            It_b = Filter_b.OfClass(GetType(FamilyInstance)).GetElementIterator()
            Dim ele_b As Element
            Dim FamilyInstanceObject As FamilyInstance

            ' Despite the name, this gathers the sheet views themselves; their title blocks are
            ' looked up per sheet below.
            Dim categoryFilter0 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Sheets)
            Dim Collector_0 As New FilteredElementCollector(RvtDoc)
            Dim TitleBlocks = Collector_0.WherePasses(categoryFilter0).WhereElementIsNotElementType().ToElements()

            Dim Col As New List(Of ElementId)
            For Each titleBlock As Element In TitleBlocks
                Dim sheet0 As ViewSheet = TryCast(titleBlock, ViewSheet)

                If sheet0 IsNot Nothing Then

                    Dim categoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_TitleBlocks)
                    ' Passing the sheet id limits the collector to elements owned by that sheet
                    ' view, so only title blocks placed on sheets land in Col.
                    Dim Collector_1 As New FilteredElementCollector(RvtDoc, sheet0.Id)
                    Dim TitleBlock_all = Collector_1.WherePasses(categoryFilter).WhereElementIsNotElementType().ToElements()

                    For Each TitleBlockElement As Element In TitleBlock_all
                        FamilyInstanceObject = TryCast(TitleBlockElement, FamilyInstance)
                        If (Not FamilyInstanceObject Is Nothing) Then
                            Col.Add(FamilyInstanceObject.Id)
                        End If
                    Next

                End If
            Next

            '删除标记
            While (It_b.MoveNext() = True)
                ' An instance is queued unless it is one of the collected sheets or its id is a
                ' title block found on a sheet; for example, two sheets each with one title block
                ' put two ids in Col, and those two instances survive.
                ele_b = It_b.Current

                If (Not ele_b Is Nothing) Then

                    '块要删除则不是处理
                    If (TitleBlocks.Contains(ele_b) = True) Then

                    Else


                        If (Col.Contains(ele_b.Id) = True) Then

                        Else

                            rvtSet.Insert(ele_b)
                            count1 += 1

                        End If
                    End If
                End If
            End While

            '墙体
            Dim Filter_c As FilteredElementCollector
            Dim It_c As FilteredElementIterator
            Filter_c = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            It_c = Filter_c.OfClass(GetType(Autodesk.Revit.DB.Wall)).GetElementIterator()
            Dim WallObject As Autodesk.Revit.DB.Wall
            While (It_c.MoveNext() = True)
                ' DirectCast is used here, unlike the grid pass, because the class filter
                ' guarantees each item is a Wall.
                WallObject = DirectCast(It_c.Current, Autodesk.Revit.DB.Wall)

                If (Not WallObject Is Nothing) Then
                    rvtSet.Insert(WallObject)
                    count1 += 1
                End If
            End While

            '地板2
            Dim Filter_d As FilteredElementCollector
            Dim It_d As FilteredElementIterator
            Filter_d = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            It_d = Filter_d.OfClass(GetType(Autodesk.Revit.DB.Floor)).GetElementIterator()
            Dim FloorObject As Autodesk.Revit.DB.Floor
            While (It_d.MoveNext() = True)
                FloorObject = DirectCast(It_d.Current, Autodesk.Revit.DB.Floor)

                If (Not FloorObject Is Nothing) Then
                    rvtSet.Insert(FloorObject)
                    count1 += 1
                End If
            End While

            Dim fewh As FilteredElementCollector = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            ' The category is given as a raw BuiltInCategory value; no
            ' WhereElementIsNotElementType filter is applied, so its types are queued along with
            ' its instances.
            Dim ecfewh As ElementCategoryFilter = New ElementCategoryFilter(CType(-2009662, BuiltInCategory))
            Dim listfewh As List(Of Autodesk.Revit.DB.ElementId) = fewh.WherePasses(ecfewh).ToElementIds().ToList()

            For Each idxp As Autodesk.Revit.DB.ElementId In listfewh
                rvtSet.Insert(RvtDoc.GetElement(idxp))
                count1 += 1
            Next

            Dim fewf As FilteredElementCollector = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
            ' The same pattern is repeated for a second raw category value.
            Dim ecfewf As ElementCategoryFilter = New ElementCategoryFilter(CType(-2009664, BuiltInCategory))
            Dim listfewf As List(Of Autodesk.Revit.DB.ElementId) = fewf.WherePasses(ecfewf).ToElementIds().ToList()

            For Each idxf As Autodesk.Revit.DB.ElementId In listfewf
                rvtSet.Insert(RvtDoc.GetElement(idxf))
                count1 += 1
            Next

            Me.Guage.Value = Me.Guage.Maximum
            Me.Guage.Style = ProgressBarStyle.Blocks
            Me.BringToFront()
            Me.Refresh()
            Me.Activate()
            StartTime = Now()
            ' Busy-waits about one second while pumping messages so the full bar is painted; with
            ' StartTime at 10:00:00 the loop ends at the first check after 10:00:01.
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Now() > DateAdd(DateInterval.Second, 1, StartTime) ' seconds to wait.

            ' With nothing gathered the deletion pass and its pauses are skipped and the method
            ' still returns True.
            If (rvtSet.Size > 0) Then
                Me.Guage.Minimum = 0
                Me.Guage.Value = 0
                ' The bar is rescaled to one step per queued element; 250 elements give Maximum
                ' 250 and Value 1 through 250.
                Me.Guage.Maximum = rvtSet.Size
                Me.Guage.Style = ProgressBarStyle.Blocks
                Me.GuageLbl.Text = Language.k_ti_Transform_Trans_Mass5FromOldModel
                Me.GuageLbl.Refresh()

                Convertlog.Log.wm(Language.k_ti_Transform_Trans_Mass5FromOldModel)

                StartTime = Now()
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Now() > DateAdd(DateInterval.Second, 1, StartTime) ' seconds to wait.

                Dim index1 As Integer = 0

                For Each ele_r As Element In rvtSet
                    index1 += 1
                    Me.Guage.Value = index1
                    Me.Guage.Refresh()

                    '删除图元
                    ' An element removed along with an earlier one is no longer valid and is skipped.
                    If (ele_r.IsValidObject = True) Then
                        ' Revit accepts Delete only while a transaction is open on the document,
                        ' and this method opens none itself.
                        RvtDoc.Delete(ele_r.Id)
                        ' Regenerating after each deletion brings the model up to date before the
                        ' next element's validity is checked.
                        RvtDoc.Regenerate()
                    End If
                Next
                Me.Guage.Value = Me.Guage.Maximum
                Me.Guage.Style = ProgressBarStyle.Blocks

                StartTime = Now()
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Now() > DateAdd(DateInterval.Second, 1, StartTime) ' seconds to wait.
            End If

            ' Reaching here means every queued element was either deleted or already invalid.
            bRet = True

            Return bRet

        Catch ex As System.Exception
            ' Any failure is shown to the user and reported as False, which the Activated handler
            ' turns into an Abort result; deletions made before the failure are not undone here.
            MsgBox(ex.Message)
            Return False
        End Try

    End Function


End Class
