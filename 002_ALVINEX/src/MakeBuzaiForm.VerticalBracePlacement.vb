' Converts SIRCADdata brace records into Revit vertical brace family instances.
' PlaceBracesForRecord resolves a polygon record's layout entry, checks whether any grid cell it
' covers lies in the conversion area, then gets a type through GetOrCreateFamilySymbol and calls
' PlaceVerticalBraces. PlaceVerticalBraces takes end points from ApplyFloorParams or
' ComputeSolidCentroid, and in Difference mode matches existing braces to reuse, retype, delete or
' skip them before placing new ones. FindOrCreateSymbol builds a type name, loads the pattern's
' family when needed and duplicates a type when none matches, and ApplySymbolParameters writes
' dimensions and radii to that type. State is shared through SIRCADdata, RevitData and
' ConvertFlags.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "メンバー関数"
    ''' <summary>
    ''' Returns the brace type for polygon i on level Index, creating it if needed, and fills Params
    ''' for later parameter writes; returns Nothing when the family cannot be loaded, the duplicate
    ''' fails, or the Difference-mode check stops processing.
    ''' </summary>
    Private Function FindOrCreateSymbol(ByVal curdoc As Document, ByVal i As Integer, ByVal Index As Integer, ByRef Params As VVV_TypeParam) As FamilySymbol
        Dim FamSymbName As String = ""
        ' The type name starts with the part of the level name after the separator. If the
        ' separator is absent, IndexOf gives -1 and Substring(0) yields the whole name; if nothing
        ' follows it, a name built from Index is used.
        If SIRCADdata.Tnam.Z(Index).Substring(SIRCADdata.Tnam.Z(Index).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            FamSymbName = EncodedStringTable.DecodeText256() + Index.ToString + EncodedStringTable.З()
        Else
            FamSymbName = SIRCADdata.Tnam.Z(Index).Substring(SIRCADdata.Tnam.Z(Index).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1)
        End If

        If IsLastFlagSet Then FamSymbName = FamSymbName.Replace(StripText, "")

        ' Buzaiabc is the member code, which is appended to the type name and stored in
        ' Params.fgo.
        Dim Buzaiabc As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(i).FgoName)

        If RevitData.ConvFugoFlag = True Then
            ' With code conversion on, a successful lookup is used as is, while an empty result
            ' falls back to the raw code plus the same suffix used when conversion is off.
            Buzaiabc = FindOriginalFugo(RevitData.BuzaiFlag, EncodedStringTable.К(), Buzaiabc)
            If Buzaiabc = "" Then
                Buzaiabc = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(i).FgoName) + EncodedStringTable.DecodeAt94Len2()
            End If
        Else
            Buzaiabc = Buzaiabc + EncodedStringTable.DecodeAt94Len2()
        End If

        FamSymbName = FamSymbName + Buzaiabc

        Dim targetfamily As String = ""
        Dim targetfamilyfullpath As String
        Dim myfamily As Family
        Dim bo As Boolean
        Dim myIset1 As ISet(Of ElementId)
        Dim TempSymbol As FamilySymbol
        Dim NewSymbol As FamilySymbol
        Dim istargetfamilyloaded As Boolean

        ' The section pattern selects the family; a pattern with no Case leaves targetfamily
        ' empty.
        Select Case SIRCADdata.BRAC.Pat
            Case EncodedStringTable.Ц()
                targetfamily = EncodedStringTable.Decode28748_24()
            Case EncodedStringTable.я()
                targetfamily = EncodedStringTable.Decode28480_24()
            Case EncodedStringTable.Decode28376_4()
                targetfamily = EncodedStringTable.Decode28354_26()
            Case EncodedStringTable.џ()
                targetfamily = EncodedStringTable.Decode28118_24()
            Case EncodedStringTable.Decode14284_4()
                targetfamily = EncodedStringTable.Decode27960_26()
            Case EncodedStringTable.DecodeAt124Len2()
                targetfamily = EncodedStringTable.Decode27846_24()
            Case EncodedStringTable.DecodeAt96Len2()
                targetfamily = EncodedStringTable.Decode27554_24()
            Case EncodedStringTable.DecodeText327()
                targetfamily = EncodedStringTable.Decode27406_24()
            Case EncodedStringTable.DecodeAt94Len2()
                targetfamily = EncodedStringTable.Decode27090_24()
            Case EncodedStringTable.Decode268_4()
                targetfamily = EncodedStringTable.Decode27090_26()
        End Select
        ' OriFamName keeps the unmapped family name, which ApplySymbolParameters later tests for
        ' pattern codes, so it must be set before the name is mapped.
        Params.OriFamName = targetfamily
        targetfamily = Commons.MapFamilyName(targetfamily)
        ' MappingReady is cleared on every call and set only when the mapped family is missing and
        ' the original name is used instead.
        Commons.MappingReady = False

        targetfamilyfullpath = SIRCADdata.FamilyPath & EncodedStringTable.Decode26938_10() & targetfamily & EncodedStringTable.DecodeText159()
        myfamily = RevitUtils.GetFamily(curdoc, targetfamily)
        If myfamily Is Nothing Then
            If Params.OriFamName <> targetfamily Then
                Commons.MappingReady = True
                Dim AdMsg As String = EncodedStringTable.DecodeText160() + targetfamily + EncodedStringTable.Decode10282_30() + Params.OriFamName + EncodedStringTable.Decode9950_16()
                ' The fallback message is logged once per distinct text, since the same mapping
                ' can fail for many braces.
                If Not Convertlog.Log.LogItem.Contains(AdMsg) Then Convertlog.Log.AddLogItem(AdMsg)
            End If
            targetfamily = Params.OriFamName
            ' The path is rebuilt because targetfamily reverted to the original name; the load
            ' uses that file under SIRCADdata.FamilyPath.
            targetfamilyfullpath = SIRCADdata.FamilyPath & EncodedStringTable.Decode26938_10() & targetfamily & EncodedStringTable.DecodeText159()
            myfamily = RevitUtils.GetFamily(curdoc, targetfamily)
            If myfamily Is Nothing Then
                If (curdoc.LoadFamily(targetfamilyfullpath) = False) Then
                    Convertlog.Log.AddLogItem(EncodedStringTable.DecodeText160() + targetfamily + EncodedStringTable.Ь() + targetfamilyfullpath)
                    Return Nothing
                End If
                ' LoadFamily returning True does not by itself give the Family object, so it is
                ' looked up again and a miss is treated as failure.
                myfamily = RevitUtils.GetFamily(curdoc, targetfamily)
                If myfamily Is Nothing Then
                    Convertlog.Log.AddLogItem(EncodedStringTable.DecodeText161() + targetfamily + EncodedStringTable.Ь() + targetfamilyfullpath)
                    Return Nothing
                End If
                Convertlog.Log.AddLogItem(String.Format(EncodedStringTable.Decode26812_28(), EncodedStringTable.DecodeText142()) + targetfamily + EncodedStringTable.Ь() + targetfamilyfullpath)
            End If
        End If
        ' bo records whether a new type was duplicated, which later forces all parameter writes
        ' for it.
        bo = False
        myIset1 = myfamily.GetFamilySymbolIds()

        TempSymbol = Nothing
        NewSymbol = Nothing

        istargetfamilyloaded = False
        ' A case-insensitive name match is tried first across all types of the family.
        For Each elmid As ElementId In myIset1
            TempSymbol = TryCast(curdoc.GetElement(elmid), FamilySymbol)
            If (TempSymbol.Name.Equals(FamSymbName, StringComparison.OrdinalIgnoreCase)) Then
                istargetfamilyloaded = True
                NewSymbol = TempSymbol
                Exit For
            End If
        Next
        If Not istargetfamilyloaded Then
            For Each elmid As ElementId In myIset1
                TempSymbol = TryCast(curdoc.GetElement(elmid), FamilySymbol)
                If (TempSymbol.Name.Equals(FamSymbName)) Then
                    istargetfamilyloaded = True
                    NewSymbol = TempSymbol
                    Exit For
                End If
            Next

            If Not istargetfamilyloaded Then
                ' When no name matches, the type duplicated is the last one the loop visited,
                ' renamed to FamSymbName.
                NewSymbol = CType(TempSymbol.Duplicate(FamSymbName), FamilySymbol)
                bo = True
                If NewSymbol Is Nothing Then
                    Convertlog.Log.AddLogItem(EncodedStringTable.DecodeText160() + (myfamily.Name) + EncodedStringTable.Ь() + FamSymbName)
                    Return Nothing
                End If
                Convertlog.Log.AddLogItem(EncodedStringTable.Decode26514_48() + (myfamily.Name) + EncodedStringTable.Ь() + FamSymbName)
            End If
        End If
        ' ParamSetIds holds each type id the first time it is seen; the Sunpo(5) default of 0.5
        ' applies then and again just below for every call.
        If RevitData.ParamSetIds.Contains(NewSymbol.Id) Then
        Else
            RevitData.ParamSetIds.Add(NewSymbol.Id)
            If SIRCADdata.BRAC.Sunpo(5) = 0 Then SIRCADdata.BRAC.Sunpo(5) = 0.5
        End If
        Params.fgo = Buzaiabc
        Params.P1 = SIRCADdata.BRAC.Sunpo(1)
        Params.P2 = SIRCADdata.BRAC.Sunpo(2)
        Params.P3 = SIRCADdata.BRAC.Sunpo(3)
        Params.P4 = SIRCADdata.BRAC.Sunpo(4)
        If SIRCADdata.BRAC.Sunpo(5) = 0 Then SIRCADdata.BRAC.Sunpo(5) = 0.5
        Params.P5 = SIRCADdata.BRAC.Sunpo(5)
        Params.SectionType = SIRCADdata.BRAC.Pat
        ' In Difference mode type parameters are written here unless the name is in the filter
        ' list, because PlaceVerticalBraces writes them only in Normal mode.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If IsInFilterList(DiffIndex.Brace, FamSymbName.ToUpper, Index) Then
            Else
                ApplySymbolParameters(NewSymbol, Nothing, Params, bo)
                Dim ixyz As Integer = GetSteelMaterialIndex(i, DiffIndex.Brace, -1, False)
                ' Steel material is set when ConvertFlags(6) is on or when the type was just
                ' created.
                If ConvertFlags(6) OrElse bo Then RevitUtils.SetParameter_Steel2(NewSymbol, ixyz)
            End If
            If ShouldProcessChecks() = False Then Return Nothing
        End If

        Return NewSymbol
    End Function

    ''' <summary>
    ''' Sets the brace start and end points from the polygon's solids, in mm, offset by the Revit
    ''' origin. Values are added onto the ByRef arguments, so callers must pass zeros, as
    ''' PlaceVerticalBraces does.
    ''' </summary>
    Private Sub ComputeSolidCentroid(ByVal PolyIndex As Integer, ByRef StartX As Double, ByRef StartY As Double, ByRef StartZ As Double, ByRef EndX As Double, ByRef EndY As Double, ByRef EndZ As Double)
        Dim SolidNum As Integer = SIRCADdata.PolygonArrayNew(PolyIndex).SolidNum
        Dim cnt As Integer = 0
        Dim j As Integer = 0
        Dim cnt_haba As Integer = 0
        ' cnt_haba is the divisor for the vertex sums below, chosen by section pattern.
        Select Case SIRCADdata.BRAC.Pat
            Case EncodedStringTable.DecodeAt124Len2(), EncodedStringTable.Decode268_4(), EncodedStringTable.я()
                cnt_haba = 12
            Case EncodedStringTable.DecodeAt94Len2()
                cnt_haba = 16
            Case EncodedStringTable.џ()
                cnt_haba = 8
            Case EncodedStringTable.Decode14284_4()
                cnt_haba = 16
            Case EncodedStringTable.Decode28376_4()
                cnt_haba = 24
            Case EncodedStringTable.Ц()
                cnt_haba = 20
        End Select

        Select Case SIRCADdata.BRAC.Pat
            ' For these two patterns, the first solid's vertices 1 and 2 are taken directly as the
            ' end points, with no averaging.
            Case EncodedStringTable.DecodeAt96Len2(), EncodedStringTable.DecodeText327()
                StartX = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(1).X
                StartY = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(1).Y
                StartZ = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(1).Z

                EndX = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(2).X
                EndY = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(2).Y
                EndZ = SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(1).XYZ(2).Z

            Case Else
                ' Vertices 1 to 4 of each solid are summed into the start and 5 to 8 into the end.
                ' With three solids and cnt_haba 12, each end sums twelve points, so the division
                ' gives their mean.
                For cnt = 1 To SolidNum
                    j = 1
                    Do
                        StartX += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).X
                        StartY += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).Y
                        StartZ += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).Z
                        j += 1
                    Loop Until j > 4

                    j = 5
                    Do
                        EndX += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).X
                        EndY += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).Y
                        EndZ += SIRCADdata.PolygonArrayNew(PolyIndex).SolidN(cnt).XYZ(j).Z
                        j += 1
                    Loop Until j > 8
                Next
                StartX /= cnt_haba
                StartY /= cnt_haba
                StartZ /= cnt_haba
                EndX /= cnt_haba
                EndY /= cnt_haba
                EndZ /= cnt_haba
        End Select
        ' The Revit origin is stored in inches and converted to mm so it can be added to the mm
        ' coordinates.
        StartX += ConvertTool.Inch2mm(RevitData.RevitOriginX)
        StartY += ConvertTool.Inch2mm(RevitData.RevitOriginY)
        StartZ += ConvertTool.Inch2mm(RevitData.RevitOriginZ)
        EndX += ConvertTool.Inch2mm(RevitData.RevitOriginX)
        EndY += ConvertTool.Inch2mm(RevitData.RevitOriginY)
        EndZ += ConvertTool.Inch2mm(RevitData.RevitOriginZ)
    End Sub

    ''' <summary>
    ''' Writes the section values in Params to the type, and to Instance when one is given.
    ''' ForceDiff writes all values; otherwise the dimensions are written only when ConvertFlags(2)
    ''' is set.
    ''' </summary>
    Private Sub ApplySymbolParameters(ByVal SymbCache As FamilySymbol, ByVal Instance As FamilyInstance, ByVal Params As VVV_TypeParam,
                                      ByVal ForceDiff As Boolean)
        ' The member code string is written only when ForceDiff is set.
        If ForceDiff Then RevitUtils.SetParameter_String3(SymbCache, Instance, EncodedStringTable.DecodeAt996Len4(), Params.fgo, Params.OriFamName)

        If ConvertFlags(2) OrElse ForceDiff Then
            RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode15608_4(), Params.P1, False, Params.OriFamName)
            RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode4336_4(), Params.P2, False, Params.OriFamName)
            RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode14438_4(), Params.P3, False, Params.OriFamName)
            RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode7980_4(), Params.P4, False, Params.OriFamName)
            RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode21606_4(), Params.P5, False, Params.OriFamName)
            RevitUtils.SetParameter_String3(SymbCache, Instance, EncodedStringTable.Decode26084_16(), Params.SectionType, Params.OriFamName)
            ' When the original family name contains this pattern code, the same name with the
            ' code swapped is mapped. If it maps to this type's family, the fifth dimension is
            ' written as 0, overriding Params.P5.
            If Params.OriFamName.Contains(EncodedStringTable.Decode268_4()) Then
                Dim targetFamilyName As String = Params.OriFamName.Replace(EncodedStringTable.Decode268_4(), EncodedStringTable.DecodeAt124Len2())
                Dim targetSCADFamilyName As String = Commons.MapFamilyName(targetFamilyName)
                If targetSCADFamilyName = SymbCache.FamilyName Then
                    RevitUtils.SetParameter_Number3(SymbCache, Instance, EncodedStringTable.Decode21606_4(), 0.0, False, targetFamilyName)
                End If
            End If

            ' Root and toe radii are written only when QuavoniaFlag is 1. They go to the type,
            ' never the instance, looked up by FA_ID.
            If SCNPCheck.QuavoniaFlag = 1 Then
                ' Radii come from the LinkEntries row whose FA equals Params.FA_ID. When no row is
                ' found, both radii are written as 1.0 and the type name is logged.
                If Params.OriFamName.Contains(EncodedStringTable.џ()) AndAlso LinkEntries IsNot Nothing Then
                    Dim YZ As Commons.AngleSection = LinkEntries.Find(Function(c) c.FA = Params.FA_ID)
                    If YZ IsNot Nothing Then
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode26020_4()), YZ.RootRadius, False)
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode25956_4()), YZ.ToeRadius, False)
                    Else
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode26020_4()), 1.0, False)
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode25956_4()), 1.0, False)
                        Dim AdMsg As String
                        AdMsg = String.Format(EncodedStringTable.Decode25884_66(), SymbCache.Name)
                        Convertlog.Log.AddLogItem(AdMsg)
                    End If
                ElseIf Params.OriFamName.Contains(EncodedStringTable.я()) AndAlso AltRecords IsNot Nothing Then
                    ' The same lookup, using AltRecords, applies when the original family name
                    ' contains the other pattern code.
                    Dim YZ As Commons.HSection = AltRecords.Find(Function(c) c.FA = Params.FA_ID)
                    If YZ IsNot Nothing Then
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode26020_4()), YZ.RootRadius, False)
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode25956_4()), YZ.ToeRadius, False)
                    Else
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode26020_4()), 1.0, False)
                        RevitUtils.SetParameter_Number(SymbCache.LookupParameter(EncodedStringTable.Decode25956_4()), 1.0, False)
                        Dim AdMsg As String
                        AdMsg = String.Format(EncodedStringTable.Decode25498_66(), SymbCache.Name)
                        Convertlog.Log.AddLogItem(AdMsg)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the record is placed or lies outside the conversion area, and False when
    ''' no type or instance could be made.
    ''' </summary>
    Private Function PlaceBracesForRecord(ByRef PolyIndex As Integer) As Boolean
        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim HaiFile As String = SIRCADdata.PolygonArrayNew(PolyIndex).HaiFile
        Dim HaiRec As Integer = SIRCADdata.PolygonArrayNew(PolyIndex).HaiRec
        Dim StaRec As Integer = SIRCADdata.PolygonArrayNew(PolyIndex).StaRec
        Dim BlockX As Integer = 0
        Dim BlockY As Integer = 0
        Dim LevelNo As Integer = 0
        Dim NodeNo As Integer = 0
        ' The layout record is resolved in one of two ways. For this file code, AIndNodeTN gives
        ' level and node, and only the grid range is copied into VBRAH. Otherwise AGhiRec also
        ' gives block indices and the whole VBRAhai entry is used.
        If HaiFile = EncodedStringTable.Ρ() Then
            ScadTool.AIndNodeTN(HaiFile, HaiRec, LevelNo, NodeNo)
            SIRCADdata.VVTH = SIRCADdata.VVThai(LevelNo, NodeNo)
            SIRCADdata.VBRAH.STX = SIRCADdata.VVTH.STX
            SIRCADdata.VBRAH.STY = SIRCADdata.VVTH.STY
            SIRCADdata.VBRAH.ENX = SIRCADdata.VVTH.ENX
            SIRCADdata.VBRAH.ENY = SIRCADdata.VVTH.ENY
        Else
            ScadTool.AGhiRec(HaiRec, BlockX, BlockY, LevelNo, NodeNo)
            SIRCADdata.VBRAH = SIRCADdata.VBRAhai(BlockX, BlockY, LevelNo, NodeNo)
        End If
        SIRCADdata.VBS = SIRCADdata.VBRAsta(StaRec)
        Dim InArea As Boolean = False
        Dim Params As VVV_TypeParam
        Dim Symbol As FamilySymbol
        Dim Instance As FamilyInstance
        ' The grid range is scanned until the first cell inside the conversion area; a single such
        ' cell is enough to convert the brace.
        For px As Integer = SIRCADdata.VBRAH.STX To SIRCADdata.VBRAH.ENX
            For py As Integer = SIRCADdata.VBRAH.STY To SIRCADdata.VBRAH.ENY
                If ScadTool.CheckConvertArea(px, py, LevelNo, SIRCADdata.ConvAllSkeleton, DiffIndex.Brace) Then InArea = True
                If InArea Then Exit For
            Next
            If InArea Then Exit For
        Next
        If Not InArea Then
            ' A record fully outside the area counts as success, so the caller goes on.
            Return True
        Else
            RevitData.BuzaiFlag = EncodedStringTable.DecodeText357()
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = String.Format(EncodedStringTable.Decode30124_44(), EncodedStringTable.Decode25072_14())
            GuageLbl2.Refresh()
            Params = New VVV_TypeParam
            ' DoEvents lets the form repaint the progress label before the long Revit calls.
            System.Windows.Forms.Application.DoEvents()
            Symbol = GetOrCreateFamilySymbol(doc, PolyIndex, LevelNo, Params)
            If Symbol Is Nothing Then
                Return False
            Else
                GuageLbl2.Visible = False
                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = String.Format(EncodedStringTable.Decode29706_42(), EncodedStringTable.Decode25072_14())
                GuageLbl2.Refresh()
                System.Windows.Forms.Application.DoEvents()
                ' IsSplit True makes PlaceVerticalBraces take its points from ApplyFloorParams.
                Instance = PlaceVerticalBraces(app, doc, Symbol, PolyIndex, LevelNo, Params, True)
                If Instance Is Nothing Then
                    Return False
                Else
                    GuageLbl2.Visible = False
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Places one brace, or two when ApplyFloorParams reports IsNearPanel, and returns the instance
    ''' from the last pass. Result is reset at the start of each pass, so a final pass skipped by
    ''' Continue For returns Nothing.
    ''' </summary>
    Private Function PlaceVerticalBraces(ByVal app As UIApplication, ByVal doc As Document, ByVal Symbol As FamilySymbol, ByVal PolyIndex As Integer,
                                         ByVal LevelIndex As Integer, ByVal Params As VVV_TypeParam, Optional ByVal IsSplit As Boolean = True) As FamilyInstance
        Dim StartX As Double = 0
        Dim EndX As Double = 0
        Dim StartY As Double = 0
        Dim EndY As Double = 0
        Dim StartZ As Double = 0
        Dim EndZ As Double = 0
        Dim StartX1 As Double = 0
        Dim EndX1 As Double = 0
        Dim StartY1 As Double = 0
        Dim EndY1 As Double = 0
        Dim StartZ1 As Double = 0
        Dim EndZ1 As Double = 0
        Dim IsNearPanel As Boolean = False
        Dim LoopCount As Integer = 1
        Dim k As Integer = 0
        If IsSplit Then
            ApplyFloorParams(PolyIndex, StartX, StartY, StartZ, EndX, EndY, EndZ, StartX1, StartY1, StartZ1, EndX1, EndY1, EndZ1, IsNearPanel)
        Else
            ComputeSolidCentroid(PolyIndex, StartX, StartY, StartZ, EndX, EndY, EndZ)
        End If
        Dim BaseLevelIndex As Integer = LevelIndex
        Dim TopLevelIndex As Integer = LevelIndex + 1
        Dim BaseOffset As Double = 0
        Dim TopOffset As Double = 0
        If IsNearPanel Then LoopCount = 2
        ' The top level is the next level; when Zpos has no next entry, the brace spans its own
        ' level.
        If Not (SIRCADdata.BasicGrid.Zpos.Count() > TopLevelIndex) Then TopLevelIndex = LevelIndex
        Dim Result As FamilyInstance = Nothing
        Dim IsNew As Boolean = True
        Dim BaseLevel As Level
        Dim TopLevel As Level
        Dim StartPoint As XYZ
        Dim EndPoint As XYZ
        For k = 1 To LoopCount
            Result = Nothing
            If k = 2 Then
                StartX = StartX1
                StartY = StartY1
                StartZ = StartZ1
                EndX = EndX1
                EndY = EndY1
                EndZ = EndZ1
            End If
            ' Offsets are measured from each level's Zpos, plus Z1level. For example, StartZ 3000,
            ' Zpos 2800 and Z1level 100 give a base offset of 300 mm, converted to inches when
            ' placed.
            BaseOffset = StartZ - SIRCADdata.BasicGrid.Zpos(BaseLevelIndex) + SIRCADdata.Z1level
            TopOffset = EndZ - SIRCADdata.BasicGrid.Zpos(TopLevelIndex) + SIRCADdata.Z1level
            BaseLevel = RevitUtils.GetLevel(app, SIRCADdata.Tnam.Z(BaseLevelIndex))
            TopLevel = RevitUtils.GetLevel(app, SIRCADdata.Tnam.Z(TopLevelIndex))
            StartPoint = New XYZ(ConvertTool.Mm2inch(StartX), ConvertTool.Mm2inch(StartY), ConvertTool.Mm2inch(StartZ))
            EndPoint = New XYZ(ConvertTool.Mm2inch(EndX), ConvertTool.Mm2inch(EndY), ConvertTool.Mm2inch(EndZ))
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                ' Match points include Z1level, unlike StartPoint and EndPoint, so they compare
                ' against the existing candidates' coordinates.
                Dim DiffStart As XYZ = ConvertTool.Mm2inch(New XYZ(StartX, StartY, StartZ + SIRCADdata.Z1level))
                Dim DiffEnd As XYZ = ConvertTool.Mm2inch(New XYZ(EndX, EndY, EndZ + SIRCADdata.Z1level))
                Dim Idx As DiffIndex = DiffIndex.Brace
                ' A candidate matches when both ends lie within MatchTolerance, in either
                ' direction.
                Dim Found As BuzaiItem = BraceCandidates(Idx).Find(Function(c) (c.Point1.DistanceTo(DiffStart) <= MatchTolerance AndAlso c.Point2.DistanceTo(DiffEnd) <= MatchTolerance) OrElse
                                                                        (c.Point1.DistanceTo(DiffEnd) <= MatchTolerance AndAlso c.Point2.DistanceTo(DiffStart) <= MatchTolerance))
                Dim OldInstance As FamilyInstance = If(Found Is Nothing, Nothing, TryCast(Found.Instance, FamilyInstance))
                Dim OldName As String = If(OldInstance IsNot Nothing, OldInstance.Symbol.Name.ToUpper(), Symbol.Name)
                ' A filtered name ends the whole call at once, returning the matched instance or
                ' Nothing and skipping any remaining pass.
                If IsInFilterList(Idx, OldName.ToUpper(), LevelIndex) Then Return OldInstance
                If Found IsNot Nothing Then
                    ' The match is removed so it cannot match another brace, even when this
                    ' level's origin is not selected.
                    BraceCandidates(Idx).RemoveAll(Function(c) c Is Found)
                    If Not IsInSelectedOrigin(LevelIndex, Idx) Then Continue For
                    ' Same direction: the old instance is kept and only retyped if needed.
                    ' Reversed direction: it is deleted and a new brace is placed below.
                    If Found.Point1.DistanceTo(DiffStart) <= MatchTolerance AndAlso Found.Point2.DistanceTo(DiffEnd) <= MatchTolerance Then
                        If OldInstance.Symbol.Id <> Symbol.Id Then OldInstance.ChangeTypeId(Symbol.Id)
                        Result = OldInstance
                        IsNew = False
                    Else
                        doc.Delete(OldInstance.Id)
                    End If
                Else
                    If Not IsInSelectedOrigin(LevelIndex, Idx) Then Continue For
                    ' An unmatched brace is created only when ConvertFlags(7) is set.
                    If Not ConvertFlags(7) Then Continue For
                End If
            End If
            If Result Is Nothing Then
                Result = RevitUtilsCommand.PlaceVBrace(doc, StartPoint, EndPoint, Symbol, BaseLevel, TopLevel, ConvertTool.Mm2inch(BaseOffset), ConvertTool.Mm2inch(TopOffset))
                ' Regenerate runs before the result is checked and logged, so the new element's
                ' geometry is current for later steps.
                doc.Regenerate()
                If Result Is Nothing Then
                    Convertlog.Log.AddLogItem(String.Format(EncodedStringTable.Decode29444_54(), EncodedStringTable.Decode25072_14()))
                    Return Nothing
                End If
                Convertlog.Log.AddLogItem(String.Format(EncodedStringTable.Decode25610_46(), EncodedStringTable.Decode25072_14()) + Symbol.Name)
            End If
            ' Steel material and type parameters are written here only in Normal mode; in
            ' Difference mode FindOrCreateSymbol handles them.
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
                Dim SteelIndex As Integer = GetSteelMaterialIndex(PolyIndex, DiffIndex.Brace, -1, IsSplit)
                If ConvertFlags(6) OrElse IsNew Then RevitUtils.SetParameter_Steel(Result, SteelIndex)
                ApplySymbolParameters(Symbol, Result, Params, True)
            End If
        Next
        Return Result
    End Function
#End Region

#Region "メンバー変数"

#End Region

End Class
