' Turns one column polygon from the SIRCAD model into a Revit family instance and writes its
' section and rebar data onto the family. ConvertPolygon drives the work. It decodes the polygon's
' record into grid indices and loads the matching node, joint and section records into shared
' SIRCADdata fields. It then works out bottom and top positions for each tier, records single-tier
' columns in HashiraItemsA, and hands off to ResolveFamilySymbol and ApplyTypeParameters.
' ApplyFamilyParameters writes parameter groups gated by ConvertFlags and an update-all switch,
' while ComputeSolidBounds, ShouldSkipFamily and FindAbahIndex are standalone helpers for
' geometry, family filtering and section-table lookup.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Autodesk.Revit
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

	'１本の柱の座標を取得する
	Private Sub ComputeSolidBounds(ByVal polyIndex As Integer, ByRef startX As Double, ByRef endX As Double, ByRef startY As Double, ByRef endY As Double, ByRef startZ As Double, ByRef endZ As Double, ByRef angle As Double)
		' A PointNum of -1 means the solid holds just two points, taken directly as bottom and top
		' with no rotation. Otherwise the solid is read as eight corner points, with points 1-4
		' forming the bottom face and points 5-8 the top face.
		If SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).PointNum = -1 Then
			startX = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).X
			startY = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).Y
			startZ = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).z
			endX = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).X
			endY = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).Y
			endZ = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).z
			angle = 0
		Else
			Dim k As Integer = 0

			' The bottom end is the average of the four bottom corners. For example, corners
			' (0,0), (600,0), (600,600) and (0,600) give a centre of (300,300).
			startX = 0 : startY = 0 : startZ = 0 : k = 1
			Do
				startX = startX + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).X
				startY = startY + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).Y
				startZ = startZ + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).z
				k = k + 1
			Loop Until k = 5
        	' The divisor is fixed at 4 because the loop above always adds exactly points 1 to 4.
        	startX = startX / 4
        	startY = startY / 4
        	startZ = startZ / 4

			' The top end is averaged the same way over points 5 to 8, so the solid must hold at
			' least eight points in this branch.
			endX = 0 : endY = 0 : endZ = 0 : k = 5
			Do
				endX = endX + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).X
				endY = endY + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).Y
				endZ = endZ + SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(k).z
				k = k + 1
			Loop Until k = 9
        	endX = endX / 4
        	endY = endY / 4
        	endZ = endZ / 4

			' The rotation is the plan direction of the edge from corner 1 to corner 2, and Z is
			' ignored. For example, corners (0,0) and (600,0) describe an edge running along +X.
			angle = CalcFigure.PointPointDegree360(SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).X, SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).Y, SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).X, SIRCADdata.PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).Y)
       	End If

     	'原点調整(mm)
     	startX = startX + ConvertTool.inch2mm(RevitData.RevitOriginX)
     	' The Revit origin is converted with inch2mm and added after averaging, so both branches
     	' receive the same shift. The six outputs are therefore millimetre coordinates relative to
     	' one common origin.
     	startY = startY + ConvertTool.inch2mm(RevitData.RevitOriginY)
     	startZ = startZ + ConvertTool.inch2mm(RevitData.RevitOriginZ)
     	endX = endX + ConvertTool.inch2mm(RevitData.RevitOriginX)
     	endY = endY + ConvertTool.inch2mm(RevitData.RevitOriginY)
     	endZ = endZ + ConvertTool.inch2mm(RevitData.RevitOriginZ)
	End Sub

	''' <summary>
	''' RC柱タイプのパラメータをファミリに設定する
	''' </summary>
	Private Sub ApplyFamilyParameters(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal typeParam As CCCRC_TypeParam, ByVal floorLevel As Integer, ByVal noHoopUpdate1 As Boolean, ByVal noHoopUpdate2 As Boolean, ByVal updateAll As Boolean)

		' The ParamSet carries the section parameters and floor level. Its MatchesFloorAndFugo is
		' later used as the BeamList.Find predicate, so both fields must be filled before that
		' search runs.
		Dim settings As ParamSet = Nothing
		settings = New ParamSet(settings)
        settings.SectionParams = typeParam
        settings.FloorLevel = floorLevel
        ' Section dimensions and their bracketed variants are written only when ConvertFlags(2) is
        ' set or a full update is requested. Every write passes OriFamName along with the symbol
        ' and instance.
        If ConvertFlags(2) OrElse updateAll Then
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt96Len2(), settings.SectionParams.R, False, settings.SectionParams.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt94Len2(), settings.SectionParams.B, False, settings.SectionParams.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeKeyD(), settings.SectionParams.D, False, settings.SectionParams.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode9922_6(), settings.SectionParams.R_Kakko, False, settings.SectionParams.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode28982_6(), settings.SectionParams.B_Kakko, False, settings.SectionParams.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode28050_6(), settings.SectionParams.D_Kakko, False, settings.SectionParams.OriFamName)
        End If

        ' The Fgo mark is written only on a full update. In contrast, Kai1 and Kai2 below are
        ' written on every call, whatever the flags are.
        If updateAll = True Then
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.DecodeAt996Len4(), settings.SectionParams.Fgo, settings.SectionParams.OriFamName)
		End If
		RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8490_4(), settings.SectionParams.Kai1, settings.SectionParams.OriFamName)
		RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8428_4(), settings.SectionParams.Kai2, settings.SectionParams.OriFamName)

		'配筋系のパラメータ
		If ConvertFlags(3) OrElse updateAll Then
			' Everything from here to the end of the method, including the hoop overrides and host
			' entries, runs only when ConvertFlags(3) is set or on a full update. Bar diameters go
			' through SetDimensionParameter, which takes a decoded key or the hoop mark as its
			' last argument.
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode3348_12(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Main_HutoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode11344_12(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Main_HosoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode28600_24(), settings.SectionParams.Top_Main_X1_Huto_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode28420_24(), settings.SectionParams.Top_Main_X1_Hoso_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode22102_24(), settings.SectionParams.Top_Main_X2_Huto_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode28080_24(), settings.SectionParams.Top_Main_X2_Hoso_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode27930_24(), settings.SectionParams.Top_Main_Y1_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode23220_24(), settings.SectionParams.Top_Main_Y1_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode27484_24(), settings.SectionParams.Top_Main_Y2_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode13270_24(), settings.SectionParams.Top_Main_Y2_HosoKei_Num, False, settings.SectionParams.OriFamName)
			' The top hoop diameter is paired with Top_Hoop_Kigo rather than the decoded key used
			' for main and intermediate bars.
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode27268_12(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Hoop_Kei, settings.SectionParams.Top_Hoop_Kigo)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode13090_16(), settings.SectionParams.Top_Hoop_X_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode26960_16(), settings.SectionParams.Top_Hoop_Y_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4666_16(), settings.SectionParams.Top_Hoop_Pitch, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode26654_14(), settings.SectionParams.Top_Hoop_Kigo, settings.SectionParams.OriFamName)
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode26586_14(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Shin_HutoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode21020_14(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Shin_HosoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode26408_20(), settings.SectionParams.Top_Shin_X_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode9110_20(), settings.SectionParams.Top_Shin_X_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode12846_20(), settings.SectionParams.Top_Shin_Y_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5752_20(), settings.SectionParams.Top_Shin_Y_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode25824_24(), settings.SectionParams.Top_Shin_X_Kaburi, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode29592_24(), settings.SectionParams.Top_Shin_Y_Kaburi, False, settings.SectionParams.OriFamName)
			' The width-bar diameter is passed as text through SetDimensionParameterFromText,
			' unlike the numeric diameters around it.
			RevitUtils.SetDimensionParameterFromText(symbol, instance, EncodedStringTable.Decode25568_14(), settings.SectionParams.OriFamName, settings.SectionParams.Top_Haba_Kei)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode25450_18(), settings.SectionParams.Top_Haba_Pitch, False, settings.SectionParams.OriFamName)
			' The bottom group repeats the top group's parameter order, field for field, using the
			' Btm_ values.
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode20686_12(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Main_HutoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode9542_12(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Main_HosoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode25214_24(), settings.SectionParams.Btm_Main_X1_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode9316_24(), settings.SectionParams.Btm_Main_X1_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode24888_24(), settings.SectionParams.Btm_Main_X2_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode24716_24(), settings.SectionParams.Btm_Main_X2_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode2440_24(), settings.SectionParams.Btm_Main_Y1_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode2464_24(), settings.SectionParams.Btm_Main_Y1_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode24146_24(), settings.SectionParams.Btm_Main_Y2_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode23888_24(), settings.SectionParams.Btm_Main_Y2_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode23724_12(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Hoop_Kei, settings.SectionParams.Btm_Hoop_Kigo)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode23646_16(), settings.SectionParams.Btm_Hoop_X_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode20816_16(), settings.SectionParams.Btm_Hoop_Y_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6546_16(), settings.SectionParams.Btm_Hoop_Pitch, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode23356_14(), settings.SectionParams.Btm_Hoop_Kigo, settings.SectionParams.OriFamName)
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode20422_14(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Shin_HutoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetDimensionParameter(symbol, instance, EncodedStringTable.Decode20314_14(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Shin_HosoKei, EncodedStringTable.DecodeKeyD())
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode17086_20(), settings.SectionParams.Btm_Shin_X_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode22768_20(), settings.SectionParams.Btm_Shin_X_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode22632_20(), settings.SectionParams.Btm_Shin_Y_HutoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode22476_20(), settings.SectionParams.Btm_Shin_Y_HosoKei_Num, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode17876_24(), settings.SectionParams.Btm_Shin_X_Kaburi, False, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode22058_24(), settings.SectionParams.Btm_Shin_Y_Kaburi, False, settings.SectionParams.OriFamName)
			RevitUtils.SetDimensionParameterFromText(symbol, instance, EncodedStringTable.Decode198_14(), settings.SectionParams.OriFamName, settings.SectionParams.Btm_Haba_Kei)
			RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode16826_18(), settings.SectionParams.Btm_Haba_Pitch, False, settings.SectionParams.OriFamName)
			' The material-kind strings for each bar group are written after all the numeric
			' values, first for the top groups and then for the bottom groups.
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode3348_16(), settings.SectionParams.Top_Main_HutoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode19318_16(), settings.SectionParams.Top_Main_HosoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode6272_14(), settings.SectionParams.Top_Hoop_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode28254_18(), settings.SectionParams.Top_Shin_HutoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode21020_18(), settings.SectionParams.Top_Shin_HosoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20872_16(), settings.SectionParams.Top_Haba_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20686_16(), settings.SectionParams.Btm_Main_HutoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20618_16(), settings.SectionParams.Btm_Main_HosoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20500_14(), settings.SectionParams.Btm_Hoop_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20422_18(), settings.SectionParams.Btm_Shin_HutoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20314_18(), settings.SectionParams.Btm_Shin_HosoKei_Syubetu, settings.SectionParams.OriFamName)
			RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode20190_16(), settings.SectionParams.Btm_Haba_Syubetu, settings.SectionParams.OriFamName)

  	  	' The intermediate-bar total is derived only for families whose original name contains the
  	  	' decoded marker. It is also skipped for families whose name starts with the prefix that
  	  	' ShouldSkipFamily treats as its normal case.
  	  	If settings.SectionParams.OriFamName.Contains(EncodedStringTable.Decode20086_4()) AndAlso Not symbol.FamilyName.StartsWith(EncodedStringTable.Decode730_10()) Then
				' Pass 0 handles the top bars and pass 1 the bottom bars. Each pass inserts its
				' own text into two parameter-name templates.
				For idx As Integer = 0 To 1
					Dim text As String = If(idx = 0, EncodedStringTable.Decode0_4(), EncodedStringTable.Decode198_4())
					Dim con7 As String = String.Format(EncodedStringTable.Decode19818_22(), text)
					Dim convh As String = String.Format(EncodedStringTable.Decode19658_22(), text)
					Dim flag As Boolean = Commons.IsParamBlank(settings.SectionParams.OriFamName, con7)
					Dim flag2 As Boolean = Commons.IsParamBlank(settings.SectionParams.OriFamName, convh)
					Dim paramName As String = ""
					' Exactly one of the two names must be blank for a write to happen, and the
					' other name is then the target. If both are blank, or neither is, paramName
					' stays empty and nothing is written.
					If flag AndAlso flag2 Then
					ElseIf flag Then
						paramName = convh
					ElseIf flag2 Then
						paramName = con7
					End If
					If paramName <> "" Then
						Dim shinCount As Integer = 0
						If idx = 0 Then
							' The four counts per side are summed, doubled and reduced by 4. For
							' example, X counts of 3 and 0 and Y counts of 3 and 0 give
							' (3+0+3+0)*2-4 = 8.
							shinCount = (settings.SectionParams.Top_Shin_X_HutoKei_Num + settings.SectionParams.Top_Shin_X_HosoKei_Num + settings.SectionParams.Top_Shin_Y_HutoKei_Num + settings.SectionParams.Top_Shin_Y_HosoKei_Num) * 2 - 4
						Else
							shinCount = (settings.SectionParams.Btm_Shin_X_HutoKei_Num + settings.SectionParams.Btm_Shin_X_HosoKei_Num + settings.SectionParams.Btm_Shin_Y_HutoKei_Num + settings.SectionParams.Btm_Shin_Y_HosoKei_Num) * 2 - 4
						End If
						' Math.Max keeps the value from going negative. All-zero counts would give
						' 0*2-4 = -4, which is written as 0.
						RevitUtils.SetParameter_Number3(symbol, instance, paramName, Math.Max(0, shinCount), False, settings.SectionParams.OriFamName)
					End If
				Next
			End If
			' Hoop data is rewritten only when QuavoniaFlag is 1. The per-end hoop override is
			' also skipped if either noHoopUpdate flag is set.
			If SCNPCheck.QuavoniaFlag = 1 Then
				If Not noHoopUpdate1 AndAlso Not noHoopUpdate2 Then
					' The search returns Nothing when no beam record matches the floor and mark.
					' In that case the loop below falls back to section or converter values.
					Dim rec As PlacementRecord = SIRCADdata.BeamList.Find(AddressOf settings.MatchesFloorAndFugo)
					Dim keyFilter As KeyFilter = Nothing

					' Pass 0 covers the top hoop with an empty suffix, and pass 1 covers the
					' bottom hoop with the decoded suffix. Each pass starts from the section
					' parameters for its end.
					For hoopIdx As Integer = 0 To 1
						Dim suffix As String = If(hoopIdx = 0, "", EncodedStringTable.DecodeBottomSuffix())
						Dim hoopName As String = If(hoopIdx = 0, settings.SectionParams.Top_Hoop_Kigo & settings.SectionParams.Top_Hoop_Kei.ToString(), settings.SectionParams.Btm_Hoop_Kigo & settings.SectionParams.Btm_Hoop_Kei.ToString())
						Dim Hoop_Pitch As Double = If(hoopIdx = 0, settings.SectionParams.Top_Hoop_Pitch, settings.SectionParams.Btm_Hoop_Pitch)
						Dim numX As Double = If(hoopIdx = 0, settings.SectionParams.Top_Hoop_X_Num, settings.SectionParams.Btm_Hoop_X_Num)
						Dim numY As Double = If(hoopIdx = 0, settings.SectionParams.Top_Hoop_Y_Num, settings.SectionParams.Btm_Hoop_Y_Num)
						Dim material As String = If(hoopIdx = 0, settings.SectionParams.Top_Hoop_Syubetu, settings.SectionParams.Btm_Hoop_Syubetu)

						' Joint data overrides the section values only when the record has both a
						' top and a bottom joint. A record with just one joint falls through to
						' the converter branch.
						If rec IsNot Nothing AndAlso rec.TopJoint IsNot Nothing AndAlso rec.BottomJoint IsNot Nothing Then
							keyFilter = New KeyFilter(keyFilter)
							keyFilter.KeyData = If(hoopIdx = 0, rec.TopJoint, rec.BottomJoint)
							' The material is re-resolved only when the joint's hoop name differs
							' from the section's mark plus diameter. A name matching the regex is
							' looked up in WallList by floor and number, and any other name is
							' looked up in ShapeList.
							If hoopName <> keyFilter.KeyData.Kei Then
								If System.Text.RegularExpressions.Regex.IsMatch(keyFilter.KeyData.Kei, EncodedStringTable.Decode29120_8()) Then
									material = FindMatchingMaterial(SIRCADdata.WallList, settings.FloorLevel, 1, 0, ExtractNumber(keyFilter.KeyData.Kei))
								Else
									' When no ShapeList entry matches, the material from the
									' section parameters is kept.
									Dim mark As RebarMarkInfo = SIRCADdata.ShapeList.Find(AddressOf keyFilter.MatchesKey)
									If mark IsNot Nothing Then
										material = mark.Material
									End If
								End If
							End If
							' Name, pitch and counts are always taken from the joint, even when
							' the names already matched.
							hoopName = keyFilter.KeyData.Kei
							Hoop_Pitch = keyFilter.KeyData.PIT
							numX = keyFilter.KeyData.TypX
							numY = keyFilter.KeyData.TypY
						ElseIf SIRCADdata.ActiveConverter IsNot Nothing Then
							If SIRCADdata.ActiveConverter.Hoop_Pitch > 0 Then
								Hoop_Pitch = SIRCADdata.ActiveConverter.Hoop_Pitch
							End If
							If SIRCADdata.ActiveConverter.Hoop_RebKind <> "" Then
								material = MapCodeToLabel(SIRCADdata.ActiveConverter.Hoop_RebKind)
							End If
						End If

						' These writes go through symbol.LookupParameter, so they reach the type
						' only, unlike the *3 helpers that are given both the symbol and the
						' instance.
						RevitUtils.SetParameter_String(symbol.LookupParameter(String.Format(EncodedStringTable.DecodeHoopKeiFormat(), suffix)), hoopName)
						RevitUtils.SetParameter_String(symbol.LookupParameter(String.Format(EncodedStringTable.DecodeHoopMaterialFormat(), suffix)), material)
						RevitUtils.SetParameter_Number(symbol.LookupParameter(String.Format(EncodedStringTable.DecodeHoopXNumFormat(), suffix)), numX, False)
						RevitUtils.SetParameter_Number(symbol.LookupParameter(String.Format(EncodedStringTable.DecodeHoopYNumFormat(), suffix)), numY, False)
						RevitUtils.SetParameter_Number(symbol.LookupParameter(String.Format(EncodedStringTable.DecodeHoopPitchFormat(), suffix)), Hoop_Pitch, False)
					Next
				End If
				' Only the first HostEntries element is consulted, and its three values are
				' written only when its Check is set.
				If HostEntries IsNot Nothing AndAlso HostEntries(0).Check Then
					RevitUtils.SetParameter_String(symbol.LookupParameter(EncodedStringTable.Decode18084_8()), HostEntries(0).Diameter)
					RevitUtils.SetParameter_Number(symbol.LookupParameter(EncodedStringTable.Decode18042_12()), HostEntries(0).Pitch, False)
					RevitUtils.SetParameter_String(symbol.LookupParameter(EncodedStringTable.Decode17942_10()), HostEntries(0).Material)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True only for families outside the normal prefix that need a plan offset above 0.1
	''' in either direction while either of two parameters in the original family reports blank.
	''' </summary>
	Private Function ShouldSkipFamily(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal dx As Double, ByVal dy As Double, ByVal oriFamName As String) As Boolean
		Dim result As Boolean = False

		If (symbol.FamilyName.StartsWith(EncodedStringTable.Decode730_10()) = True) Then
			'通常
		Else
			' Offsets of 0.1 or less in both directions count as none, so the family is kept
			' whatever its parameters are.
			If Math.Abs(dx) > 0.1 OrElse System.Math.Abs(dy) > 0.1 Then
				Dim flag As Boolean = Commons.IsParamBlank(oriFamName, EncodedStringTable.Decode108_4())
				Dim flag2 As Boolean = Commons.IsParamBlank(oriFamName, EncodedStringTable.Decode13570_4())
				If flag OrElse flag2 Then
					result = True
				End If
			End If
		End If

		Return result
	End Function

	''' <summary>
	''' Finds the MABAH entry whose TORIX, DNY and UPY match the packed key. It returns that entry's
	''' index, or 0 when nothing matches.
	''' </summary>
	Private Function FindAbahIndex(ByVal key As Long, ByVal sta As ScadSTAStructure.KABExSTA) As Integer
		' The key packs three two-digit-style fields. For example, key 30512 decodes to torix 3,
		' dny 5 and upy 12.
		Dim torix As Integer = CInt(key \ 10000)
		Dim dny As Integer = CInt((key \ 100) Mod 100)
		Dim upy As Integer = CInt(key Mod 100)
		Dim result As Integer = 0
		Dim idx As Integer = 1
		While True
			' The scan stops at the first entry whose FUGO is blank after NoSpc, so entries after
			' a gap are never examined.
			If MyboxLib.NoSpc(sta.MABAH(idx).FUGO) = "" Then
				Exit While
			End If
			If torix = sta.MABAH(idx).TORIX And dny = sta.MABAH(idx).DNY And upy = sta.MABAH(idx).UPY Then
				' The loop does not exit on a match, so when several entries match, the highest
				' index wins.
				result = idx
			End If
			idx += 1
			' The scan checks at most 20 entries, from index 1 to index 20.
			If idx > 20 Then
				Exit While
			End If
		End While
		Return result
	End Function

	''' <summary>
	''' 柱ポリゴンを部材に変換する
	''' </summary>
	''' <param name="k">ポリゴンIndex番号</param>
	''' <returns></returns>
	Private Function ConvertPolygon(ByRef k As Integer) As Boolean
		' ConvertPolygon converts polygon k one tier at a time. It returns True when the polygon
		' is done or skipped, and False when a symbol or instance could not be created.
		Dim iUIApp As Autodesk.Revit.UI.UIApplication = RevitData.RevitCommandData.Application
		Dim iDoc As Autodesk.Revit.DB.Document = iUIApp.ActiveUIDocument.Document
		Dim iHR As Integer = SIRCADdata.PolygonArrayNew(k).HaiRec
		Dim iSR As Integer = SIRCADdata.PolygonArrayNew(k).StaRec
		Dim FgoName As String = SIRCADdata.PolygonArrayNew(k).FgoName

		Dim ix As Integer = 0
		Dim iy As Integer = 0
		Dim iz As Integer = 0
		' AIndToriz splits the placement record number into the grid X, Y and level indices used
		' by every lookup below.
		ScadTool.AIndToriz(iHR, ix, iy, iz)

		'節点を取得
		SIRCADdata.SCH = SIRCADdata.SChai(ix, iy, iz)
		' The node, joint and section records are stored in shared SIRCADdata fields rather than
		' locals, so any later helper that reads SCH, SCJ or SCS sees this polygon's data.
		SIRCADdata.SCJ = SIRCADdata.SCjoi(ix, iy, iz)
		SIRCADdata.SCS = SIRCADdata.SCsta(iSR)

		Dim IsInHaitiInclude As Boolean = False
		' A column outside the selected conversion area is skipped by returning True, so the
		' caller carries on with the next polygon.
		If ScadTool.CheckConvertArea(ix, iy, iz, SIRCADdata.ConvAllSkeleton, DiffIndex.Column) Then
			IsInHaitiInclude = True
		End If
		If IsInHaitiInclude = False Then
			Return True
		End If

		Dim DanCount As Integer = 1
		Dim PatMode As Integer = 0
		' The joint type and section pattern decide the tiers. With the matching top and bottom
		' patterns there are two tiers, each built separately; otherwise there is one member
		' spanning both. Any other joint type uses one tier in mode 0.
		If SIRCADdata.SCJ.JOIF = EncodedStringTable.DecodeJoinTypeCode() Then
			If SIRCADdata.SCS.Dan(1).TPat = EncodedStringTable.DecodeAt94Len2() And SIRCADdata.SCS.Dan(1).BPAT = EncodedStringTable.DecodeBottomPatternCode() Then
				PatMode = 0
				DanCount = 2
			Else
				PatMode = 1
				DanCount = 1
			End If
		End If

		For dan As Integer = 1 To DanCount
			Dim BtmPosX As Double = 0.0
			Dim TopPosX As Double = 0.0
			Dim BtmPosY As Double = 0.0
			Dim TopPosY As Double = 0.0
			Dim BtmPosZ As Double = 0.0
			Dim TopPosZ As Double = 0.0
			Dim Degree As Double = 0.0

			' In mode 0, each tier takes both ends from its own centroid calculation.
			If PatMode = 0 Then
				CalculateCentroid(k, BtmPosX, TopPosX, BtmPosY, TopPosY, BtmPosZ, TopPosZ, Degree, dan)
			Else
				' In mode 1, the top comes from tier 1 and the bottom from tier 2, so a single
				' member runs across both tiers.
				Dim BtmPosX2 As Double = 0.0
				Dim TopPosX2 As Double = 0.0
				Dim BtmPosY2 As Double = 0.0
				Dim TopPosY2 As Double = 0.0
				Dim BtmPosZ2 As Double = 0.0
				Dim TopPosZ2 As Double = 0.0
				CalculateCentroid(k, BtmPosX2, TopPosX2, BtmPosY2, TopPosY2, BtmPosZ2, TopPosZ2, Degree, 1)
				TopPosX = TopPosX2
				TopPosY = TopPosY2
				TopPosZ = TopPosZ2
				CalculateCentroid(k, BtmPosX2, TopPosX2, BtmPosY2, TopPosY2, BtmPosZ2, TopPosZ2, Degree, 2)
				BtmPosX = BtmPosX2
				BtmPosY = BtmPosY2
				BtmPosZ = BtmPosZ2
			End If

			Dim LengthX As Double = TopPosX - BtmPosX
			Dim LengthY As Double = TopPosY - BtmPosY

			Dim CreatID As Integer = 0
			Dim CreatHaba As Double = 0.0

			' Any plan offset between top and bottom larger than 1e-6 marks the column as inclined
			' with CreatID -1. A vertical column keeps the ID at 0.
			If Math.Abs(LengthX) > 0.000001 Or Math.Abs(LengthY) > 0.000001 Then
				CreatID = -1
			End If

			' Only single-tier columns are recorded in HashiraItemsA. The array grows by one slot
			' per column, starting at index 0 when it is still Nothing.
			If DanCount = 1 Then
				Dim cnt As Integer = 0
				If HashiraItemsA Is Nothing Then
					cnt = 0
				Else
					cnt = UBound(HashiraItemsA, 1) + 1
				End If
				ReDim Preserve HashiraItemsA(cnt)
				With HashiraItemsA(cnt)
					.X = ix
					.Y = iy
					.Z = iz
					' Z2 is the column's top level. It is at least one level above iz even when
					' the node's TKai is lower.
					.Z2 = Math.Max(SIRCADdata.SCH.TKai, iz + 1)
					.CBx = BtmPosX
					.CBy = BtmPosY
					.CBz = BtmPosZ
					.CTx = TopPosX
					.CTy = TopPosY
					.CTz = TopPosZ
				End With
			End If

			RevitData.BuzaiFlag = EncodedStringTable.DecodeColumnFlag()
            ' Columns shorter than 100 in height are not created. A log line with level, mark and
            ' grid position is written for them instead.
            If TopPosZ - BtmPosZ >= 100 Then
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode17842_34()
                GuageLbl2.Refresh()
                Dim TypParam As CCCS_TypeParam = Nothing
                ' DoEvents lets the progress label repaint before the blocking family lookup.
                System.Windows.Forms.Application.DoEvents()
                Dim CreatSymbol As Autodesk.Revit.DB.FamilySymbol = ResolveFamilySymbol(iDoc, k, iz, dan, CreatID, CreatHaba, DanCount, TypParam, False)
                ' A missing symbol or instance aborts the whole polygon with False, leaving the
                ' progress label as it was.
                If CreatSymbol Is Nothing Then
                    Return False
                End If
                GuageLbl2.Visible = False
                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode17466_32()
                GuageLbl2.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim CreatInstance As Autodesk.Revit.DB.FamilyInstance = ApplyTypeParameters(iUIApp, iDoc, CreatSymbol, k, ix, iy, iz, dan, CreatHaba, PatMode, DanCount, dan, TypParam, False)
                If CreatInstance Is Nothing Then
                    Return False
                End If
            Else
                Convertlog.Log.WriteMessage(EncodedStringTable.Decode17202_26() & CStr(iz) & FgoName & EncodedStringTable.DecodeText208() & CStr(ix) & EncodedStringTable.DecodeText209() & CStr(iy) & EncodedStringTable.Decode2768_24())
            End If
            ' The label is cleared and hidden after each tier, whether or not an element was
            ' created.
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            GuageLbl2.Visible = False

		Next
		' Reaching the end means every tier was either created or logged as too short.
		Return True
	End Function

End Class
