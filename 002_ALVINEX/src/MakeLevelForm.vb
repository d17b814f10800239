' Turns the height table in SIRCADdata into Revit levels, then closes itself with OK or Abort.
' Load sets Tag to "Pro", and the first Activated event after that does the work: a difference
' update that moves the existing levels in place, or a full rebuild that reuses, creates and
' deletes levels and plan views, depending on DoSIRCAD.ConvertMode. While Tag holds any text, the
' Activated body cannot run again and FormClosing refuses to close the form. The shared
' StartElevation and ReferenceElevation keep the first reused level's height from the rebuild.
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.DB.Architecture
Imports System.Math


Public Class MakeLevelForm
    ''' <summary>
    ''' Stays 9999 until makeLevelNew2001 gives both fields the converted height of the lowest
    ''' reused level; the difference path never assigns either of them.
    ''' </summary>
    Friend Shared StartElevation As Double = 9999
    Friend Shared ReferenceElevation As Double = 9999

    Private Sub MakeLevelForm_Activated( _
                       ByVal sender As System.Object, _
                       ByVal e As System.EventArgs) _
                       Handles MyBase.Activated         'フォームがｱｸﾃｨﾌﾞになる度


        ' Tag is "Pro" only once, straight after Load, so the conversion runs on the first
        ' activation. Setting "Finish" before the long work makes later Activated events,
        ' including those raised while DoEvents pumps messages, skip this block.
        If Me.Tag.ToString = "Pro" Then

            Me.BringToFront()
            Me.Refresh()
            Me.Tag = "Finish" '実行中の時多重起動させない対策

            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""

            ' The outcome starts as OK and becomes Abort if the chosen routine returns False.
            Dim result As DialogResult = Windows.Forms.DialogResult.OK
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                If makeLevelDiff2824(RevitData.RevitCommandData) = False Then result = Windows.Forms.DialogResult.Abort
            Else
                If makeLevelNew2001(RevitData.RevitCommandData) = False Then result = Windows.Forms.DialogResult.Abort
            End If

            GuageLbl.Text = ""
            ' Tag must be cleared before the result ends the dialog, because FormClosing cancels the
            ' close while Tag holds any text.
            Me.Tag = ""
            DialogResult = result
        End If

    End Sub

    Private Sub MakeLevelForm_FormClosing( _
                       ByVal sender As System.Object, _
                       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                       Handles MyBase.FormClosing 'フォームが閉じる時（ｺﾝﾄﾛｰﾙ ボックスの [閉じる] ボタン等）

        ' Both "Pro" (pending) and "Finish" (running) cancel the close, so the user cannot close
        ' the form until Activated clears Tag.
        If Me.Tag.ToString <> "" Then
            e.Cancel = True
        End If
    End Sub

    Private Sub MakeLevelForm_Load( _
                       ByVal sender As System.Object, _
                       ByVal e As System.EventArgs) _
                       Handles MyBase.Load              '最初に立ち上げた時


        Me.Tag = "Pro"

        Me.Text = Commons.YearFolderName

        'Labelをクリア    
        GuageLbl.Text = ""

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks

        ' Abort is the starting outcome; Activated replaces it once the work ends.
        DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    ''' <summary>
    ''' Rebuilds the level set. It sorts the existing levels by elevation, reuses them from the
    ''' bottom up for heights Zpos(1..Nspz+1), creates levels and plan views for any heights left
    ''' over, and deletes the levels it did not reuse. It may also add the RL.USYO level and a
    ''' ground level at Zpos(1) − Z0level. Always returns True.
    ''' </summary>
    Private Function makeLevelNew2001(ByVal cmData As Autodesk.Revit.UI.ExternalCommandData) As Boolean

        '''''''''''''''''スタート位置////////////////////////////////////////////////////////////

        Dim uiapp As UIApplication = cmData.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document

        Dim Idx As Integer = 0
        Dim j As Integer = 1
        Dim doSetup As Boolean = False

        Const ROUND_LEVEL = 0.01
        Const MINIMUM_LEVEL As Double = 0.05
        Const PI_MANNAKA_LEVEL As Double = 0.02

        GuageLbl.Text = "LEVEL 生成"
        GuageLbl.Refresh()

        Convertlog.Log.LogWrite("LEVEL 生成開始")


        '''''''''''Level一覧取得///////////////////////////////////////////////////
        Dim startTime = Now


        ' Busy-waits about one second while pumping messages, so the label and form repaint before
        ' the Revit calls block the UI.
        Do
            Application.DoEvents()
        Loop Until Now > DateAdd(DateInterval.Second, 1, startTime)


        Dim levels01 As ElementSet = RevitUtils.GetAllLevels(uiapp)
        Dim levels02 As ElementSet = RevitUtils.GetAllLevels(uiapp)

        Dim lvls As New ArrayList
        Dim lvl01 As Level
        Dim lvl02 As Level


        Dim levels As ElementSet = RevitUtils.GetAllViews(uiapp)


        Dim viewPlaceList(0) As String
        Dim viewHeightList(0) As Double


        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = UBound(SIRCADdata.BasicGrid.Zpos)
        Guage.Style = ProgressBarStyle.Blocks


        Dim Cntr As Integer = 0
        Dim k As Integer
        Dim lvlStartNo As Integer

        Dim HaveZeroLevel = False

        Dim currentLevel As Level

        '１Ｆレベルの削除に備え最初に１Ｆレベルの名前をMemory
        currentLevel = DirectCast(levels01(0), Level)
        ' A RL.USYO level found first is kept out of lvls: item 1 seeds the list and scanning
        ' starts at index 2, which assumes at least two levels exist. Otherwise item 0 seeds the
        ' list and scanning starts at 1.
        If currentLevel.Name = RL.USYO Then
            lvls.Add(levels01(1))
            HaveZeroLevel = True
            lvlStartNo = 2
        Else
            lvls.Add(levels01(0))
            lvlStartNo = 1
        End If

        Dim para As Parameter = Nothing
        ' Sets the parameters named "タイプのプロパティ" to 1 and "インスタンスのプロパティ" to 0 on the first level's
        ' type; the match uses these exact display names.
        Dim leveltype As LevelType = DirectCast(doc.GetElement(currentLevel.GetTypeId), LevelType)
        For Each paraItem As Object In leveltype.Parameters
            Select Case paraItem.Definition.Name
                Case "タイプのプロパティ"
                    paraItem.Set(1)
                Case "インスタンスのプロパティ"
                    paraItem.Set(0)
            End Select
        Next

        ' Insertion sort by elevation. Each new level goes before the first entry that is not
        ' lower, or after the last entry if that one is lower or equal. Example with lvls [0,10]
        ' and a new level at 5: i=0 passes because 0<5; i=1 is last and 10<=5 is false, so it
        ' inserts at 1, giving [0,5,10]. Any other RL.USYO level only sets HaveZeroLevel.
        For Sno As Integer = lvlStartNo To levels01.Size - 1

            currentLevel = DirectCast(levels01(Sno), Level)

            If currentLevel.Name = RL.USYO Then
                HaveZeroLevel = True
            Else


                For i As Integer = 0 To lvls.Count - 1

                    'lvls insert
                    If i = lvls.Count - 1 Then
                        lvl01 = DirectCast(lvls(i), Level)
                        currentLevel = DirectCast(levels01(Sno), Level)
                        If lvl01.Elevation <= currentLevel.Elevation Then
                            lvls.Add(currentLevel)
                            Exit For
                        Else
                            lvls.Insert(i, currentLevel)
                            Exit For
                        End If
                    Else
                        lvl01 = DirectCast(lvls(i), Level)
                        currentLevel = DirectCast(levels01(Sno), Level)
                        If lvl01.Elevation < currentLevel.Elevation Then
                        Else
                            lvls.Insert(i, levels01(Sno))
                            Exit For
                        End If
                    End If

                Next

            End If

        Next

        'レベル名の変更
        Dim Indx As Integer = 0
        ' Renaming every collected level to prefix plus index frees the target names held by the
        ' other levels before the real names are assigned. The prefix also marks levels left
        ' unused, which the delete loop removes.
        For Each lv1 As Level In lvls
            lv1.Name = RL.TyakunamePrefix & Indx
            Indx += 1
        Next

        'Level作成
        Idx = 1

        Dim ExistsFloor As Boolean = True

        Dim vfTypeCollector As New FilteredElementCollector(doc)

        Dim vfTypeList As IEnumerable(Of ViewFamilyType)
        ' RevitType 1 picks floor-plan view family types and any other value picks structural-plan
        ' types. The query is lazy, so each .First call below runs it again.
        If RevitData.RevitType = 1 Then
            vfTypeList = vfTypeCollector.OfClass(GetType(ViewFamilyType)).Select(
                                                            Function(q)
                                                                Return New With {.elem = q, .type = CType(q, ViewFamilyType)}
                                                            End Function
                                                                ).Where(
                                                            Function(q)
                                                                Return q.type.ViewFamily = ViewFamily.FloorPlan
                                                            End Function
                                                                ).Select(
                                                            Function(q)
                                                                Return q.type
                                                            End Function
                                                                )
        Else
            vfTypeList = vfTypeCollector.OfClass(GetType(ViewFamilyType)).Select(
                                                            Function(q)
                                                                Return New With {.elem = q, .type = CType(q, ViewFamilyType)}
                                                            End Function
                                                                ).Where(
                                                            Function(q)
                                                                Return q.type.ViewFamily = ViewFamily.StructuralPlan
                                                            End Function
                                                                ).Select(
                                                            Function(q)
                                                                Return q.type
                                                            End Function
                                                                )

        End If

        ' Heights start at Zpos(1). Example with Nspz=3 and five levels: four levels get
        ' Zpos(1..4), and after the fourth pass Idx=5 > 4 stops the loop. The fifth level keeps
        ' its prefix name and is deleted later. With only two levels, Idx ends at 3 and the next
        ' loop creates levels for heights 3 and 4.
        For Each lv1 As Level In lvls

            Dim tyaku As Double = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(Idx))
            lv1.Elevation = tyaku

            ' Only the first, lowest level sets the shared elevations.
            If ExistsFloor Then

                StartElevation = tyaku
                ReferenceElevation = tyaku

                ExistsFloor = False
            End If


            ' A duplicate or invalid name throws. The fallback adds the index and a warning
            ' marker, and writes the result back to Tnam.Z so later steps use the name the level
            ' actually has.
            Try
                lv1.Name = SIRCADdata.Tnam.Z(Idx)
            Catch ex As Exception
                lv1.Name = SIRCADdata.Tnam.Z(Idx) & " " & CStr(Idx) & "  警告"
                SIRCADdata.Tnam.Z(Idx) = lv1.Name
            End Try


            Convertlog.Log.LogWrite("   " & lv1.Name & " " & CStr(SIRCADdata.BasicGrid.Zpos(Idx)))

            Idx = Idx + 1

            ' The cap only matters when there are more levels than heights; otherwise the loop
            ' runs through all of lvls.
            If lvls.Count > ( _
               SIRCADdata.Nspz + 1) Then
                If Idx > SIRCADdata.Nspz + 1 Then Exit For
            End If

        Next


        'locate New Level


        For k = Idx To SIRCADdata.Nspz + 1

            Dim tyaku As Double = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(k))

            ' Each created level gets a plan view of the first matching view family type; First
            ' throws if the document has no type of that kind.
            Dim lev As Level = Level.Create(doc, tyaku)


            Try
                lev.Name = SIRCADdata.Tnam.Z(k)
            Catch ex As Exception
                lev.Name = SIRCADdata.Tnam.Z(k) & " " & CStr(k) & "  警告"
                SIRCADdata.Tnam.Z(k) = lev.Name
            End Try

            Dim vfv As ViewPlan = ViewPlan.Create(doc, vfTypeList.First.Id, lev.Id)


            Convertlog.Log.LogWrite("   " & lev.Name & " " & CStr(SIRCADdata.BasicGrid.Zpos(k)))

        Next


        ' Regenerates so the reused and new levels are current before the surplus levels are
        ' deleted.
        doc.Regenerate()
        Application.DoEvents()


        'Levels Notations Delete
        For Each lv1 As Level In lvls

            ' Levels that still carry the temporary prefix are the unused surplus. A failed delete
            ' is shown to the user, and the loop moves on to the next level.
            Try
                Dim str1 As String = (lv1.Name)
                If str1.Contains(RL.TyakunamePrefix) Then

                    Dim ElementToDelete As Element = lv1

                    doc.Delete(ElementToDelete.Id)

                End If
            Catch Ex As Exception

                MsgBox(Ex.Message)

            End Try

        Next

        '1F level
        If HaveZeroLevel = False Then
            ' If no RL.USYO level existed, one is created at elevation 0 with its own plan view.
            Convertlog.Log.LogWrite("   作図用１Ｆレベル 0.15 ")
            Dim lev As Level = Level.Create(doc, 0)
            lev.Name = RL.USYO
            Dim vfv As ViewPlan = ViewPlan.Create(doc, vfTypeList.First.Id, lev.Id)


        End If

        doSetup = True


        ' Re-reads the levels. The ground level is skipped if a level whose name contains RL.Zero
        ' already sits exactly at the converted Zpos(1) − Z0level.
        levels02 = RevitUtils.GetAllLevels(uiapp)

        For Each levm As Level In levels02

            If InStr(levm.Name, RL.Zero, CompareMethod.Binary) > 0 And levm.Elevation = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level) Then
                doSetup = False
                Exit For
            End If

        Next
        'High Level
        If SIRCADdata.Z0level > 0 And doSetup = True Then

            startTime = Now


            Do
                Application.DoEvents()
            Loop Until Now > DateAdd(DateInterval.Second, 0.1, startTime)

            Convertlog.Log.LogWrite("   厚さ＋地盤面レベル LEVEL 地盤面レベル:=" & CStr(SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level))
            Dim h As Double = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level)
            Dim lev As Level = Level.Create(doc, h)

            Try
                lev.Name = RL.Zero
                SIRCADdata.Tnam.Z(0) = lev.Name
            Catch ex As Exception
                lev.Name = RL.Zero + "_"
                SIRCADdata.Tnam.Z(0) = lev.Name

            End Try

            Dim vfv As ViewPlan = ViewPlan.Create(doc, vfTypeList.First.Id, lev.Id)

        End If

        Return True

    End Function

    ''' <summary>
    ''' Creates no levels. Sorts the existing levels by elevation, leaving out RL.USYO and, when
    ''' Z0level is not near zero, the ground level. It then moves them by position onto the Zpos
    ''' heights, after checking that their count and names match. Returns False on a mismatch the
    ''' user does not accept or on a failure.
    ''' </summary>
    Private Function makeLevelDiff2824(ByVal cmData As Autodesk.Revit.UI.ExternalCommandData) As Boolean
        'ﾚﾍﾞﾙのみ作成,過去に作成されてるもの最大
        Dim uiapp As UIApplication = cmData.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document

        'Collector
        Dim fec As FilteredElementCollector = New FilteredElementCollector(doc)

        'Level collector

        Dim filt13 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)


        Dim lvlList As List(Of Level) = (From lv In fec.WherePasses(filt13).WhereElementIsNotElementType.ToElements().OfType(Of Level)()
                                        Where lv.Name <> RL.USYO Order By lv.Elevation
                                        ).ToList

        Dim Zero1F As Level = Nothing
        ' A tolerance of 0.01 treats a smaller Z0level as zero. The ground level is found under
        ' either name makeLevelNew2001 may give it.
        If Math.Abs(SIRCADdata.Z0level) >= 0.01 Then
            Zero1F = lvlList.Find(Function(q) q.Name = RL.Zero OrElse q.Name = RL.Zero + "_")
            If Zero1F IsNot Nothing Then lvlList.Remove(Zero1F)
        End If
        Dim mess As String = ""
        ' The count must equal Nspz+1; after that, every Tnam.Z name from index 1 must be present.
        ' If several names are missing, mess keeps the last one.
        If lvlList.Count <> SIRCADdata.Nspz + 1 Then
            mess = RL.NoLevel
        Else
            Dim lvlNameList As List(Of String) = (From lv In lvlList
                                                 Select lv.Name).ToList

            For i As Integer = 1 To SIRCADdata.Tnam.Z.Length - 1
                If Not lvlNameList.Contains(SIRCADdata.Tnam.Z(i)) Then
                    mess = String.Format(RL.NoLevel2, SIRCADdata.Tnam.Z(i))

                End If
            Next
        End If


        If mess <> "" Then
            ' With every MakeBuzaiForm check off, the user may choose to continue despite the
            ' mismatch; otherwise the error is shown and the routine aborts.
            If MakeBuzaiForm.AreAllChecksOff() Then
                Dim result = MessageBox.Show(RL.canContinueMessage, RL.canContinueCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.No Then
                    Return False
                End If

            Else
                MessageBox.Show(mess, RL.levelErrorTitleTxt, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If


        Try
            '節点レベル作成
            If Not MakeBuzaiForm.ConvertFlags(0) Then
                Return True
            End If
            ' By position, the i-th lowest level gets Zpos(i+1); with three levels, lvlList(0..2)
            ' get Zpos(1..3). An empty Tnam.Z entry is filled with the name of the level that now
            ' holds that height.
            For i = lvlList.Count - 1 To 0 Step -1

                lvlList(i).Elevation = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(i + 1))
                If SIRCADdata.Tnam.Z(i + 1) = "" Then
                    SIRCADdata.Tnam.Z(i + 1) = lvlList(i).Name
                End If

            Next


            If Zero1F IsNot Nothing Then
                ' The ground level moves to Zpos(1) − Z0level and its name is recorded in
                ' Tnam.Z(0), as the rebuild does.
                Zero1F.Elevation = ConvertTool.mm2inch(SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level)
                SIRCADdata.Tnam.Z(0) = Zero1F.Name

            End If

            doc.Regenerate()


        Catch ex As Exception
            ' Any failure while moving levels is reported, and the False result makes Activated
            ' end the dialog with Abort.
            MessageBox.Show(RL.errorLevel3337, RL.levelErrorTitleTxt, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True

    End Function

End Class
