' Creates or reuses a Revit wall type for one SIRCAD polygon and finds the polygon records that
' belong to a given member. GetOrCreateWallType builds a type name from the section name and
' symbol, then looks that type up or duplicates a basic wall type. It gives the type one
' structural layer, using the WWS.ATU thickness and a concrete material chosen by Fc strength. It
' then registers the type in RevitData.ParamSetIds so that parameters are applied only once. It
' reads shared SIRCADdata and RevitData state and writes to Convertlog, and its type duplication
' and Regenerate call need an open Revit transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' Returns Nothing when no type can be obtained, when the thickness is below 1, or in
    ''' difference mode when ShouldProcessChecks is False.
    ''' </summary>
    Private Function GetOrCreateWallType(ByVal uiApp As UIApplication, ByVal PolyNum As Integer, ByVal BuzaiKBN As Integer, ByVal WallName As String) As WallType
        Dim mWall As WallType = Nothing

        Dim doc As Document = uiApp.ActiveUIDocument.Document

        ' strBuzaiName is replaced further down by the section name plus symbol, while strFGOName
        ' keeps the space-stripped symbol for parameter writing.
        Dim strBuzaiName As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(PolyNum).FgoName)
        Dim strFGOName As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(PolyNum).FgoName)

        '断面名の設定
        Dim strDanmenName As String
        ' The section name is the text after the first space of the Tnam.Z entry, so "X 200" gives
        ' "200". An entry with no space is taken whole, because IndexOf returns -1. If the text
        ' after the space is empty, the fallback name is used, so BuzaiKBN 3 gives "壁厚3".
        If SIRCADdata.Tnam.Z(BuzaiKBN).Substring(SIRCADdata.Tnam.Z(BuzaiKBN).IndexOf(" ") + 1) = "" Then
            strDanmenName = "壁厚" + BuzaiKBN.ToString + ""
        Else
            strDanmenName = SIRCADdata.Tnam.Z(BuzaiKBN).Substring(SIRCADdata.Tnam.Z(BuzaiKBN).IndexOf(" ") + 1)
        End If

        If IsLastFlagSet = True Then
            strDanmenName = strDanmenName.Replace(StripText, "")
        End If

        strBuzaiName = strDanmenName + strFGOName

        ' If the mapped lookup returns an empty string, the name falls back to the bare symbol
        ' with no section prefix.
        If RevitData.ConvFugoFlag = True Then
            strBuzaiName = FindOriginalFugo(RevitData.BuzaiFlag, DiffIndex.Wall.ToString(), strBuzaiName)
            If strBuzaiName = "" Then
                strBuzaiName = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(PolyNum).FgoName)
            End If
        End If

        '　壁タイプの存在チェック
        mWall = RevitUtils.GetWallType(uiApp, strBuzaiName)

        Dim walltypeFlag As Boolean = False

        ' Only the first Basic wall type found in enumeration order is duplicated, so curtain and
        ' stacked kinds are skipped. walltypeFlag marks the type as a fresh copy, so the
        ' difference-mode branch below does not keep its layer values.
        If mWall Is Nothing Then
            Dim wtlist As ElementSet = RevitUtils.GetAllWallTypes(uiApp)
            Dim wallenum As IEnumerator = wtlist.GetEnumerator
            While wallenum.MoveNext
                Dim wt As WallType = TryCast(wallenum.Current, WallType)
                If wt IsNot Nothing Then
                    If wt.Kind = WallKind.Basic Then
                        mWall = TryCast(wt.Duplicate(strBuzaiName), WallType)
                        Convertlog.Log.Add(" 　タイプを複製して作成 " + strBuzaiName)
                        walltypeFlag = True
                        Exit While
                    End If
                End If
            End While
        End If

        If mWall Is Nothing Then
            Convertlog.Log.Add(" 壁タイプを作成できませんでした ")
            Return Nothing
        End If

        ' ATU is in millimetres, as shown by the mm2inch conversion below, and values under 1 are
        ' rejected.
        If SIRCADdata.WWS.ATU < 1.0F Then
            Convertlog.Log.Add(" 　壁タイプ " + strBuzaiName + " の壁の厚さを設定することができませんでした ")
            Return Nothing
        End If

        ' An id of -1 means no material is assigned if none of the searches below succeed.
        Dim matID As New ElementId(-1)

        Dim concS As String = ""

        ' The first concrete record whose PolyRec matches this polygon sets the strength text, so
        ' a ConcFC of 24 gives " Fc24".
        For js As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            If SIRCADdata.MaterialArray_Conc(js).PolyRec = PolyNum Then

                concS = " Fc" + CStr(SIRCADdata.MaterialArray_Conc(js).ConcFC)
                Exit For
            End If
        Next


        If SCNPCheck.QuavoniaFlag = 1 Then
            Dim mcon As Material = Nothing

            ' Turns " Fc24" into " Fc=24". If no material has the suffixed name concB, a material
            ' named exactly concS is duplicated under that name.
            concS = concS.Replace(" Fc", " Fc=")

            Dim concB As String = concS + App.Resources.EncodedStringTable.DecodeText441()

            Dim collector1 As New FilteredElementCollector(doc)
            Dim filter As New ElementCategoryFilter(BuiltInCategory.OST_Materials)
            Dim cString1 As List(Of Material) = collector1.WherePasses(filter).WhereElementIsNotElementType().ToElements.OfType(Of Material).ToList

            mcon = cString1.Find(Function(a) a.Name = concB)
            If mcon Is Nothing Then
                Dim concMat As Material = cString1.Find(Function(a) a.Name = concS)
                If Not concMat Is Nothing Then
                    mcon = concMat.Duplicate(concB)
                End If
            End If

            If Not mcon Is Nothing Then
                matID = mcon.Id
            End If

        Else
            ' First a case-insensitive substring match on the Fc text is tried, then an exact
            ' match on CommandModelName. The index found is also used for m_concretes, so the two
            ' arrays are read as aligned.
            Dim totalI As Integer = -1
            If concS <> "" Then
                For ji As Integer = 0 To UBound(RevitUtils.con_Materials)
                    If InStr(StrConv(RevitUtils.con_Materials(ji).MaterialName, VbStrConv.Uppercase), StrConv(concS, VbStrConv.Uppercase)) > 0 Then
                        totalI = ji
                        Exit For
                    End If
                Next
            End If
            If totalI = -1 Then
                For ji As Integer = 0 To UBound(RevitUtils.con_Materials)
                    If RevitUtils.con_Materials(ji).MaterialName = CommandModelName Then
                        totalI = ji
                        Exit For
                    End If
                Next
            End If

            If totalI >= 0 Then
                Dim concrete As MaterialMap = RevitUtils.m_concretes(totalI)
                matID = concrete.Material.Id
            End If
        End If

        '5"では機能しない場合があるので6m
        If TypeOf mWall Is WallType Then

            Dim mwd As Double = ConvertTool.mm2inch(CDbl(SIRCADdata.WWS.ATU))
            ' When an existing type is reused in difference mode, ConvertFlags(2) False keeps the
            ' existing layer width and ConvertFlags(9) False keeps the existing material.
            If SCNPCheck.QuavoniaFlag = 1 AndAlso DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso walltypeFlag = False Then
                If ConvertFlags(2) = False Then
                    mwd = mWall.GetCompoundStructure.GetLayerWidth(0)
                End If
                If ConvertFlags(9) = False Then
                    matID = mWall.GetCompoundStructure.GetMaterialId(0)
                End If
            End If

            ' One structural layer replaces any existing layers, and the sample height is 6000 mm
            ' converted to feet.
            Dim newCs As CompoundStructure =
            CompoundStructure.CreateSingleLayerCompoundStructure(ConvertTool.mm2inch(1000 * 6), MaterialFunctionAssignment.Structure, mwd, matID)

            newCs.StructuralMaterialIndex = 0
            mWall.SetCompoundStructure(newCs)
            doc.Regenerate()
        Else
            Convertlog.Log.Add(" 壁タイプ " + strBuzaiName + " が正しく作成されていません ")
            Return Nothing
        End If

        'add to [Data set type] list
        If Not mWall Is Nothing Then
            ' ParamSetIds keeps parameters from being applied more than once per type id. In
            ' difference mode, names in the filter list, compared in upper case, are skipped.
            If RevitData.ParamSetIds.Contains(mWall.Id) Then
            Else
                RevitData.ParamSetIds.Add(mWall.Id)
                If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.All OrElse (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso IsInFilterList(DiffIndex.Wall, strBuzaiName.ToUpper, BuzaiKBN) = False) Then
                    ApplyWallParameters(mWall, strFGOName, WallName, PolyNum, BuzaiKBN, walltypeFlag)
                End If
            End If

        End If


        ' The type is already modified at this point, but difference mode can still report Nothing
        ' to the caller.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If ShouldProcessChecks() = False Then
                Return Nothing
            End If
        End If

        Return mWall
    End Function

    ''' <summary>
    ''' Slot 0 of the result is an unused zero, so matches start at index 1 and a result with no
    ''' match has length 1. Records count only when they have a solid, the open-wall line ID, and a
    ''' matching file name and record number.
    ''' </summary>
    Private Function FindPolygonIndices(ByVal BuzaiName As String, ByVal Polyn As Integer) As Integer()
        Dim fc(0) As Integer
        For i As Integer = 1 To SIRCADdata.Polygon3DArrayNewNum
            Dim liID As Integer = SIRCADdata.PolygonArrayNew(i).LineID
            Dim solidN As Integer = SIRCADdata.PolygonArrayNew(i).SolidNum
            Dim haifg As String = SIRCADdata.PolygonArrayNew(i).HaiFile
            Dim hairec As Integer = SIRCADdata.PolygonArrayNew(i).HaiRec

            If solidN > 0 Then
                If liID = 2406 Then  '2406が開口有の線分ID
                    If haifg = BuzaiName And hairec = Polyn Then
                        ReDim Preserve fc(UBound(fc) + 1)
                        fc(UBound(fc)) = i
                    End If
                End If
            End If
        Next
        Return fc
    End Function
End Class
