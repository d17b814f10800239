' Turns the polygon records in SIRCADdata.PolygonArrayNew into Revit elements in a fixed order of
' category passes. A first pass counts the records that will be placed, so the progress bar can be
' sized, and the rebar info arrays are then reset. In Difference mode CollectMembers runs before
' any placement. The passes then place walls, beams, windows and doors, and finally foundations,
' slabs, columns, girders, small beams and braces, all sharing the index i, the counter Cnt and
' the gauge. After that come the Difference-mode deletion, the two-line flags on framing types, a
' reset of the remark data and a stretch of the grids, and the method returns True.
Option Explicit On
Imports Autodesk.Revit.DB
Imports App.Resources

''' <summary>
''' MakeBuzaiForm（梁／柱／スラブ／壁／基礎／杭／間柱／階段）を作成するクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region " ALVINEX 作成モジュール "

    ''' <summary>
    ''' MakeBuzaiForm（梁／柱／スラブ／壁／基礎／杭／間柱／階段）の作成サブルーチン
    ''' </summary>
    ''' <returns>正終了時Trueを返します</returns>
    ''' <remarks></remarks>
    Private Function BuildBuzaiElements() As Boolean

#Region "="  '//------- メイン部 -------
        ' Each pass below reuses i as its record index and resets it to 1 first. Records are read
        ' from 1 to c, so element 0 of PolygonArrayNew is never visited by these loops.
        Dim i As Integer = 1 'ループ用

        ' Upper bound for every pass over PolygonArrayNew; when it is 0 or less, no loop body runs
        ' and MaxCnt stays 0.
        Dim c As Long = SIRCADdata.Polygon3DArrayNewNum

        ' A single timestamp is reused for the one-second pauses and for the three-second DoEvents
        ' throttle in every pass.
        Dim ap As Date = Now

        ' Running count of placed records across all passes, so the gauge keeps climbing through
        ' each category instead of restarting at zero.
        Dim Cnt As Integer = 0

        ' Refresh repaints the label at once, so the message is visible before the long passes
        ' below begin.
        GuageLbl.Text = "Revit部材を作成中です。"
        GuageLbl.Refresh()
        Convertlog.Log.wm("Revit作成部材数のカウントを開始します")

        ' Busy-waits for one second while pumping Windows messages, so pending paints and input
        ' are handled before counting starts and the form does not look frozen.
        ap = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Now > ap.AddSeconds(1)

        ' One counter per category; their sum becomes the gauge maximum, so each must count the
        ' same records its placement pass handles.
        Dim MaxCnt As Integer = 0
        Dim Kisoall As Integer = 0
        Dim Kabe As Integer = 0
        Dim RGCnt As Integer = 0
        Dim RBCnt As Integer = 0
        Dim SLCnt As Integer = 0
        Dim WWCnt As Integer = 0
        Dim SCCnt As Integer = 0
        Dim SGCnt As Integer = 0
        Dim VBCnt As Integer = 0
        Dim BCCnt As Integer = 0
        Dim SBCnt As Integer = 0
        Dim LineID As Integer = 0
        Dim Solid As Integer = 0
        Dim filename As String = ""

        i = 1 'ループ用

        ' The counting pass applies the same tests as the placement passes: a record counts only
        ' when SolidNum is positive and the setting flag for its LineID and file name is on.
        Do While i <= c
            With SIRCADdata.PolygonArrayNew(i)
                LineID = .LineID
                Solid = .SolidNum
                filename = .HaiFile

                ' Records with a SolidNum of zero or less are skipped here and in every placement
                ' pass.
                If Solid > 0 Then
                    Select Case LineID
                        Case 2002 '基礎
                            If ConvertSIRCADSettingData.KisoFlag = True Then
                                Kisoall = Kisoall + 1
                            End If
                        ' Wall IDs 2102 and 3802 are treated alike; the file name with spaces
                        ' removed by NoSpc decides whether RChaiFlag or RPhaiFlag governs the
                        ' count, and both add to Kabe.
                        Case 2102, 3802 '壁
                            Select Case MyboxLib.NoSpc(filename)
                                Case EncodedStringTable.buh(), EncodedStringTable.bxs()
                                    If ConvertSIRCADSettingData.RChaiFlag = True Then
                                        Kabe = Kabe + 1
                                    End If
                                Case Else
                                    If ConvertSIRCADSettingData.RPhaiFlag = True Then
                                        Kabe = Kabe + 1
                                    End If
                            End Select
                        ' IDs 2203, 2302, 2502 and 2403 each map to exactly one flag and one
                        ' counter, with no file-name test.
                        Case 2203
                            If ConvertSIRCADSettingData.RGhaiFlag = True Then
                                RGCnt = RGCnt + 1
                            End If
                        Case 2302
                            If ConvertSIRCADSettingData.RBhaiFlag = True Then
                                RBCnt = RBCnt + 1
                            End If
                        Case 2502
                            If ConvertSIRCADSettingData.SLhaiFlag = True Then
                                SLCnt = SLCnt + 1
                            End If
                        Case 2403
                            If ConvertSIRCADSettingData.WWhaiFlag = True Then
                                WWCnt = WWCnt + 1
                            End If
                        Case 3002
                            ' Column records (3002) are split by file name between SChaiFlag and
                            ' SPhaiFlag, but both add to the same counter SCCnt.
                            Select Case MyboxLib.NoSpc(filename)
                                Case EncodedStringTable.bxt()
                                    If ConvertSIRCADSettingData.SChaiFlag = True Then
                                        SCCnt = SCCnt + 1
                                    End If
                                Case Else
                                    If ConvertSIRCADSettingData.SPhaiFlag = True Then
                                        SCCnt = SCCnt + 1
                                    End If
                            End Select
                        Case 3103
                            If ConvertSIRCADSettingData.SGhaiFlag = True Then
                                SGCnt = SGCnt + 1
                            End If
                        Case 3202
                            If ConvertSIRCADSettingData.SBhaiFlag = True Then
                                SBCnt = SBCnt + 1
                            End If
                        Case 3303
                            ' Records with ID 3303 are split by file name: the first two names
                            ' count toward BCCnt under BchaiFlag, and all other names count toward
                            ' VBCnt under VBhaiFlag.
                            Select Case MyboxLib.NoSpc(filename)
                                Case EncodedStringTable.DecodeText308(), EncodedStringTable.Ξ()
                                    If ConvertSIRCADSettingData.BchaiFlag = True Then
                                        BCCnt = BCCnt + 1
                                    End If
                                Case Else
                                    If ConvertSIRCADSettingData.VBhaiFlag = True Then
                                        VBCnt = VBCnt + 1
                                    End If
                            End Select
                    End Select
                End If

            End With
            i = i + 1
        Loop

        '初期化
        MaxCnt = Kisoall + Kabe + RGCnt + RBCnt + SLCnt + WWCnt + SCCnt + SGCnt + VBCnt + BCCnt + SBCnt
        ' The gauge runs from 0 to MaxCnt, and every placed record steps Value by one. For
        ' example, 3 walls, 2 girders and 5 slabs give MaxCnt 10. A WinForms ProgressBar throws if
        ' Value goes above Maximum, so placement passes must not step more often than the counting
        ' pass counted.
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = MaxCnt
        Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks

        Cnt = 0

        ' Each of the four rebar info collections is emptied: its count goes to 0 and its array is
        ' cut to a single element, so no data from an earlier run is left when the placement calls
        ' below run.
        SIRCADdata.ColInfoForRebarN = 0
        ReDim SIRCADdata.ColInfoForRebar(0)

        SIRCADdata.GirInfoForRebarN = 0
        ReDim SIRCADdata.GirInfoForRebar(0)

        SIRCADdata.KisInfoForRebarN = 0
        ReDim SIRCADdata.KisInfoForRebar(0)

        SIRCADdata.KuiInfoForRebarN = 0
        ReDim SIRCADdata.KuiInfoForRebar(0)

        ' 作図対象モードと、差分モードの区別

        Dim Doc As Document = RevitData.RevitCommandData.Application.ActiveUIDocument.Document

#Region "="  '//差分作図モード
        ' In Difference mode CollectMembers runs once, before any placement pass, so whatever it
        ' gathers reflects the model as it stood before this run.
        If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference) Then

            Call CollectMembers()

        End If
#End Region

#Region "=" '//壁の作図
        ' The wall pass runs when either wall flag is on; the flag tested per record then depends
        ' on the file name.
        If ConvertSIRCADSettingData.RChaiFlag = True OrElse ConvertSIRCADSettingData.RPhaiFlag = True Then

            '下地処理
            If SCNPCheck.QuavoniaFlag = 1 Then

                ' Only when QuavoniaFlag = 1. The converter is set and the messages are loaded
                ' before the first wall is placed in the loop below.
                SIRCADdata.ActiveConverter = New HoopSettings()

                ' After this call the messages are loaded, and the converter assigned just above
                ' is in place for the placement calls in the loop.
                Call SIRCADReadSTA.LoadMessages()

            End If

            i = 1 'ループ用
            '
            ap = Now

            ' Wall pass: only IDs 2102 and 3802 with a positive SolidNum are handled here; every
            ' other record is left to the later passes.
            Do While i <= c
                With SIRCADdata.PolygonArrayNew(i)
                    LineID = .LineID
                    Solid = .SolidNum
                    filename = .HaiFile

                    If Solid > 0 Then
                        Select Case LineID
                            Case 2102, 3802
                                ' The first two file names go to PlaceBuzai under RChaiFlag, and
                                ' the name from Ε() goes to PlacePPBuzai under RPhaiFlag; any
                                ' other file name places nothing in this pass.
                                Select Case MyboxLib.NoSpc(filename)
                                    Case EncodedStringTable.buh(), EncodedStringTable.bxs()
                                        If ConvertSIRCADSettingData.RChaiFlag = True Then
                                            Cnt = Cnt + 1
                                            ' The gauge and the label "n／MaxCnt" are updated and
                                            ' repainted before the element is placed, so the count
                                            ' shown includes the record now being worked on.
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            ' DoEvents runs at most once every three seconds
                                            ' rather than once per element. For example, if 40
                                            ' walls are placed over 10 seconds, messages are
                                            ' pumped about three times, which keeps the window
                                            ' responsive without slowing each placement.
                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            ' PlaceBuzai gets True as its second argument only
                                            ' when SystemType is 3 and RevitType is 2; in every
                                            ' other combination it gets False.
                                            If GlobalClass.SystemType = 3 AndAlso RevitData.RevitType = 2 Then
                                                Call PlaceBuzai(i, True)
                                            Else
                                                Call PlaceBuzai(i, False)
                                            End If
                                        End If
                                    Case EncodedStringTable.Ε()
                                        If ConvertSIRCADSettingData.RPhaiFlag = True Then
                                            Cnt = Cnt + 1
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            Call PlacePPBuzai(i)
                                        End If
                                End Select
                        End Select
                    End If

                End With
                i = i + 1
            Loop

            If i > c Then

            Else
                GoTo ErrorExit
            End If

        End If
#End Region

#Region "="  '//梁の作図
        ' ---v1.05 耐圧版以外は間隔を開ける
        If GlobalClass.KisoKuiFlg = False Then
            ' Unless KisoKuiFlg is set, the method pauses for one second with messages pumped
            ' between the wall pass and the beam pass; the same pause comes before the next two
            ' passes.
            ap = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Now > ap.AddSeconds(1)
        End If

        ' Beam pass: girders (2203) and beams (2302) are placed only when their own flag is on.
        If ConvertSIRCADSettingData.RGhaiFlag = True OrElse ConvertSIRCADSettingData.RBhaiFlag = True Then

            i = 1 'ループ用

            ap = Now

            Do While i <= c
                With SIRCADdata.PolygonArrayNew(i)
                    LineID = .LineID
                    Solid = .SolidNum
                    filename = .HaiFile

                    If Solid > 0 Then
                        Select Case LineID
                            Case 2203
                                If ConvertSIRCADSettingData.RGhaiFlag = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    ' The same SystemType 3 and RevitType 2 test as in the wall
                                    ' pass chooses the second argument to PlaceBuzai2.
                                    If GlobalClass.SystemType = 3 And RevitData.RevitType = 2 Then
                                        Call PlaceBuzai2(i, True)
                                    Else
                                        Call PlaceBuzai2(i, False)
                                    End If
                                End If

                            Case 2302
                                If ConvertSIRCADSettingData.RBhaiFlag = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    ' Beams with ID 2302 are handed to ApplyRebarCovers with True
                                    ' as the second argument.
                                    Call ApplyRebarCovers(i, True)
                                End If

                        End Select
                    End If

                End With
                i = i + 1
            Loop

            If i > c Then
            Else
                GoTo ErrorExit
            End If

        End If
#End Region

#Region "="  '// Window/Door の作図　
        ' ---v1.05 耐圧版以外は間隔を開ける
        If GlobalClass.KisoKuiFlg = False Then
            ap = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Now > ap.AddSeconds(1)
        End If

        ' Window and door pass: each 2403 record with a positive SolidNum is counted and passed to
        ' TryBuildWall, with no file-name test.
        If ConvertSIRCADSettingData.WWhaiFlag = True Then
            i = 1 'ループ用

            ap = Now

            Do While i <= c
                With SIRCADdata.PolygonArrayNew(i)
                    LineID = .LineID
                    Solid = .SolidNum
                    filename = .HaiFile

                    If Solid > 0 Then

                        Select Case LineID
                            Case 2403
                                Cnt = Cnt + 1
                                Guage.Value = Cnt
                                Guage.Refresh()
                                GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                GuageLbl.Refresh()

                                If Now > ap.AddSeconds(3) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    ap = Now
                                End If

                                ' The loop moves on to the next record whether or not TryBuildWall
                                ' returns False.
                                If TryBuildWall(i) = False Then i = i + 0
                        End Select

                    End If

                End With
                i = i + 1
            Loop

            If i > c Then
            Else
                GoTo ErrorExit
            End If

        End If
#End Region

#Region "="  '// 基礎/スラブ/柱/大梁/小梁/ブレース の作図　　
        ' ---v1.05 耐圧版以外は間隔を開ける
        If GlobalClass.KisoKuiFlg = False Then
            ap = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Now > ap.AddSeconds(1)
        End If

        ' Runs the combined pass when any of the listed flags is on; within the loop each LineID
        ' still checks its own flag, so a record whose flag is off is skipped even though the loop
        ' runs.
        If ConvertSIRCADSettingData.KisoFlag = True OrElse ConvertSIRCADSettingData.RChaiFlag = True OrElse ConvertSIRCADSettingData.RPhaiFlag = True OrElse ConvertSIRCADSettingData.SLhaiFlag = True OrElse _
            ConvertSIRCADSettingData.SChaiFlag = True OrElse ConvertSIRCADSettingData.SPhaiFlag = True OrElse ConvertSIRCADSettingData.SGhaiFlag = True OrElse ConvertSIRCADSettingData.SBhaiFlag = True OrElse ConvertSIRCADSettingData.VBhaiFlag = True OrElse ConvertSIRCADSettingData.BchaiFlag = True Then

            i = 1 'ループ用

            ap = Now

            Do While i <= c
                With SIRCADdata.PolygonArrayNew(i)
                    LineID = .LineID
                    Solid = .SolidNum
                    filename = .HaiFile

                    If Solid > 0 Then
                        Select Case LineID
                            Case 2002
                                ' Foundations are placed only when KisoFlag and KisoKuiFlg are
                                ' both True; otherwise 2002 records are passed over here.
                                If ConvertSIRCADSettingData.KisoFlag = True And GlobalClass.KisoKuiFlg = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    Call ConvertBuzai(i, True)
                                End If
                            Case 2502
                                If ConvertSIRCADSettingData.SLhaiFlag = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    ' Each slab is followed by Doc.Regenerate, so the model is
                                    ' brought up to date with that slab before the next record is
                                    ' placed.
                                    Call ConvertHaiLayer(i)

                                    Doc.Regenerate()
                                End If
                            Case 3002
                                Select Case MyboxLib.NoSpc(filename)
                                    ' Column records are split by file name: the name from bxt()
                                    ' goes to ConvertPolygon under SChaiFlag, and the names from
                                    ' Ε() and Decode8094_16() go to ConvertPolygon2 under
                                    ' SPhaiFlag.
                                    Case EncodedStringTable.bxt()
                                        If ConvertSIRCADSettingData.SChaiFlag = True Then
                                            Cnt = Cnt + 1
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            Call ConvertPolygon(i)
                                        End If
                                    Case EncodedStringTable.Ε(), EncodedStringTable.Decode8094_16()
                                        If ConvertSIRCADSettingData.SPhaiFlag = True Then
                                            Cnt = Cnt + 1
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            Call ConvertPolygon2(i)
                                        End If
                                End Select
                            Case 3103
                                If ConvertSIRCADSettingData.SGhaiFlag = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    ' The label prefix for this ID and for 3303 comes from
                                    ' EncodedStringTable.bxv() instead of the literal used by the
                                    ' other categories; the count format is the same.
                                    GuageLbl.Text = EncodedStringTable.bxv() & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    ' In this pass PlaceBuzai is called with only the record
                                    ' index, unlike the two-argument calls in the wall pass.
                                    Call PlaceBuzai(i)
                                End If
                            Case 3202
                                If ConvertSIRCADSettingData.SBhaiFlag = True Then
                                    Cnt = Cnt + 1
                                    Guage.Value = Cnt
                                    Guage.Refresh()
                                    GuageLbl.Text = "Revit部材を作成中です。（" & CStr(Cnt) & "／" & CStr(MaxCnt)
                                    GuageLbl.Refresh()

                                    If Now > ap.AddSeconds(3) Then
                                        System.Windows.Forms.Application.DoEvents()
                                        ap = Now
                                    End If

                                    Call PlaceBuzaiInstance(i)
                                End If
                            Case 3303
                                ' Records with ID 3303 are routed by file name: two names go to
                                ' PlaceBuzaiSymbol under BchaiFlag, and three others go to
                                ' PlaceBracesForRecord under VBhaiFlag.
                                Select Case MyboxLib.NoSpc(filename)
                                    Case EncodedStringTable.DecodeText308(), EncodedStringTable.Ξ()
                                        If ConvertSIRCADSettingData.BchaiFlag = True Then
                                            Cnt = Cnt + 1
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = EncodedStringTable.bxv() & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            Call PlaceBuzaiSymbol(i)
                                        End If
                                    Case EncodedStringTable.bxw(), EncodedStringTable.Decode8094_16(), EncodedStringTable.Ρ()
                                        If ConvertSIRCADSettingData.VBhaiFlag = True Then
                                            Cnt = Cnt + 1
                                            Guage.Value = Cnt
                                            Guage.Refresh()
                                            GuageLbl.Text = EncodedStringTable.bxv() & CStr(Cnt) & "／" & CStr(MaxCnt)
                                            GuageLbl.Refresh()

                                            If Now > ap.AddSeconds(3) Then
                                                System.Windows.Forms.Application.DoEvents()
                                                ap = Now
                                            End If

                                            Call PlaceBracesForRecord(i)
                                        End If
                                End Select
                        End Select
                    End If

                End With
                i = i + 1
            Loop

            If i > c Then
            Else
                GoTo ErrorExit

            End If

        End If
#End Region

#Region "=差分処理"
        ' Deletion step for Difference mode; it runs after every placement pass and only when
        ' ShouldProcessChecks returns True.
        If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference) Then

            If ShouldProcessChecks() = True Then

                Dim deleteList As New List(Of ElementId)

                ' The last index to visit is the number of DiffIndex values minus one; dividing by
                ' 1 with \ leaves the count unchanged. For example, six enum values give indices 0
                ' to 5.
                Dim elemType = [Enum].GetValues(GetType(DiffIndex)).Length \ 1 - 1

                ' Here i is reused as an index into BraceCandidates rather than as a record index;
                ' the placement passes are already finished.
                For i = 0 To elemType
                    If BraceCandidates(i).Count > 0 Then
                        ' Candidates are kept only when they are family instances whose family
                        ' name matches the symbol chosen for their index: RCWallSymbolNew for 4,
                        ' DSWallSymbol for 5 and RebarFamilySymbolNew for all others. Only those
                        ' elements reach the delete list.
                        If i = 4 Then
                            BraceCandidates(i).RemoveAll(Function(e) Not (TryCast(e.Instance, FamilyInstance)?.Symbol.FamilyName = SIRCADdata.RCWallSymbolNew?.FamilyName))
                        ElseIf i = 5 Then
                            BraceCandidates(i).RemoveAll(Function(e) Not (TryCast(e.Instance, FamilyInstance)?.Symbol.FamilyName = SIRCADdata.DSWallSymbol?.FamilyName))
                        Else
                            BraceCandidates(i).RemoveAll(Function(e) Not (TryCast(e.Instance, FamilyInstance)?.Symbol.FamilyName = SIRCADdata.RebarFamilySymbolNew?.FamilyName))
                        End If
                    End If

                    If BraceCandidates(i).Count > 0 Then
                        ' The IDs of the remaining candidates are gathered into one list, so the
                        ' deletion below is a single call for all categories.
                        deleteList.AddRange((From e In BraceCandidates(i) Select e.Instance.Id).ToList())

                        ' Only indices 1 and 2 are logged, with a beam or foundation-beam label.
                        ' For each item the log gets its element ID and both end points, each
                        ' coordinate converted by ConvertTool.inch2mm.
                        If i = 1 OrElse i = 2 Then

                            Convertlog.Log.wm(String.Format(EncodedStringTable.bxx(), If(i = 1, " (梁)", " (基礎梁)")))

                            For Each item As BuzaiItem In BraceCandidates(i)

                                Convertlog.Log.wm(String.Format(EncodedStringTable.bxz(), item.Instance.Id, ConvertTool.inch2mm(item.Point1.X), ConvertTool.inch2mm(item.Point1.Y), ConvertTool.inch2mm(item.Point1.Z), ConvertTool.inch2mm(item.Point2.X), ConvertTool.inch2mm(item.Point2.Y), ConvertTool.inch2mm(item.Point2.Z)))

                            Next

                        End If

                    End If

                Next

                ' Doc.Delete is called once, and only when at least one element is left after
                ' filtering.
                If deleteList.Count > 0 Then
                    Doc.Delete(deleteList)
                End If
            End If

        End If
#End Region

#Region "=２本形状処理"

        '梁
        If SCNPCheck.QuavoniaFlag = 1 Then

            ' Collects structural framing instances (not types) whose type has the parameter named
            ' by STIfc, grouped by type ID. The count parameters set below belong to the type, so
            ' one value is written per group.
            Dim cGCL As New FilteredElementCollector(RevitData.RevitCommandData.Application.ActiveUIDocument.Document)
            Dim cGCS As New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
            Dim colList As List(Of List(Of FamilyInstance)) = cGCL.WherePasses(cGCS).WhereElementIsNotElementType().ToElements() _
                                                         .OfType(Of FamilyInstance)().Where(Function(f) f.Symbol.LookupParameter(MakeSteelForm.FiXed.STIfc.ToString()) IsNot Nothing) _
                                                         .GroupBy(Function(f) f.Symbol.Id) _
                                                         .Select(Function(f) f.ToList()).ToList()

            '≦100㎜オフセットは２本形状
            Dim offset As Double = ConvertTool.mm2inch(100.0)

            ' For each group, the spacing and steel width are read from the first instance's type
            ' and used for every instance in that group.
            For Each col As List(Of FamilyInstance) In colList

                '配置間隔と鉄骨幅
                Dim dAnkaFam As Double = -1, StlFam As Double = -1

                '材質リストを取得
                For Each dc As KeyValuePair(Of String, Commons.MappingTableStruct) In Commons.MappingTable

                    ' The first MappingTable entry whose family name matches supplies the
                    ' parameter names. Each ParamName value can hold a comma-separated list, and
                    ' only its first entry is used, trimmed; for example "A, B" gives "A".
                    If dc.Value.FamilyName = col.First().Symbol.FamilyName Then

                        'ファミリーパラメータの値を取得
                        Dim paramName As String = dc.Value.ParamName(EncodedStringTable.DecodeAt94Len2()).Split(","c).First().Trim()
                        Dim findParam As Parameter = col.First().Symbol.LookupParameter(paramName)
                        If findParam IsNot Nothing Then
                            ' dAnkaFam is the spacing read with AsDouble, so it is in the model's
                            ' internal units like offset; if the parameter is missing it keeps its
                            ' starting value of -1.
                            dAnkaFam = findParam.AsDouble()
                        End If

                        paramName = dc.Value.ParamName(EncodedStringTable.љ()).Split(","c).First().Trim()
                        findParam = col.First().Symbol.LookupParameter(paramName)
                        If findParam IsNot Nothing Then
                            StlFam = findParam.AsDouble()
                        End If

                        ' Only the first matching entry is used; later entries with the same
                        ' family name are ignored.
                        Exit For

                    End If

                Next

                ' Groups where either value is still -1, or was read as zero or less, get no
                ' parameter change at all.
                If dAnkaFam <= 0 OrElse StlFam <= 0 Then Continue For

                '２本形状付与パラメータを取得
                Dim infoLeft As Parameter = col.First().Symbol.LookupParameter("本数情報左")
                Dim infoRight As Parameter = col.First().Symbol.LookupParameter("本数情報右")
                ' Both count parameters must exist and be writable, since both are always set
                ' below; otherwise the group is skipped.
                If infoLeft Is Nothing OrElse infoLeft.IsReadOnly OrElse infoRight Is Nothing OrElse infoRight.IsReadOnly Then
                    Continue For
                End If


                ' startCnt ends as 0 when no instance has a floor beside it, 1 when some instance
                ' has a floor on exactly one side, and 2 as soon as any instance has floors on
                ' both sides.
                Dim startCnt As Integer = 0
                For ii As Integer = 0 To col.Count() - 1

                    Dim fi As FamilyInstance = col(ii)

                    '構造梁の方向ベクトル点
                    Dim cc0 As XYZ = (TryCast(fi.Location, LocationCurve)).Curve.GetEndPoint(0)
                    ' The two end points of the instance's location curve give the beam's
                    ' direction.
                    Dim cc11 As XYZ = (TryCast(fi.Location, LocationCurve)).Curve.GetEndPoint(1)

                    '構造梁の方向ベクトル
                    Dim vecDirCol As XYZ = (cc11 - cc0).Normalize()
                    ' Crossing Z with the beam direction gives the horizontal perpendicular; for a
                    ' beam along +X this is +Y, and jj = -1 then points to -Y.
                    Dim vecDirColNorm As XYZ = XYZ.BasisZ.CrossProduct(vecDirCol).Normalize()

                    Dim reserveCnt0h As Integer = 0
                    ' jj takes only the values -1 and 1, so exactly two side boxes are tested, one
                    ' on each side of the beam.
                    For jj As Integer = -1 To 1 Step 2

                        Dim BaseList As List(Of XYZ) = New List(Of XYZ)()
                        ' The eight corners describe a box on side jj. Along the beam it runs from
                        ' offset after one end to offset before the other; across, from dAnkaFam
                        ' to dAnkaFam + offset out from the axis; vertically, from offset above
                        ' the end points down to StlFam + offset below them. For a beam from
                        ' (0,0,z) to (L,0,z) and jj = 1, this gives x in [offset, L-offset] and y
                        ' in [dAnkaFam, dAnkaFam+offset].
                        BaseList.Add(cc0 + vecDirCol * offset + vecDirColNorm * jj * dAnkaFam + XYZ.BasisZ * offset)
                        BaseList.Add(cc0 + vecDirCol * offset + vecDirColNorm * jj * (dAnkaFam + offset) + XYZ.BasisZ * offset)
                        BaseList.Add(cc11 - vecDirCol * offset + vecDirColNorm * jj * (dAnkaFam + offset) + XYZ.BasisZ * offset)
                        BaseList.Add(cc11 - vecDirCol * offset + vecDirColNorm * jj * dAnkaFam + XYZ.BasisZ * offset)
                        BaseList.Add(cc0 + vecDirCol * offset + vecDirColNorm * jj * dAnkaFam - XYZ.BasisZ * (StlFam + offset))
                        BaseList.Add(cc0 + vecDirCol * offset + vecDirColNorm * jj * (dAnkaFam + offset) - XYZ.BasisZ * (StlFam + offset))
                        BaseList.Add(cc11 - vecDirCol * offset + vecDirColNorm * jj * (dAnkaFam + offset) - XYZ.BasisZ * (StlFam + offset))
                        BaseList.Add(cc11 - vecDirCol * offset + vecDirColNorm * jj * dAnkaFam - XYZ.BasisZ * (StlFam + offset))

                        ' The minimum and maximum of the eight corners per axis give the
                        ' axis-aligned outline that contains them; for a sloped or skewed beam
                        ' this box is larger than the corner shape itself.
                        Dim baseMinX As Double = BaseList.Min(Function(b) b.X)
                        Dim baseMinY As Double = BaseList.Min(Function(b) b.Y)
                        Dim baseMinZ As Double = BaseList.Min(Function(b) b.Z)

                        Dim baseMaxX As Double = BaseList.Max(Function(b) b.X)
                        Dim baseMaxY As Double = BaseList.Max(Function(b) b.Y)
                        Dim baseMaxZ As Double = BaseList.Max(Function(b) b.Z)

                        '範囲内の床を収集
                        Dim cGCL0 As New FilteredElementCollector(RevitData.RevitCommandData.Application.ActiveUIDocument.Document)
                        Dim cGCS0 As New ElementCategoryFilter(BuiltInCategory.OST_Floors)
                        ' The category filter and BoundingBoxIntersectsFilter are combined with
                        ' AND, so only floors whose bounding box touches this outline are found.
                        Dim bbox As New BoundingBoxIntersectsFilter(New Outline(New XYZ(baseMinX, baseMinY, baseMinZ), New XYZ(baseMaxX, baseMaxY, baseMaxZ)))
                        Dim andFilter As New LogicalAndFilter(cGCS0, bbox)
                        Dim findFloor As List(Of Autodesk.Revit.DB.Floor) = cGCL0.WherePasses(andFilter).WhereElementIsNotElementType().ToElements().OfType(Of Autodesk.Revit.DB.Floor)().ToList()

                        ' reserveCnt0h counts how many of the two sides, from 0 to 2, have at
                        ' least one floor.
                        If findFloor.Count > 0 Then
                            reserveCnt0h += 1
                        End If

                    Next

                    ' Floors on both sides end the scan of this group with 2. A single side sets 1
                    ' but the scan goes on in case a later instance reaches 2, and an instance
                    ' with no floor never lowers an earlier result. For example, instances giving
                    ' 1, 0, 2 end with startCnt 2.
                    If reserveCnt0h = 2 Then
                        startCnt = 2 : Exit For
                    ElseIf reserveCnt0h = 1 Then
                        startCnt = 1
                    End If
                Next

                'パラメータに値を入力
                If startCnt = 1 Then
                    ' startCnt 1 writes left 1 and right 0, startCnt 2 writes left 0 and right 1,
                    ' and 0 clears both. These are type parameters, so every instance of the type
                    ' shows the result.
                    infoLeft.Set(1)
                    infoRight.Set(0)
                ElseIf startCnt = 2 Then
                    infoLeft.Set(0)
                    infoRight.Set(1)
                Else
                    infoLeft.Set(0)
                    infoRight.Set(0)
                End If

            Next

        End If


        ' Each remark field is reset from the element of its array at index zero. Any exception is
        ' caught and discarded, so the method carries on; the fields after the one that failed are
        ' then not reset.
        Try
            ' 備考データの初期化
            SIRCADdata.KOBAH = SIRCADdata.KOBAhai(0, 0)

            SIRCADdata.YUKAH = SIRCADdata.YUKAhai(0, 0, 0)
            SIRCADdata.KABEH = SIRCADdata.KABEhai(0, 0, 0, 0)

            SIRCADdata.SLABH = SIRCADdata.SLABhai(0, 0)


            SIRCADdata.RCH = SIRCADdata.RChai(0, 0, 0)
            SIRCADdata.SCH = SIRCADdata.SChai(0, 0, 0)


            SIRCADdata.RGH = SIRCADdata.RGhai(0, 0, 0, 0)
            SIRCADdata.SGH = SIRCADdata.SGhai(0, 0, 0, 0)


            SIRCADdata.WWH = SIRCADdata.WWhai(0, 0, 0, 0)
            SIRCADdata.XWH = SIRCADdata.XWhai(0, 0)

            SIRCADdata.VBRAH = SIRCADdata.VBRAhai(0, 0, 0, 0)

            SIRCADdata.FCCH = SIRCADdata.FCChai(0, 0)
            SIRCADdata.GGTH = SIRCADdata.GGThai(0, 0)
            SIRCADdata.WWTH = SIRCADdata.WWThai(0, 0)
            SIRCADdata.VVTH = SIRCADdata.VVThai(0, 0)

            SIRCADdata.HBRA = SIRCADdata.HBRAhai(0, 0)
        Catch ex As Exception

        End Try

#End Region


        ' Runs only when ReferenceElevation is below StartElevation. The top is the highest level
        ' elevation, starting from 0, so if every level is below 0 the top stays 0. Each grid
        ' created by MakeGridForm is then given a vertical extent from 2000 mm below the reference
        ' to 2000 mm above that top.
        If MakeLevelForm.ReferenceElevation < MakeLevelForm.StartElevation Then

            Dim levels As ElementSet = RevitUtils.GetAllLevels(RevitData.RevitCommandData.Application)

            Dim leveltop As Double = 0

            For Each v As Autodesk.Revit.DB.Level In levels
                If v.Elevation >= leveltop Then
                    leveltop = v.Elevation
                End If
            Next

            For Each v As Autodesk.Revit.DB.Grid In MakeGridForm.CreatedGrids
                v.SetVerticalExtents(MakeLevelForm.ReferenceElevation - ConvertTool.mm2inch(2000), leveltop + ConvertTool.mm2inch(2000))
            Next

        End If

        ' Sets the gauge to full at the end, whatever value the passes reached.
        Guage.Value = Guage.Maximum
        Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks

        ' A last one-second pause with messages pumped, so the full gauge is painted before the
        ' method returns.
        ap = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Now > ap.AddSeconds(1)

        '正常終了
        Return True

' Reached only through the GoTo statements after the placement loops; it returns False without
' running the deletion, parameter or grid steps.
ErrorExit:  '異常終了
        Return False

#End Region

    End Function
#End Region

End Class
