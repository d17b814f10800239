' Turns one column polygon from SIRCADdata into a Revit structural column. ResolveColumnSymbol
' runs first: it finds or loads the column family, finds or duplicates a type named from the floor
' label and member mark, and fills Compl_param with the section and rebar data read from the
' RCxSTA record. PlaceColumnInstance takes that symbol and Compl_param.OriFamName and places or
' reconciles an instance between two levels. It then rotates the instance, links an analytical
' member to it and writes its cover, size, material, caption and mark parameters.
' DoSIRCAD.ConvertMode decides where family parameters go: on the instance in Normal mode, on the
' type in Difference mode.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports App.Resources
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form
#Region "フィールド宣言"
#End Region

#Region "メソッド宣言"

    ''' <summary>
    ''' Returns the placed or reconciled instance for polygon N, or Nothing when creation or
    ''' rotation fails. In Difference mode a True result from ReconcileInstance returns at once, so
    ''' none of the parameter writes below happen for that element.
    ''' </summary>
    Private Function PlaceColumnInstance(ByVal app As UIApplication, ByVal doc As Document, ByVal col_FamilySymbol As FamilySymbol _
    , ByVal N As Integer, ByVal BuzaiPrintNum1 As Integer, ByVal BuzaiPrintNum2 As Integer, ByVal Kai_No As Integer _
     , ByRef prtnum As Integer, ByVal Haba_Fuku_Flag As Boolean _
     , ByVal Compl_param As CCCRC_TypeParam _
    , ByVal TopBottomF As Boolean) As FamilyInstance

        Dim X1 As Double = 0
        Dim X2 As Double = 0
        Dim Y1 As Double = 0
        Dim Y2 As Double = 0
        Dim Z1 As Double = 0

        Dim Z3 As Double = 0
        Dim Y3 As Double = 0

        ' The bounds are read only after this call. X1/Y1/Z1 are used as the base corner and
        ' X2/Y2/Z3 as the top corner, and Y3 is used as a plan rotation in degrees.
        ComputeSolidBounds(N, X1, X2, Y1, Y2, Z1, Z3, Y3)

        Dim X_len1 As Double = X2 - X1
        Dim Y_len1 As Double = Y2 - Y1

        Dim Z_level2 As Integer = 0             '上部Z_level
        Dim RangeZ1 As Integer = Kai_No

        Dim Z_len1 As Double
        Dim Z_len2 As Double

        ' Base offset is the solid's bottom measured from the base floor's grid height, with
        ' Z1level added and the result converted by mm2inch.
        Z_len1 = ConvertTool.mm2inch(Z1 - SIRCADdata.BasicGrid.Zpos(RangeZ1) + SIRCADdata.Z1level)

        ' The top level is the same floor when Haba_Fuku_Flag is set. Otherwise it is the TKai of
        ' RPH (TopBottomF) or RCH, and a TKai of 0 means the next floor. For example, Kai_No = 3
        ' with TKai = 0 gives Z_level2 = 4.
        If Haba_Fuku_Flag Then
            Z_level2 = Kai_No
        Else
            If TopBottomF Then
                Z_level2 = SIRCADdata.RPH.TKai
            Else
                Z_level2 = SIRCADdata.RCH.TKai
            End If
            If Z_level2 = 0 Then
                Z_level2 = Kai_No + 1
            End If
        End If

        ' Top offset is measured from the chosen top floor's grid height, the same way as the base
        ' offset.
        Z_len2 = ConvertTool.mm2inch(Z3 - SIRCADdata.BasicGrid.Zpos(Z_level2) + SIRCADdata.Z1level)

        ' Levels are looked up by floor name, so Tnam.Z must hold a name for both RangeZ1 and
        ' Z_level2.
        Dim col_level1 As Level = RevitUtils.GetLevel(app, SIRCADdata.Tnam.Z(RangeZ1))
        Dim col_level2 As Level = RevitUtils.GetLevel(app, SIRCADdata.Tnam.Z(Z_level2))

        ' The true solid end points, in model units. They feed ReconcileInstance and the
        ' analytical line, while placement below uses level elevations instead.
        Dim col_loc1 As XYZ = New XYZ(ConvertTool.mm2inch(X1), ConvertTool.mm2inch(Y1), ConvertTool.mm2inch(Z1 + SIRCADdata.Z1level))
        Dim col_loc2 As XYZ = New XYZ(ConvertTool.mm2inch(X2), ConvertTool.mm2inch(Y2), ConvertTool.mm2inch(Z3 + SIRCADdata.Z1level))

        ' Revit will not create instances from an inactive symbol, so it is activated before any
        ' placement.
        If col_FamilySymbol.IsActive = False Then
            col_FamilySymbol.Activate()
        End If

        Dim col_Fi As FamilyInstance = Nothing
        Dim bNewCreate As Boolean = True
        Dim logtexts As New List(Of String)

        ' ReconcileInstance may hand back an existing element in col_Fi, clear bNewCreate, and
        ' collect messages in logtexts that are written only if a new instance gets created.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If ReconcileInstance(doc, DiffIndex.Column _
                           , BuzaiPrintNum1, BuzaiPrintNum2 _
                           , BuzaiPrintNum1, BuzaiPrintNum2 _
                           , Kai_No, N _
                           , col_level1.Elevation, col_level2.Elevation _
                           , col_loc1, col_loc2 _
                           , col_Fi, logtexts _
                           , col_FamilySymbol, bNewCreate) Then
                Return col_Fi
            End If
            ' An existing point-based column keeps its current orientation. Its hand-direction
            ' angle (0 to 360 degrees from +X about +Z) is taken off Y3 so only the remaining turn
            ' is applied. For example, a target of 90 with a current 30 rotates by 60.
            If bNewCreate = False Then
                If TypeOf col_Fi.Location Is LocationPoint Then
                    Dim zrot As Double = XYZ.BasisX.AngleOnPlaneTo( _
                                               col_Fi.HandOrientation, XYZ.BasisZ) * 180 / Math.PI
                    Y3 -= zrot
                Else
                End If
            End If
        End If

        Dim bSwap As Boolean
        ' Placement runs only when nothing was reconciled. Both ends use the level elevations,
        ' with Z_len1/Z_len2 giving the offsets, and bSwap comes from ShouldSkipFamily using the
        ' plan extents.
        If col_Fi Is Nothing Then
            bSwap = ShouldSkipFamily(col_FamilySymbol, X_len1, Y_len1, Compl_param.OriFamName)
            col_Fi = RevitUtilsCommand.PlaceColumn(New XYZ(col_loc1.X, col_loc1.Y, col_level1.Elevation) _
         , col_FamilySymbol, col_level1, col_level2, Z_len1, Z_len2 _
         , bSwap _
         , New XYZ(col_loc2.X, col_loc2.Y, col_level2.Elevation))
            ' Regenerate so the new instance's location and geometry are current before they are
            ' read.
            doc.Regenerate()
            If col_Fi Is Nothing Then
                Convertlog.Log.WriteMessage(EncodedStringTable.Decode19228_54())
                Return Nothing
            End If
            ' When QuavoniaFlag is 1 the log line also carries the new element's Id.
            If SCNPCheck.QuavoniaFlag = 1 Then
                Convertlog.Log.WriteMessage(String.Format(EncodedStringTable.Decode840_78(), col_FamilySymbol.Name, col_Fi.Id))
            Else
                Convertlog.Log.WriteMessage(String.Format(EncodedStringTable.Decode310_52(), col_FamilySymbol.Name))
            End If

            ' Messages collected by ReconcileInstance are flushed only after a successful new
            ' placement.
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                For Each aint As String In logtexts
                    Convertlog.Log.WriteMessage(aint)
                Next
            End If
            If col_Fi IsNot Nothing Then
                doc.Regenerate()
                Dim xp0 As XYZ = col_loc1
                Dim xp1 As XYZ = col_loc2
                Dim xmem As AnalyticalMember
                ' The analytical member runs between the solid's real end points rather than the
                ' level elevations. Line.CreateBound throws if the two points coincide within
                ' Revit's tolerance.
                xmem = AnalyticalMember.Create(doc, Line.CreateBound(xp0, xp1))
                If xmem IsNot Nothing Then
                    ' The built-in parameter cast from this numeric id is set to 1 when the member
                    ' has it. The association then ties the analytical member to the physical
                    ' column.
                    Dim pPhysicallyIdentical As Parameter = xmem.Parameter(CType(-1013453, BuiltInParameter))
                    If Not pPhysicallyIdentical Is Nothing Then
                        pPhysicallyIdentical.Set(1)
                    End If

                    Dim AnalyticalToPhysicalAM As AnalyticalToPhysicalAssociationManager = _
                    AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)

                    AnalyticalToPhysicalAM.AddAssociation(xmem.Id, col_Fi.Id)

                End If
            End If
        End If

        ' Rounds the angle to two decimals, half up, using Int (floor). For example, 12.345 gives
        ' 12.35 and -12.345 gives -12.34, and a residue such as 0.004 becomes 0 so no rotation is
        ' done.
        If Y3 <> 0 Then Y3 = Int(Y3 * 100 + 0.5) / 100
        If Y3 <> 0 Then
            ' Point-based columns are rotated about a vertical axis through their location point.
            ' A failed rotate returns Nothing, but the instance stays in the document.
            If TypeOf col_Fi.Location Is LocationPoint Then
                Dim lpt As LocationPoint = CType(col_Fi.Location, LocationPoint)
                Dim protationPoint As XYZ = lpt.Point
                Dim paxisP As XYZ = New XYZ(protationPoint.X, protationPoint.Y, protationPoint.Z + 1)
                Dim RotAxis As Line = Line.CreateBound(protationPoint, paxisP)
                If col_Fi.Location.Rotate(RotAxis, ConvertTool.Ang2Rad(Y3)) = False Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.Decode30506_32())
                    Return Nothing
                End If
            Else
                ' For other location types the angle goes instead into the built-in parameter cast
                ' from this id, negated and in radians, and only if it exists and is writable.
                Dim para As Parameter = col_Fi.Parameter(CType(-1001586, BuiltInParameter))
                If Not para Is Nothing Then
                    If Not para.IsReadOnly Then
                        para.Set(-ConvertTool.Ang2Rad(Y3))
                    End If
                End If
            End If
        End If

        Dim FupaPara As Parameter = Nothing
        ' Cover types are assigned only when SystemType is above 2 and the cover type field is
        ' set. A False return and an exception log the same line, so one failure does not stop the
        ' other covers.
        FupaPara = col_Fi.Parameter(BuiltInParameter.CLEAR_COVER_TOP)
        If FupaPara IsNot Nothing Then
            If GlobalClass.SystemType > 2 Then
                If ColumnCoverType IsNot Nothing Then
                    Try
                        If FupaPara.Set(ColumnCoverType.Id) = False Then
                            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & ColumnCoverType.Name)
                        End If
                    Catch ex As Exception
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & ColumnCoverType.Name)
                    End Try
                End If
            End If
        End If

        FupaPara = Nothing
        ' The bottom cover takes BeamCoverType, while top and other covers take ColumnCoverType.
        FupaPara = col_Fi.Parameter(BuiltInParameter.CLEAR_COVER_BOTTOM)
        If FupaPara IsNot Nothing Then
            If GlobalClass.SystemType > 2 Then
                If BeamCoverType IsNot Nothing Then
                    Try
                        If FupaPara.Set(BeamCoverType.Id) = False Then
                            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & BeamCoverType.Name)
                        End If
                    Catch ex As Exception
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & BeamCoverType.Name)
                    End Try
                End If
            End If
        End If

        FupaPara = Nothing
        FupaPara = col_Fi.Parameter(BuiltInParameter.CLEAR_COVER_OTHER)
        If FupaPara IsNot Nothing Then
            If GlobalClass.SystemType > 2 Then
                If ColumnCoverType IsNot Nothing Then
                    Try
                        If FupaPara.Set(ColumnCoverType.Id) = False Then
                            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & ColumnCoverType.Name)
                        End If
                    Catch ex As Exception
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeSetFailedPrefix() & FupaPara.Definition.Name & EncodedStringTable.DecodeValueSeparator() & ColumnCoverType.Name)
                    End Try
                End If
            End If
        End If

        ' Plan extents X2-X1 and Y2-Y1 are written as computed by ComputeSolidBounds, with no unit
        ' conversion here.
        RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, EncodedStringTable.Decode108_4(), X_len1, False, Compl_param.OriFamName)
        RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, EncodedStringTable.Decode13570_4(), Y_len1, False, Compl_param.OriFamName)

        ' A reconciled existing column keeps its concrete material unless ConvertFlags(9) is set.
        ' New columns always get it.
        If ConvertFlags(9) = True OrElse bNewCreate = True Then
            RevitUtils.SetParameter_Conc(col_Fi, FindConcreteMaterialIndex(N))
        End If

        ' With TopBottomF all five caption parameters get a fixed 40. Otherwise they take kabU,
        ' kabD, kabR, kabL and kabM of polygon N.
        If TopBottomF Then
            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionPrimary _
                                 , 40, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionSecondary _
                                , 40, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionTertiary _
                                 , 40, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionQuaternary _
                                 , 40, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionQuinary _
                                 , 40, False, Compl_param.OriFamName)

        Else
            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionPrimary _
                                 , SIRCADdata.PolygonArrayNew(N).kabU, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionSecondary _
                                , SIRCADdata.PolygonArrayNew(N).kabD, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionTertiary _
                                 , SIRCADdata.PolygonArrayNew(N).kabR, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionQuaternary _
                                 , SIRCADdata.PolygonArrayNew(N).kabL, False, Compl_param.OriFamName)

            RevitUtils.SetParameter_Number3(col_FamilySymbol, col_Fi, CaptionQuinary _
                                 , SIRCADdata.PolygonArrayNew(N).kabM, False, Compl_param.OriFamName)
        End If


        ' The mark is written only when both print numbers are positive. It is formatted from the
        ' two numbers and the base floor index.
        If BuzaiPrintNum1 > 0 And BuzaiPrintNum2 > 0 Then
            RevitUtils.SetParameter_String3(col_FamilySymbol, col_Fi, EncodedStringTable.Decode30186_14() _
                                 , String.Format(EncodedStringTable.DecodeMarkFormat(), BuzaiPrintNum1, BuzaiPrintNum2, RangeZ1) _
                                 , Compl_param.OriFamName)
        End If

        ' In Normal mode family parameters go onto the instance here, while Difference mode
        ' applies them to the type inside ResolveColumnSymbol.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            ApplyFamilyParameters(col_FamilySymbol, col_Fi, Compl_param, RangeZ1 _
                          , TopBottomF, Haba_Fuku_Flag, True)
        End If
        Return col_Fi

    End Function


    ''' <summary>
    ''' Returns the type for polygon i and fills Compl_param (ByRef) as a side effect. It returns
    ''' Nothing when the family cannot be found or loaded, when duplication fails, or when
    ''' ShouldProcessChecks is False in Difference mode.
    ''' </summary>
    Private Function ResolveColumnSymbol(ByVal doc As Document _
                                            , ByVal jstbScadfile As ScadSTAStructure.RCxSTA _
                                            , ByVal i As Integer _
                                            , ByVal CC_Stan_No As Integer _
                                            , ByVal X_len As Double _
                                            , ByVal Y_len As Double _
                                            , ByVal Z_len As Double _
                                            , ByVal SS As Double _
                                            , ByVal If_Kei2 As Integer _
                                            , ByVal If_Top As Boolean _
                                            , ByRef Compl_param As CCCRC_TypeParam _
                                            , ByVal SS_No As Integer _
                                            , ByVal nextHabaflag As Boolean _
                                            , ByVal TopBottomMode As Boolean) As FamilySymbol
        ' The context holds the RCxSTA record so the ShapeList.Find predicates below can match
        ' against it.
        Dim searchContext As ColumnSearchContext = Nothing
        searchContext = New ColumnSearchContext(searchContext)
        searchContext.BeamData = jstbScadfile

        Dim Row_Namae As String

        ' Member mark taken from the polygon's FgoName through MyboxLib.NoSpc.
        Row_Namae = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(i).FgoName)

        Dim Kai_Suujiha As String

        ' The floor label is the text after the first separator in the floor name. If the
        ' separator is absent, IndexOf gives -1 and the whole name is used. If nothing follows it,
        ' a label is built from the floor number.
        If SIRCADdata.Tnam.Z(CC_Stan_No).Substring( _
           SIRCADdata.Tnam.Z(CC_Stan_No).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            Kai_Suujiha = EncodedStringTable.DecodeText256() & CC_Stan_No.ToString & EncodedStringTable.DecodeFloorSuffix()
        Else
            Kai_Suujiha = SIRCADdata.Tnam.Z(CC_Stan_No).Substring( _
           SIRCADdata.Tnam.Z(CC_Stan_No).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1)
        End If

        ' When IsLastFlagSet is on, every occurrence of StripText is removed from the label.
        If IsLastFlagSet Then
            Kai_Suujiha = Kai_Suujiha.Replace(StripText, "")
        End If

        ' The original mark is looked up and used when found, with the polygon mark kept as the
        ' fallback on an empty result.
        If RevitData.ConvFugoFlag Then
            Row_Namae = FindOriginalFugo(RevitData.BuzaiFlag, CC_Stan_No.ToString, Row_Namae)
            If Row_Namae = "" Then
                Row_Namae = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(i).FgoName)
            End If
        End If

        ' This floor-label-plus-mark string is the type name searched for and, if missing,
        ' created.
        Dim Syubetu_Mei As String = Kai_Suujiha & Row_Namae

        Dim Kiso_Syubetu_Mei As String = EncodedStringTable.Decode730_12()
        Dim New_ColType_Name As String = ""
        Dim kx As Double = 0
        Dim kx2 As Double = 0
        Dim ky As Double = 0
        Dim ky2 As Double = 0
        Dim kz As Double = 0
        Dim kz2 As Double = 0
        Dim kza As Double = 0
        Dim kza2 As Double = 0
        Dim kza3 As Double = 0

        ComputeSolidBounds(i, kx, kx2, ky, ky2, kz, kz2, kza)
        ' For top pieces under SystemType 3, the name and both end points go into the
        ' ColInfoForRebar slot at ColInfoForRebarN. The index is not advanced here, so a repeat
        ' call before it moves overwrites the same slot.
        If If_Top = True Then
            If GlobalClass.SystemType = 3 Then
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Fgo = Syubetu_Mei
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos1.X = ConvertTool.mm2inch(kx)
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos1.Y = ConvertTool.mm2inch(ky)
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos1.Z = ConvertTool.mm2inch(kz + SIRCADdata.Z1level)
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos2.X = ConvertTool.mm2inch(kx2)
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos2.Y = ConvertTool.mm2inch(ky2)
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Pos2.Z = ConvertTool.mm2inch(kz2 + SIRCADdata.Z1level)
            End If
        End If

        ' The family is chosen by shape: the circle suffix when KEIJYO matches the circle code,
        ' and the rectangular suffix for every other value.
        If jstbScadfile.KEIJYO = EncodedStringTable.DecodeCircleShape() Then
            New_ColType_Name = Kiso_Syubetu_Mei & EncodedStringTable.DecodeCircleFamilySuffix()
        Else
            New_ColType_Name = Kiso_Syubetu_Mei & EncodedStringTable.DecodeRectFamilySuffix()
        End If

        ' The unmapped name is kept in OriFamName because PlaceColumnInstance and the parameter
        ' setters need it after MapFamilyName may have replaced it.
        Compl_param.OriFamName = New_ColType_Name

        New_ColType_Name = Commons.MapFamilyName(New_ColType_Name)

        ' MappingReady is reset on every call and set only when a mapped name differs from the
        ' original and its family is missing.
        Commons.MappingReady = False
        Dim fullpath As String = SIRCADdata.FamilyPath & EncodedStringTable.Decode29588_4() & _
                                                   New_ColType_Name & EncodedStringTable.DecodeText159()

        Dim New_ColTypeFamily As Family = RevitUtils.GetFamily(doc, New_ColType_Name)

        ' When the mapped family is absent, the message is logged once (checked against LogItem)
        ' and the original family name is used instead.
        If New_ColTypeFamily Is Nothing Then
            If Compl_param.OriFamName <> New_ColType_Name Then
                Commons.MappingReady = True
                Dim slog As String = EncodedStringTable.DecodeText160() & New_ColType_Name & EncodedStringTable.Decode10282_30() & Compl_param.OriFamName & EncodedStringTable.Decode9950_16()

                If Not Convertlog.Log.LogItem.Contains(slog) Then
                    Convertlog.Log.WriteMessage(slog)
                End If
            End If
            New_ColType_Name = Compl_param.OriFamName

            fullpath = SIRCADdata.FamilyPath & EncodedStringTable.Decode29588_4() & _
                                         New_ColType_Name & EncodedStringTable.DecodeText159()
            New_ColTypeFamily = RevitUtils.GetFamily(doc, New_ColType_Name)
            ' Load the family file from FamilyPath, then look it up again, since a successful
            ' LoadFamily alone does not hand back the Family here.
            If New_ColTypeFamily Is Nothing Then
                If doc.LoadFamily(fullpath) = False Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText160() & New_ColType_Name & EncodedStringTable.DecodeValueSeparator() & fullpath)
                    Return Nothing
                End If

                New_ColTypeFamily = RevitUtils.GetFamily(doc, New_ColType_Name)
                If New_ColTypeFamily Is Nothing Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText161() & New_ColType_Name & EncodedStringTable.DecodeValueSeparator() & fullpath)
                    Return Nothing
                End If

                Convertlog.Log.WriteMessage(EncodedStringTable.Decode29560_28() & New_ColType_Name & EncodedStringTable.DecodeValueSeparator() & fullpath)
            End If
        End If

        Dim New_ColTypeSymbol_Create As Boolean = False

        Dim viValids As ISet(Of ElementId) = _
            New_ColTypeFamily.GetFamilySymbolIds

        Dim ifSymb As FamilySymbol = Nothing
        Dim New_ColType_FamilySymbol As FamilySymbol = Nothing

        Dim New_ColType_existed As Boolean = False
        ' Type names are matched ordinal and ignore-case first, so an existing type in any letter
        ' case is reused.
        For Each elemId As ElementId In viValids
            ifSymb = TryCast(doc.GetElement(elemId), FamilySymbol)
            If ifSymb.Name.Equals(Syubetu_Mei, StringComparison.OrdinalIgnoreCase) Then
                New_ColType_existed = True
                New_ColType_FamilySymbol = ifSymb
                Exit For
            End If
        Next

        If New_ColType_existed = False Then
            For Each elemId As ElementId In viValids
                ifSymb = TryCast(doc.GetElement(elemId), FamilySymbol)
                If ifSymb.Name.Equals(Syubetu_Mei) Then
                    New_ColType_existed = True
                    New_ColType_FamilySymbol = ifSymb
                    Exit For
                End If
            Next
            If New_ColType_existed = False Then
                ' With no match the new type is duplicated from ifSymb, which is the last symbol
                ' the loop visited, and New_ColTypeSymbol_Create tells later steps that the type
                ' is new.
                New_ColType_FamilySymbol = CType( _
                                                ifSymb.Duplicate(Syubetu_Mei), _
                                                FamilySymbol)
                New_ColTypeSymbol_Create = True

                If New_ColType_FamilySymbol Is Nothing Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText160() & New_ColTypeFamily.Name & EncodedStringTable.DecodeValueSeparator() & Syubetu_Mei)
                    Return Nothing
                Else
                    Convertlog.Log.WriteMessage(EncodedStringTable.Decode29334_42() & New_ColTypeFamily.Name & EncodedStringTable.DecodeValueSeparator() & Syubetu_Mei)
                End If
            End If

        End If

        If New_ColType_FamilySymbol Is Nothing Then Return Nothing
        ' Each type id is added to ParamSetIds once, whatever the number of columns that use it.
        If RevitData.ParamSetIds.Contains(New_ColType_FamilySymbol.Id) Then
        Else
            RevitData.ParamSetIds.Add(New_ColType_FamilySymbol.Id)
        End If

        Dim pa As Parameter = Nothing

        ' For circles the diameter comes from Y_len alone and X_len is ignored. For example, Y_len
        ' 600 gives R 300 and B = D = 600.
        If jstbScadfile.KEIJYO = EncodedStringTable.DecodeCircleShape() Then
            Compl_param.Fgo = Row_Namae
            Compl_param.R = Y_len / 2
            Compl_param.B = Y_len
            Compl_param.D = Y_len
        Else
            Compl_param.Fgo = Row_Namae
            Compl_param.B = X_len
            Compl_param.D = Y_len
        End If

        ' Circles put SS into all three bracket values, while rectangles put Z_len into B_Kakko
        ' and SS into D_Kakko.
        If jstbScadfile.KEIJYO = EncodedStringTable.DecodeCircleShape() Then
            Compl_param.R_Kakko = SS
            Compl_param.B_Kakko = SS
            Compl_param.D_Kakko = SS
        Else
            Compl_param.B_Kakko = Z_len
            Compl_param.D_Kakko = SS
        End If

        ' Bar diameters are parsed from the record's text fields by ExtractNumber before any
        ' material lookup.
        Dim TFUTO_Kei As Double = ExtractNumber(jstbScadfile.TFUTO)
        Dim THOSO_Kei As Double = ExtractNumber(jstbScadfile.THOSO)
        Dim THKEI_Kei As Double = ExtractNumber(jstbScadfile.THKEI)
        Dim TSFUTO_Kei As Double = ExtractNumber(jstbScadfile.TSFUTO)
        Dim TSHOSO_Kei As Double = ExtractNumber(jstbScadfile.TSHOSO)
        Dim BFUTO_Kei As Double = ExtractNumber(jstbScadfile.BFUTO)
        Dim BHOSO_Kei As Double = ExtractNumber(jstbScadfile.BHOSO)
        Dim BHKEI_Kei As Double = ExtractNumber(jstbScadfile.BHKEI)
        Dim BSFUTO_Kei As Double = ExtractNumber(jstbScadfile.BSFUTO)
        Dim BSHOSO_Kei As Double = ExtractNumber(jstbScadfile.BSHOSO)

        Dim slb As String = SIRCADdata.Tnam.Z(CC_Stan_No)
        Dim glg As String = ""
        Dim gmg As String = ""
        Dim gng As String = ""
        Dim goo As String = ""
        Dim ng As String = MapCodeToLabel(SIRCADdata.PolygonArrayNew(i).Shukin)

        ' Materials are looked up in FloorList in TopBottomMode and in WallList otherwise.
        Dim rsrtslb As List(Of MateTable) = If(TopBottomMode, SIRCADdata.FloorList, SIRCADdata.WallList)

        ' With nextHabaflag the table search starts at floor 0 rather than this column's floor.
        Dim rStartCC_Stan_No As Integer = If(nextHabaflag, 0, CC_Stan_No)

        ' The third argument picks the bar class in the table: 0 for main and core bars, 1 for
        ' hoops, 2 for the width bars below.
        Dim sTTFUTO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, TFUTO_Kei)
        Dim sTTHOSO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, THOSO_Kei)
        Dim sBTFUTO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, BFUTO_Kei)
        Dim sBTHOSO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, BHOSO_Kei)

        ' The Shukin-derived label is a fallback only for diameters above 1. For example, 25 with
        ' no table match gets ng, while 0 stays empty.
        If sTTFUTO_Syubetu = "" AndAlso TFUTO_Kei > 1 Then sTTFUTO_Syubetu = ng
        If sTTHOSO_Syubetu = "" AndAlso THOSO_Kei > 1 Then sTTHOSO_Syubetu = ng
        If sBTFUTO_Syubetu = "" AndAlso BFUTO_Kei > 1 Then sBTFUTO_Syubetu = ng
        If sBTHOSO_Syubetu = "" AndAlso BHOSO_Kei > 1 Then sBTHOSO_Syubetu = ng

        Dim sTSFUTO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, TSFUTO_Kei)
        Dim sTSHOSO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, TSHOSO_Kei)
        Dim sBSFUTO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, BSFUTO_Kei)
        Dim sBSHOSO_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 0, 0, BSHOSO_Kei)

        If sTSFUTO_Syubetu = "" AndAlso TSFUTO_Kei > 1 Then sTSFUTO_Syubetu = ng
        If sTSHOSO_Syubetu = "" AndAlso TSHOSO_Kei > 1 Then sTSHOSO_Syubetu = ng
        If sBSFUTO_Syubetu = "" AndAlso BSFUTO_Kei > 1 Then sBSFUTO_Syubetu = ng
        If sBSHOSO_Syubetu = "" AndAlso BSHOSO_Kei > 1 Then sBSHOSO_Syubetu = ng

        '下部帯筋
        If Regex.IsMatch(jstbScadfile.BHKEI, EncodedStringTable.Decode29120_8()) Then
            ' Bottom hoop text matching the pattern takes its material from the table, falling
            ' back to the ObiAbara label, and gets the fixed hoop mark.
            gmg = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 1, 0, BHKEI_Kei)
            If gmg = "" Then gmg = MapCodeToLabel(SIRCADdata.PolygonArrayNew(i).ObiAbara)
            goo = EncodedStringTable.DecodeHoopMark()
        Else
            ' Other bottom hoop text is matched against ShapeList through the context. If nothing
            ' matches, both material and mark stay empty.
            Dim btmMark As RebarMarkInfo = SIRCADdata.ShapeList.Find(AddressOf searchContext.MatchesBottomKey)
            If btmMark IsNot Nothing Then
                gmg = btmMark.Material
                goo = btmMark.Mark
            End If
        End If

        '上部帯筋
        If Regex.IsMatch(jstbScadfile.THKEI, EncodedStringTable.Decode29120_8()) Then
            ' Top hoops follow the same two paths as the bottom hoops, driven by THKEI.
            glg = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 1, 0, THKEI_Kei)
            If glg = "" Then glg = MapCodeToLabel(SIRCADdata.PolygonArrayNew(i).ObiAbara)
            gng = EncodedStringTable.DecodeHoopMark()
        Else
            Dim topMark As RebarMarkInfo = SIRCADdata.ShapeList.Find(AddressOf searchContext.MatchesTopKey)
            If topMark IsNot Nothing Then
                glg = topMark.Material
                gng = topMark.Mark
            End If
        End If

        '幅止め筋
        Dim sTHABA_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 2, 0, ExtractNumber(jstbScadfile.HABATKEI))
        ' Width bars use class 2 and the same ng fallback for diameters above 1.
        Dim sBHABA_Syubetu As String = FindMatchingMaterial(rsrtslb, rStartCC_Stan_No, 2, 0, ExtractNumber(jstbScadfile.HABABKEI))
        If sTHABA_Syubetu = "" AndAlso ExtractNumber(jstbScadfile.HABATKEI) > 1 Then sTHABA_Syubetu = ng
        If sBHABA_Syubetu = "" AndAlso ExtractNumber(jstbScadfile.HABABKEI) > 1 Then sBHABA_Syubetu = ng

        ' Hoop leg counts in X and Y are copied unchanged for the top and bottom sections.
        Dim KakkoTTTINX As Integer = jstbScadfile.THTYPX
        Dim KakkoTTTINY As Integer = jstbScadfile.THTYPY
        Dim KakkoBTTINX As Integer = jstbScadfile.BHTYPX
        Dim KakkoBTTINY As Integer = jstbScadfile.BHTYPY

        ' Both floor fields get the full floor name from Tnam.Z, not the stripped label used in
        ' the type name.
        Compl_param.Kai1 = slb
        Compl_param.Kai2 = slb

        Compl_param.Top_Main_HutoKei = TFUTO_Kei
        Compl_param.Top_Main_HosoKei = THOSO_Kei
        Compl_param.Top_Main_HutoKei_Syubetu = sTTFUTO_Syubetu
        Compl_param.Top_Main_HosoKei_Syubetu = sTTHOSO_Syubetu
        ' TOP(1) to TOP(8) are read in thick/thin pairs for X1, X2, Y1 and Y2. BTM has the same
        ' layout below.
        Compl_param.Top_Main_X1_Huto_Num = jstbScadfile.TOP(1)
        Compl_param.Top_Main_X1_Hoso_Num = jstbScadfile.TOP(2)
        Compl_param.Top_Main_X2_Huto_Num = jstbScadfile.TOP(3)
        Compl_param.Top_Main_X2_Hoso_Num = jstbScadfile.TOP(4)
        Compl_param.Top_Main_Y1_HutoKei_Num = jstbScadfile.TOP(5)
        Compl_param.Top_Main_Y1_HosoKei_Num = jstbScadfile.TOP(6)
        Compl_param.Top_Main_Y2_HutoKei_Num = jstbScadfile.TOP(7)
        Compl_param.Top_Main_Y2_HosoKei_Num = jstbScadfile.TOP(8)

        Compl_param.Top_Hoop_Kei = THKEI_Kei
        Compl_param.Top_Hoop_X_Num = KakkoTTTINX
        Compl_param.Top_Hoop_Y_Num = KakkoTTTINY

        Compl_param.Top_Hoop_Pitch = jstbScadfile.THPIT
        Compl_param.Top_Hoop_Syubetu = glg
        Compl_param.Top_Hoop_Kigo = gng

        Compl_param.Top_Shin_HutoKei = TSFUTO_Kei
        Compl_param.Top_Shin_HosoKei = TSHOSO_Kei

        Compl_param.Top_Shin_X_HutoKei_Num = jstbScadfile.TSIN(1)
        Compl_param.Top_Shin_X_HosoKei_Num = jstbScadfile.TSIN(2)
        Compl_param.Top_Shin_Y_HutoKei_Num = jstbScadfile.TSIN(3)
        Compl_param.Top_Shin_Y_HosoKei_Num = jstbScadfile.TSIN(4)

        '//2013/06/12　芯鉄筋X方向・Y方向のピッチ補正機能　開始
        Compl_param.Top_Shin_X_Kaburi = If(TSFUTO_Kei > 1 OrElse TSHOSO_Kei > 1, jstbScadfile.TDsx, 0)
        ' Like the X value above, the offset is kept only when a top core bar diameter is above 1
        ' and is 0 otherwise.
        Compl_param.Top_Shin_Y_Kaburi = If(TSFUTO_Kei > 1 OrElse TSHOSO_Kei > 1, jstbScadfile.TDsy, 0)
        '//2013/06/12　芯鉄筋X方向・Y方向のピッチ補正機能　終了

        Compl_param.Top_Shin_HutoKei_Syubetu = sTSFUTO_Syubetu
        ' The core bar materials found earlier, already with the ng fallback applied.
        Compl_param.Top_Shin_HosoKei_Syubetu = sTSHOSO_Syubetu

        ' The width bar diameter and pitch are copied straight from the record, without
        ' ExtractNumber.
        Compl_param.Top_Haba_Kei = jstbScadfile.HABATKEI
        Compl_param.Top_Haba_Pitch = jstbScadfile.HABATPIT
        Compl_param.Top_Haba_Syubetu = sTHABA_Syubetu

        ' The bottom section mirrors the top block field for field, using BFUTO/BHOSO, BTM, BHTYP,
        ' BHPIT and BSIN.
        Compl_param.Btm_Main_HutoKei = BFUTO_Kei
        Compl_param.Btm_Main_HosoKei = BHOSO_Kei
        Compl_param.Btm_Main_HutoKei_Syubetu = sBTFUTO_Syubetu
        Compl_param.Btm_Main_HosoKei_Syubetu = sBTHOSO_Syubetu

        Compl_param.Btm_Main_X1_HutoKei_Num = jstbScadfile.BTM(1)
        Compl_param.Btm_Main_X1_HosoKei_Num = jstbScadfile.BTM(2)
        Compl_param.Btm_Main_X2_HutoKei_Num = jstbScadfile.BTM(3)
        Compl_param.Btm_Main_X2_HosoKei_Num = jstbScadfile.BTM(4)

        Compl_param.Btm_Main_Y1_HutoKei_Num = jstbScadfile.BTM(5)
        Compl_param.Btm_Main_Y1_HosoKei_Num = jstbScadfile.BTM(6)
        Compl_param.Btm_Main_Y2_HutoKei_Num = jstbScadfile.BTM(7)
        Compl_param.Btm_Main_Y2_HosoKei_Num = jstbScadfile.BTM(8)

        Compl_param.Btm_Hoop_Kei = BHKEI_Kei '下部帯筋の太さ

        Compl_param.Btm_Hoop_X_Num = KakkoBTTINX
        Compl_param.Btm_Hoop_Y_Num = KakkoBTTINY
        Compl_param.Btm_Hoop_Pitch = jstbScadfile.BHPIT

        Compl_param.Btm_Hoop_Syubetu = gmg
        Compl_param.Btm_Hoop_Kigo = goo

        Compl_param.Btm_Shin_HutoKei = BSFUTO_Kei
        Compl_param.Btm_Shin_HosoKei = BSHOSO_Kei

        Compl_param.Btm_Shin_X_HutoKei_Num = jstbScadfile.BSIN(1)
        Compl_param.Btm_Shin_X_HosoKei_Num = jstbScadfile.BSIN(2)
        Compl_param.Btm_Shin_Y_HutoKei_Num = jstbScadfile.BSIN(3)
        Compl_param.Btm_Shin_Y_HosoKei_Num = jstbScadfile.BSIN(4)

        '//2013/06/12　芯鉄筋X方向・Y方向のピッチ補正機能　開始
        Compl_param.Btm_Shin_X_Kaburi = If(BSFUTO_Kei > 1 OrElse BSHOSO_Kei > 1, jstbScadfile.BDsx, 0)
        ' As on top, the bottom core offsets are zeroed unless a bottom core diameter is above 1.
        Compl_param.Btm_Shin_Y_Kaburi = If(BSFUTO_Kei > 1 OrElse BSHOSO_Kei > 1, jstbScadfile.BDsy, 0)
        '//2013/06/12　芯鉄筋X方向・Y方向のピッチ補正機能　終了

        Compl_param.Btm_Shin_HutoKei_Syubetu = sBSFUTO_Syubetu
        Compl_param.Btm_Shin_HosoKei_Syubetu = sBSHOSO_Syubetu

        Compl_param.Btm_Haba_Kei = jstbScadfile.HABABKEI ' 下部の幅止め筋の径
        Compl_param.Btm_Haba_Pitch = jstbScadfile.HABABPIT '下部の幅止め筋のピッチ
        Compl_param.Btm_Haba_Syubetu = sBHABA_Syubetu ' 下部の幅止め筋の種類

        ' In Difference mode type parameters are written here unless the upper-cased type name is
        ' in the column filter list for this floor.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If Not IsInFilterList(DiffIndex.Column, Syubetu_Mei.ToUpper, CC_Stan_No) Then
                ApplyFamilyParameters(New_ColType_FamilySymbol, Nothing, Compl_param, CC_Stan_No, TopBottomMode, nextHabaflag, New_ColTypeSymbol_Create)
            End If
            ' A False from ShouldProcessChecks makes the method return Nothing even though the
            ' type may already have been created.
            If Not ShouldProcessChecks() Then
                Return Nothing
            End If
        End If

        ' In Normal mode the symbol comes back without type parameters, and PlaceColumnInstance
        ' writes them onto the instance.
        Return New_ColType_FamilySymbol
    End Function

#End Region

End Class
