' Shared helpers that place structural family instances into the active Revit document: columns,
' beams, vertical braces with an analytical member, and plate/nut instances. Each method activates
' the family symbol if needed, creates the instance with Document.Create.NewFamilyInstance, and
' then adjusts level and offset parameters. Two shared lists are filled as a side effect:
' PlaceColumn adds to ChangeTopFCCs, and PlaceBeam adds to MakeBuzaiForm.GirderEntries. Revit only
' allows document changes inside an open transaction, so callers must start one before calling any
' of these methods.
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Lighting
Imports System.Collections.Generic

Public Class RevitUtilsCommand

    ''' <summary>
    ''' Entries build up across every PlaceColumn call for the lifetime of the class. Nothing in
    ''' this class removes entries from the list.
    ''' </summary>
    Public Shared ChangeTopFCCs As New List(Of ElementId)   '頂部フェイススイッチチェック済みIDリスト


    ''' <summary>
    ''' Creates the column with topLevel as its host level, then sets the base level, top level and
    ''' both offsets explicitly. The final placement therefore depends on these parameters, not on
    ''' the level passed to creation.
    ''' </summary>
    Public Shared Function PlaceColumn(ByVal point As Autodesk.Revit.DB.XYZ,
     ByVal columnType As Autodesk.Revit.DB.FamilySymbol,
     ByVal baseLevel As Autodesk.Revit.DB.Level,
     ByVal topLevel As Autodesk.Revit.DB.Level,
     ByVal baseOffset As Double,
     ByVal topOffset As Double,
     ByVal isSlant As Boolean,
     ByVal point2 As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.FamilyInstance

        Dim columnStructuralType As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Column
        'Create new family instance for column on baseLevel at given point.
        If (Not columnType.IsActive) Then
            ' Revit rejects placement of a symbol that is not active. Activating it first lets an
            ' unplaced type be used directly.
            columnType.Activate()
        End If

        '家族インスタンス作成
        Dim newColumn As Autodesk.Revit.DB.FamilyInstance = Nothing
        ' A slanted column is created along a bound line from point to point2. A vertical column
        ' uses only point, and point2 is ignored.
        If isSlant Then
            newColumn = RevitData.RevitCommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(Autodesk.Revit.DB.Line.CreateBound(point, point2), columnType, topLevel, columnStructuralType)
        Else
            newColumn = RevitData.RevitCommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(point, columnType, topLevel, columnStructuralType)
        End If

        If newColumn IsNot Nothing Then

            '柱下位置まわりのオフセットセット
            Dim parameter1 As Parameter = newColumn.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
            Dim parameter2 As Parameter = newColumn.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
            Dim parameter3 As Parameter = newColumn.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
            Dim parameter4 As Parameter = newColumn.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
            ' Each parameter is set only if the instance exposes it, so a family that lacks one of
            ' them keeps its own value.
            If parameter1 IsNot Nothing Then parameter1.Set(baseLevel.Id)
            If parameter2 IsNot Nothing Then parameter2.Set(topLevel.Id)
            If parameter4 IsNot Nothing Then parameter4.Set(baseOffset)
            If parameter3 IsNot Nothing Then

                '柱頂オフセットが前後レベルで同一であった場合、ファミリ自体の頂部オフセット(通常200)が考慮されてしまうため常に1を入れる
                If baseLevel.Id = topLevel.Id And topOffset = 0 Then
                    '頂部フェイススイッチ用リストに登録
                    ChangeTopFCCs.Add(newColumn.Id)

                    ' Example: if the base and top level are both the same level and topOffset is
                    ' 0, the id is recorded and an offset of 1 (internal units) is written.
                    ' topOffset is passed ByVal, so the caller's value stays unchanged. If the
                    ' instance has no top-offset parameter, the column is not recorded at all.
                    topOffset = 1
                End If
                parameter3.Set(topOffset)
            End If
        End If

        Return newColumn
    End Function


    ''' <summary>
    ''' Builds the beam line from the six coordinates and places the beam with topLevel as its
    ''' reference level. The method returns Nothing when the points are too close together, so
    ''' callers must handle that case.
    ''' </summary>
    Public Shared Function PlaceBeam(ByVal Sx As Double,
                            ByVal Sy As Double,
                            ByVal Sz As Double,
                            ByVal Ex As Double,
                            ByVal Ey As Double,
                            ByVal Ez As Double,
                            ByVal baseLevel As Autodesk.Revit.DB.Level,
                            ByVal topLevel As Autodesk.Revit.DB.Level,
                            ByVal beamType As Autodesk.Revit.DB.FamilySymbol) As Autodesk.Revit.DB.FamilyInstance

        '始点
        Dim startPt As New XYZ(Sx, Sy, Sz)
        '終点
        Dim endPt As New XYZ(Ex, Ey, Ez)

        '始終点が重なっていたら設置せず
        If startPt.DistanceTo(endPt) <= RevitData.RevitCommandData.Application.Application.ShortCurveTolerance Then
            ' Line.CreateBound throws for curves shorter than the application's
            ' ShortCurveTolerance. Returning early here avoids that exception.
            Return Nothing
        End If

        '線作成
        Dim line As Autodesk.Revit.DB.Curve = Autodesk.Revit.DB.Line.CreateBound(startPt, endPt)

        '梁を設置可能にする
        If (Not beamType.IsActive) Then
            beamType.Activate()
        End If

        '20210511 梁配置基準レベル追加
        Dim newBeam As Autodesk.Revit.DB.FamilyInstance = RevitData.RevitCommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(line, beamType, topLevel, Autodesk.Revit.DB.Structure.StructuralType.Beam)

        '部材リストに登録
        If SCNPCheck.QuavoniaFlag = 1 Then
            ' An entry is recorded only when QuavoniaFlag is 1. It stores the requested
            ' endpoints, not the ones Revit may adjust.
            Dim BZList As New MakeBuzaiForm.ChangeRecord With {
                .Index = MakeBuzaiForm.DiffIndex.Girder,
                .ElementRef = newBeam.Id,
                .Points = New List(Of XYZ) From {startPt, endPt},
                .Label = beamType.Name
            }
            MakeBuzaiForm.GirderEntries.Add(BZList)
        End If

        Return newBeam

    End Function

    ''' <summary>
    ''' Places a vertical brace from sPoint to ePoint, then sets its reference, base and top levels
    ''' and its offsets. It then creates an analytical member that follows the brace and associates
    ''' the two. Doc should be the active document, because the instance is created there but
    ''' regenerated and associated through Doc.
    ''' </summary>
    Public Shared Function PlaceVBrace(ByVal Doc As Autodesk.Revit.DB.Document,
                                         ByVal sPoint As Autodesk.Revit.DB.XYZ,
                                         ByVal ePoint As Autodesk.Revit.DB.XYZ,
                                         ByVal VbraceType As Autodesk.Revit.DB.FamilySymbol,
                                         ByVal startLevel As Autodesk.Revit.DB.Level,
                                         ByVal endLevel As Autodesk.Revit.DB.Level,
                                         ByVal startAttach As Double,
                                         ByVal endAttach As Double) As Autodesk.Revit.DB.FamilyInstance

        Dim structuralType As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Brace

        Dim elemLevelId As ElementId = startLevel.Id

        If (Not VbraceType.IsActive) Then
            VbraceType.Activate()
        End If

        ' The brace is first created at a single point on startLevel. Its location curve is then
        ' replaced with the full sPoint to ePoint line.
        Dim newColumn As Autodesk.Revit.DB.FamilyInstance = RevitData.RevitCommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(sPoint, VbraceType, startLevel, structuralType)

        Dim newloc As Autodesk.Revit.DB.LocationCurve = newColumn.Location
        If (newloc IsNot Nothing) Then
            newloc.Curve = Autodesk.Revit.DB.Line.CreateBound(sPoint, ePoint)
            Doc.Regenerate()
        End If

        ' The reference level is set after the curve is replaced and the document is regenerated.
        ' This way it applies to the final geometry.
        Dim Parambase As Autodesk.Revit.DB.Parameter = newColumn.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
        If (Parambase IsNot Nothing) Then
            Dim baseresult As Boolean = Parambase.[Set](elemLevelId)
            Doc.Regenerate()
        End If


        If (newColumn IsNot Nothing) Then
            Dim start_level As Parameter = newColumn.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM)
            Dim end_level As Parameter = newColumn.Parameter(BuiltInParameter.SCHEDULE_TOP_LEVEL_PARAM)
            Dim StartOffset As Parameter = newColumn.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_OFFSET_PARAM)
            Dim EndOffset As Parameter = newColumn.Parameter(BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM)

            Dim HpStart As Parameter = newColumn.Parameter(BuiltInParameter.Y_JUSTIFICATION)

            Dim Vbstart As Parameter = newColumn.Parameter(BuiltInParameter.START_Y_JUSTIFICATION)
            Dim VbMid As Parameter = newColumn.Parameter(BuiltInParameter.YZ_JUSTIFICATION)
            Dim VbEnd As Parameter = newColumn.Parameter(BuiltInParameter.END_Y_JUSTIFICATION)

            Dim StartOffset3 As Parameter = newColumn.Parameter(BuiltInParameter.INSTANCE_STRUCT_USAGE_PARAM)

            If StartOffset3 IsNot Nothing Then
                StartOffset3.Set(7)
                Doc.Regenerate()
            End If

            ' The document is regenerated after each level change, so the next parameter is set
            ' against updated geometry. The two offsets are written without their own
            ' regeneration; the Regenerate call below covers them.
            If (start_level IsNot Nothing) Then
                Dim start_id As ElementId = startLevel.Id
                Dim start_result As Boolean = start_level.[Set](start_id)
                Doc.Regenerate()
            End If
            If (end_level IsNot Nothing) Then
                Dim end_id As ElementId = endLevel.Id
                Dim end_result As Boolean = end_level.[Set](end_id)
                Doc.Regenerate()
            End If
            If (StartOffset IsNot Nothing) Then
                StartOffset.[Set](startAttach)
            End If
            If (EndOffset IsNot Nothing) Then
                EndOffset.[Set](endAttach)
            End If
        End If
        If (newColumn IsNot Nothing) Then
            Dim result As Boolean
            ' Regenerating here makes the heights read next reflect all the level and offset
            ' changes. The analytical line keeps the requested plan positions but takes its Z
            ' values from the placed brace. Example: with sPoint (0,0,0) and ePoint (10,0,12), if
            ' the returned Z values are 0.5 and 12.5, the analytical line runs from (0,0,0.5) to
            ' (10,0,12.5).
            Doc.Regenerate()

            Dim ColStartZ As Double = CalcFigure.GetFamilyInstanceZCoordinate2(newColumn, 0)
            Dim ColEndZ As Double = CalcFigure.GetFamilyInstanceZCoordinate2(newColumn, 1)

            Dim mp1Proj As XYZ = New XYZ(sPoint.X, sPoint.Y, ColStartZ)
            Dim mp2Proj As XYZ = New XYZ(ePoint.X, ePoint.Y, ColEndZ)

            Dim NewMember As AnalyticalMember = Autodesk.Revit.DB.Structure.AnalyticalMember.Create(Doc,
                                               Autodesk.Revit.DB.Line.CreateBound(mp1Proj, mp2Proj))

            If NewMember IsNot Nothing Then
                Dim Paramref_level As Parameter = NewMember.Parameter(BuiltInParameter.ANALYTICAL_MODEL_LOCK_PARAM)
                If Paramref_level IsNot Nothing Then
                    result = Paramref_level.[Set](3)
                End If
            End If
            Dim mgr As AnalyticalToPhysicalAssociationManager
            mgr = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(Doc)
            ' Registering the association links the new analytical member to the physical brace,
            ' so Revit treats them as a pair.
            mgr.AddAssociation(NewMember.Id, newColumn.Id)
        End If

        Return newColumn
    End Function


    ''' <summary>
    ''' Places a non-structural instance of the given symbol at the start coordinates on topLevel.
    ''' Only Sx, Sy and Sz set the insertion point.
    ''' </summary>
    Public Shared Function PlacePlateNut(ByVal Sx As Double,
                            ByVal Sy As Double,
                            ByVal Sz As Double,
                            ByVal Ex As Double,
                            ByVal Ey As Double,
                            ByVal Ez As Double,
                            ByVal topLevel As Autodesk.Revit.DB.Level,
                            ByVal beamType As Autodesk.Revit.DB.FamilySymbol) As Autodesk.Revit.DB.FamilyInstance

        '座標
        Dim point As New XYZ(Sx, Sy, Sz)

        '梁を設置可能にする
        If (Not beamType.IsActive) Then
            beamType.Activate()
        End If

        Dim newBeam As Autodesk.Revit.DB.FamilyInstance = RevitData.RevitCommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(point, beamType, topLevel, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)

        Return newBeam

    End Function

End Class
