' Runs one conversion into the active Revit document as a chain of modal dialogs, each wrapped in
' its own Transaction. Each transaction is started before its dialog opens, committed when the
' dialog returns OK and rolled back otherwise. All of them sit inside one TransactionGroup that is
' assimilated at the end, so the run becomes a single undo entry. Stages run in a fixed order, and
' a cancelled early stage stops the later ones. The forms share static state in
' ConvertSIRCADSettingData, SIRCADdata, GlobalClass and SCNPCheck, so those values are set before
' the matching dialog opens; progress and timing go to Convertlog, which is shown at the end.
Imports App.Resources

Public Class ConvertSR

    Public Shared Function Convert_new() As Boolean
        Dim pnRet As Boolean
        pnRet = False

        Dim rtRet As DialogResult = DialogResult.Abort
        Dim startTime As Date = Now '計測開始
        Dim EndTime As Date = Now

        Dim uiapp As Autodesk.Revit.UI.UIApplication = RevitData.RevitCommandData.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = uiapp.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = uidoc.Document

        Dim ModelName As String

        ModelName = Commons.YearFolderName

        ' A fresh list for each run, so entries gathered into GirderEntries during an earlier
        ' conversion are not carried into this one.
        MakeBuzaiForm.GirderEntries = New List(Of MakeBuzaiForm.ChangeRecord)

        ' The log is emptied before ValidateConvertAreas; when validation fails, the method
        ' returns False without opening the group or showing any log.
        Convertlog.Log.ResetItems()
        If (MakeBuzaiForm.ValidateConvertAreas() = False) Then
            Return False
        End If

        Dim ConvErrFlag As Boolean
        Dim t As Autodesk.Revit.DB.Transaction = Nothing
        ' Every stage transaction below is created inside this group. Assimilate at end_proc
        ' merges the committed ones into one undo step, and rolled-back ones leave nothing behind.
        Dim tg As New Autodesk.Revit.DB.TransactionGroup(doc, EncodedStringTable.DecodeAt128Len16())
        ConvErrFlag = False
        tg.Start()
        Try
            Convertlog.Log.ResetItems()
            startTime = Now() '計測開始
            ' First log line: the model name, the Revit version and the start time are handed to a
            ' format string from the table.
            Convertlog.Log.AddItem(String.Format(EncodedStringTable.DecodeAt22388Len72(), ModelName, RevitSupport.AppServices.Application.Info.Version, startTime))
            If (ConvertSIRCADSettingData.DeleteRevitModelFlag = True) Then
                ' In Difference mode no deletion dialog runs; in every other mode, DelRevitForm
                ' runs inside its own transaction.
                If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference) Then
                    '-----------------------------------------------------------
                Else
                    Dim m_DelRevitForm As DelRevitForm = New DelRevitForm()
                    t = New Autodesk.Revit.DB.Transaction(doc)
                    t.Start(EncodedStringTable.DecodeAt21730Len34())
                    rtRet = m_DelRevitForm.ShowDialog()
                    m_DelRevitForm.Dispose()
                    m_DelRevitForm = Nothing
                    ' Cancelling the deletion rolls it back and jumps straight to end_proc, so
                    ' none of the later stages run.
                    If (rtRet = DialogResult.OK) Then
                        t.Commit()
                    Else
                        t.RollBack()
                        GoTo end_proc
                    End If
                '-----------------------------------------------------------------------------
                End If

            End If
            Dim m_makeLevelForm As MakeLevelForm = New MakeLevelForm()
            ' The transaction is started before ShowDialog so that any changes the form makes
            ' while it is open land in it and can be undone by RollBack.
            t = New Autodesk.Revit.DB.Transaction(doc)
            t.Start(EncodedStringTable.DecodeAt21394Len20())
            rtRet = m_makeLevelForm.ShowDialog()
            m_makeLevelForm.Dispose()
            m_makeLevelForm = Nothing
            '-----------------------------------------------------
            If (rtRet <> DialogResult.OK) Then
                ' From here each stage is nested in the Else of the one before it. A non-OK result
                ' rolls back that stage only and skips every later stage by falling through to
                ' end_proc.
                t.RollBack()
            Else
                t.Commit()
                '----------------------------------------------------------
                Dim m_makeGridForm As MakeGridForm = New MakeGridForm()
                t = New Autodesk.Revit.DB.Transaction(doc)
                t.Start(EncodedStringTable.DecodeAt21256Len18())
                rtRet = m_makeGridForm.ShowDialog()
                m_makeGridForm.Dispose()
                m_makeGridForm = Nothing
                '------------------------------------------------------------------
                If (rtRet <> DialogResult.OK) Then
                    t.RollBack()
                Else
                    t.Commit()
                    '----------------------------------------------------------
                    Dim m_GetMaterialsForm As GetMaterialsForm = New GetMaterialsForm()
                    t = New Autodesk.Revit.DB.Transaction(doc)
                    t.Start(EncodedStringTable.DecodeAt21192Len26())
                    rtRet = m_GetMaterialsForm.ShowDialog()
                    m_GetMaterialsForm.Dispose()
                    m_GetMaterialsForm = Nothing
                    '---------------------------------------------------------------
                    If (rtRet <> DialogResult.OK) Then
                        t.RollBack()
                    Else
                        t.Commit()
                        '--------------------------------------------------------------
                        GlobalClass.KisoKuiFlg = False
                        ' KisoKuiFlg is False for this first MakeBuzaiForm pass and is set True
                        ' before the second pass of the same form further down.
                        Dim m_MakeBuzaiForm As MakeBuzaiForm = New MakeBuzaiForm()
                        t = New Autodesk.Revit.DB.Transaction(doc)
                        t.Start(EncodedStringTable.DecodeAt20972Len28())
                        rtRet = m_MakeBuzaiForm.ShowDialog()
                        m_MakeBuzaiForm.Dispose()
                        m_MakeBuzaiForm = Nothing
                        '---------------------------------------------------------
                        If (rtRet <> DialogResult.OK) Then
                            t.RollBack()
                        Else
                            ' Regenerate before Commit so the document is brought up to date
                            ' before the changes are committed and the next stage works on them.
                            doc.Regenerate()
                            t.Commit()

                            ' Ids in ChangeTopFCCs get a separate transaction. Each id that still
                            ' resolves to a FamilyInstance with a STRUCTURAL_SECTION_INVERTED
                            ' parameter has that parameter set to 0. Missing elements and other
                            ' element types are skipped without notice.
                            If (RevitUtilsCommand.ChangeTopFCCs.Count > 0) Then
                                t = New Autodesk.Revit.DB.Transaction(doc)
                                t.Start(EncodedStringTable.DecodeAt20972Len28())
                                For Each fccid As Autodesk.Revit.DB.ElementId In RevitUtilsCommand.ChangeTopFCCs
                                    Dim fce As Autodesk.Revit.DB.Element = doc.GetElement(fccid)
                                    If (Not fce Is Nothing) Then
                                        Dim fcc As Autodesk.Revit.DB.FamilyInstance = TryCast(fce, Autodesk.Revit.DB.FamilyInstance)
                                        If (Not fcc Is Nothing) Then
                                            Dim fcc_param As Autodesk.Revit.DB.Parameter
                                            fcc_param = fcc.Parameter(Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_SECTION_INVERTED)
                                            If (Not fcc_param Is Nothing) Then
                                                fcc_param.Set(0)
                                            End If
                                        End If

                                    End If
                                Next
                                doc.Regenerate()
                                t.Commit()
                            End If


                            t = New Autodesk.Revit.DB.Transaction(doc)
                            'RevitDBのトランザクションを開始します。この処理の後にキャンセルボタンを押しても変更は無かったことにはできません。
                            t.Start(EncodedStringTable.DecodeAt20748Len24())

                            ' If RefreshJoinOrders reports failure, its changes are rolled back,
                            ' and the rebar stages and the second member pass are all skipped.
                            If (MakeBuzaiForm.RefreshJoinOrders() = False) Then
                                t.RollBack()
                            Else
                                '--------------------------------------------------------------
                                doc.Regenerate()
                                t.Commit()


                                ' Because the flag is set True just before it is tested, whether
                                ' the rebar stage runs here depends only on SIRCADdata.ConvRebar.
                                ConvertSIRCADSettingData.SigutibuKentouFlag = True
                                If (ConvertSIRCADSettingData.SigutibuKentouFlag = True) Then

                                    If (SIRCADdata.ConvRebar = True) Then
                                        ' Mode 1 is set for the rebar pass that follows the first
                                        ' MakeBuzaiForm pass; the pass after the second
                                        ' MakeBuzaiForm uses 2.
                                        SIRCADdata.RebaCeaterMode = 1
                                        Dim m_MakeTekinForm As MakeTekinForm = New MakeTekinForm()
                                        t = New Autodesk.Revit.DB.Transaction(doc)
                                        t.Start(EncodedStringTable.DecodeAt20564Len20())
                                        ' Unlike the other stages, this transaction is committed
                                        ' in Finally whatever happens. That covers OK, cancel (the
                                        ' GoTo to end_proc still runs Finally first) and an
                                        ' exception, which only sets ConvErrFlag and lets the
                                        ' later stages go on.
                                        Try
                                            rtRet = m_MakeTekinForm.ShowDialog()
                                            m_MakeTekinForm.Dispose()
                                            m_MakeTekinForm = Nothing
                                            If (rtRet <> DialogResult.OK) Then
                                                GoTo end_proc
                                            End If
                                        Catch ex As Exception
                                            ConvErrFlag = True
                                        Finally
                                            doc.Regenerate()
                                            t.Commit()
                                        End Try
                                    End If
                                End If

                                ' Thirteen ConvertSIRCADSettingData flags are cleared and
                                ' KisoKuiFlg is set True, so the second MakeBuzaiForm pass opens
                                ' with shared settings different from the first pass.
                                ConvertSIRCADSettingData.RChaiFlag = False
                                ConvertSIRCADSettingData.SChaiFlag = False
                                ConvertSIRCADSettingData.RPhaiFlag = False
                                ConvertSIRCADSettingData.SPhaiFlag = False
                                ConvertSIRCADSettingData.RGhaiFlag = False
                                ConvertSIRCADSettingData.SGhaiFlag = False
                                ConvertSIRCADSettingData.RBhaiFlag = False
                                ConvertSIRCADSettingData.SBhaiFlag = False
                                ConvertSIRCADSettingData.SLhaiFlag = False
                                ConvertSIRCADSettingData.WWhaiFlag = False
                                ConvertSIRCADSettingData.OOhaiFlag = False
                                ConvertSIRCADSettingData.VBhaiFlag = False
                                ConvertSIRCADSettingData.BchaiFlag = False
                                GlobalClass.KisoKuiFlg = True
                                Dim m_MakeBuzaiForm2 As MakeBuzaiForm = New MakeBuzaiForm()
                                t = New Autodesk.Revit.DB.Transaction(doc)
                                'RevitDBのトランザクションを開始します。この処理の後にキャンセルボタンを押しても変更は無かったことにはできません。
                                t.Start(EncodedStringTable.DecodeAt20972Len28())
                                rtRet = m_MakeBuzaiForm2.ShowDialog()
                                m_MakeBuzaiForm2.Dispose()
                                m_MakeBuzaiForm2 = Nothing
                                ' Cancelling the second pass rolls it back and skips the second
                                ' rebar pass and the span comparison.
                                If (rtRet <> DialogResult.OK) Then
                                    t.RollBack()
                                Else
                                    doc.Regenerate()
                                    t.Commit()
                                    '------------------------------


                                    If (SIRCADdata.ConvRebar = True) Then
                                        ' Second rebar pass, committed in Finally exactly as the
                                        ' first one is.
                                        SIRCADdata.RebaCeaterMode = 2
                                        Dim m_MakeTekinForm As MakeTekinForm = New MakeTekinForm()
                                        t = New Autodesk.Revit.DB.Transaction(doc)
                                        t.Start(EncodedStringTable.DecodeAt20564Len20())
                                        Try
                                            rtRet = m_MakeTekinForm.ShowDialog()
                                            m_MakeTekinForm.Dispose()
                                            m_MakeTekinForm = Nothing
                                            If (rtRet <> DialogResult.OK) Then
                                                GoTo end_proc
                                            End If
                                        Catch ex As Exception
                                            ConvErrFlag = True
                                        Finally
                                            doc.Regenerate()
                                            t.Commit()
                                        End Try
                                    End If
                                    '-------------------------------
                                    If (SCNPCheck.QuavoniaFlag = 1) Then
                                        ' When QuavoniaFlag is 1, CompareGirderSpans runs in its
                                        ' own transaction, committed without a Regenerate.
                                        ' CreateSharedParameters is then called after that commit,
                                        ' while this method has no transaction open.
                                        t = New Autodesk.Revit.DB.Transaction(doc)
                                        t.Start(EncodedStringTable.DecodeAt20972Len28())

                                        MakeBuzaiForm.CompareGirderSpans()
                                        t.Commit()

                                    End If
                                    If (SCNPCheck.QuavoniaFlag = 1) Then
                                        MakeBuzaiForm.CreateSharedParameters(doc)
                                    End If
                                End If
                            End If
                        End If
                        '--------------------------------------------------------------------
                    End If
                End If
            End If
' end_proc is reached both by normal completion and by the GoTo jumps on cancellation; every path
' that arrives here assimilates the group.
end_proc:
            If (SCNPCheck.QuavoniaFlag = 1) Then
                MakeBuzaiForm.WriteConvertLog()
            End If

            ' Assimilate commits the group even after a cancel, so stages already committed stay
            ' in the document.
            tg.Assimilate()
            ' A rebar-stage exception ends the run here: the log is shown with the failure variant
            ' of the prompt and False is returned, with no timing line added.
            If (ConvErrFlag = True) Then
                ' 強制終了する場合、後処理をする
                ' 強制終了前処理
                ' 擬装DIALOG
                Convertlog.DisplayLog(False)
                pnRet = False
                Return pnRet
            End If
            EndTime = Now
            ' 作業時間
            Dim elapsed As Long = DateDiff(DateInterval.Second, startTime, EndTime)   '経過時間をタイムスパンに設定
            Dim timeDiff As String

            ' For elapsed = 125, elapsed \ 60 gives 2 minutes and elapsed Mod 60 gives 5 seconds.
            ' The seconds are appended to a table prefix and cut to at most their last two
            ' characters by Right. Both numbers pass through MyStrConvNarrow before being joined
            ' with separators from the table.
            timeDiff = BasicTool.MyStrConvNarrow(Format(elapsed \ 60, "")) & EncodedStringTable.DecodeAt100Len2() & BasicTool.MyStrConvNarrow(Right(EncodedStringTable.DecodeAt7630Len4() & Format(elapsed Mod 60, ""), 2)) & EncodedStringTable.DecodeAt20440Len2() '分・秒
            ' The closing log line places the model name, the end time and the formatted duration
            ' between fixed fragments from the table.
            Convertlog.Log.AddItem(EncodedStringTable.DecodeAt22388Len12() & ModelName & EncodedStringTable.DecodeAt20360Len14() & EndTime & EncodedStringTable.DecodeAt20248Len14() & timeDiff & EncodedStringTable.DecodeAt21764Len14())
            Convertlog.DisplayLog(True)
            pnRet = True
        Catch ex As Exception
            ' An exception not caught inside a stage shows the log with the failure prompt. It
            ' commits a transaction that is still open rather than rolling it back, and
            ' assimilates the group only if Assimilate has not already run, so changes made up to
            ' the failure are kept.
            Convertlog.DisplayLog(False)
            pnRet = False
            If (Not t Is Nothing) Then
                If (t.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started) Then
                    t.Commit()
                End If
            End If
            If (tg.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started) Then
                tg.Assimilate()
            End If
        End Try
        Return pnRet
    End Function
End Class
