' Fills beam family symbols and instances with section and reinforcement values, and places one
' beam polygon as a Revit family instance with its rebar cover types. ApplyRebarCovers reads the
' polygon's source records from SIRCADdata and resolves its grid rectangle and layer. It exits
' early when the polygon is excluded by name or lies outside the convert area. Otherwise it loads
' the station record into SIRCADdata.RGS, sets RevitData.BuzaiFlag, optionally prepares four cover
' types, and hands off to ApplyFamilySymbol and then PlaceBuzaiInstance. SetRebarParameters writes
' a BBBRC_TypeParam onto a symbol and an instance in groups switched by ConvertFlags and
' fullUpdate, and both methods depend on shared state in SIRCADdata, RevitData and form fields.
Option Strict Off
Option Explicit On
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports TALTANOR
Imports Autodesk.Revit.DB.Structure
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the values of typeParam into named parameters of both the symbol and the instance
    ''' through RevitUtils, always passing typeParam.OriFamName along. Kai1 and Kai2 are written on
    ''' every call, Fugo only on a full update, size values when ConvertFlags(2) is set, and rebar
    ''' values when ConvertFlags(3) is set. fullUpdate switches every group on. useSecond only
    ''' matters for the host entry write at the very end.
    ''' </summary>
    Private Sub SetRebarParameters(ByVal famSymbol As FamilySymbol, ByVal famInstance As FamilyInstance, ByVal typeParam As BBBRC_TypeParam,
                                   ByVal useSecond As Boolean, ByVal fullUpdate As Boolean)
        ' Fugo is gated by fullUpdate alone, so a partial update leaves the element's existing
        ' value in place.
        If fullUpdate Then RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.DecodeAt996Len4(), typeParam.Fugo, typeParam.OriFamName)
        ' Kai1 and Kai2 have no gate and are rewritten on every call, whatever the flags are.
        RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode8490_4(), typeParam.Kai1, typeParam.OriFamName)
        RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode8428_4(), typeParam.Kai2, typeParam.OriFamName)
        ' Size values are gated as one group: with ConvertFlags(2) off on a partial update, all
        ' six keep whatever the element held before, so they never get out of step with each
        ' other.
        If ConvertFlags(2) OrElse fullUpdate Then
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.DecodeDefaultMark(), typeParam.D, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.DecodeAt94Len2(), typeParam.B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode8272_4(), typeParam.Leht_D, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode23378_4(), typeParam.Left_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode23352_4(), typeParam.Right_D, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode23258_4(), typeParam.Right_B, False, typeParam.OriFamName)
        End If
        ' Same gating for reinforcement: with ConvertFlags(3) off on a partial update, every rebar
        ' value below is left untouched, and that includes the host entry block at the end.
        If ConvertFlags(3) OrElse fullUpdate Then
            ' The S_, E_ and C_ groups repeat one layout: two main diameters through
            ' SetDimensionParameter with DecodeDefaultMark() as the last argument, six bar counts,
            ' then the Aba diameter, count, pitch and Kigo.
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode13294_14(), typeParam.OriFamName, typeParam.S_Main_Huto_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode13142_14(), typeParam.OriFamName, typeParam.S_Main_Hoso_Kei, EncodedStringTable.DecodeDefaultMark())
            ' Counts go through SetParameter_Number3 with False each time. Top rows 1 to 3 come
            ' first, Huto then Hoso within each row, followed by the bottom rows in the same
            ' order.
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode23080_24(), typeParam.S_Top_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode22744_24(), typeParam.S_Top_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode22596_24(), typeParam.S_Top_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19996_24(), typeParam.S_Top_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode22170_24(), typeParam.S_Top_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode21900_24(), typeParam.S_Top_Hoso_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode21688_24(), typeParam.S_Btm_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode21456_24(), typeParam.S_Btm_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode21274_24(), typeParam.S_Btm_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode21156_24(), typeParam.S_Btm_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode20948_24(), typeParam.S_Btm_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode20772_24(), typeParam.S_Btm_Hoso_Num3, False, typeParam.OriFamName)
            ' The Aba diameter passes S_Aba_Kigo as the last argument instead of
            ' DecodeDefaultMark(). The same Kigo value is also written as a string of its own
            ' three lines down.
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode20584_16(), typeParam.OriFamName, typeParam.S_Aba_Kei, typeParam.S_Aba_Kigo)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode20470_18(), typeParam.S_Aba_Num, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode24350_20(), typeParam.S_Aba_Pitch, False, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode20262_18(), typeParam.S_Aba_Kigo, typeParam.OriFamName)
            ' E_ group, in the same field order as the S_ group but with its own parameter names.
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode12866_14(), typeParam.OriFamName, typeParam.E_Main_Huto_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode12614_14(), typeParam.OriFamName, typeParam.E_Main_Hoso_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19904_24(), typeParam.E_Top_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19680_24(), typeParam.E_Top_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19472_24(), typeParam.E_Top_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19334_24(), typeParam.E_Top_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode19062_24(), typeParam.E_Top_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode18842_24(), typeParam.E_Top_Hoso_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode18520_24(), typeParam.E_Btm_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode9978_24(), typeParam.E_Btm_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode18092_24(), typeParam.E_Btm_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode17918_24(), typeParam.E_Btm_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode17702_24(), typeParam.E_Btm_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode17426_24(), typeParam.E_Btm_Hoso_Num3, False, typeParam.OriFamName)
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode17228_16(), typeParam.OriFamName, typeParam.E_Aba_Kei, typeParam.E_Aba_Kigo)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode17068_18(), typeParam.E_Aba_Num, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode16946_20(), typeParam.E_Aba_Pitch, False, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode16712_18(), typeParam.E_Aba_Kigo, typeParam.OriFamName)
            ' C_ group, again in the same field order as S_ and E_.
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode12338_12(), typeParam.OriFamName, typeParam.C_Main_Huto_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode12210_12(), typeParam.OriFamName, typeParam.C_Main_Hoso_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode16342_22(), typeParam.C_Top_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode16172_22(), typeParam.C_Top_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode15996_22(), typeParam.C_Top_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode15730_22(), typeParam.C_Top_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode27822_22(), typeParam.C_Top_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode15432_22(), typeParam.C_Top_Hoso_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode15308_22(), typeParam.C_Btm_Huto_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode15000_22(), typeParam.C_Btm_Hoso_Num1, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode14880_22(), typeParam.C_Btm_Huto_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode14622_22(), typeParam.C_Btm_Hoso_Num2, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode14492_22(), typeParam.C_Btm_Huto_Num3, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode14300_22(), typeParam.C_Btm_Hoso_Num3, False, typeParam.OriFamName)
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode14176_14(), typeParam.OriFamName, typeParam.C_Aba_Kei, typeParam.C_Aba_Kigo)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode14006_16(), typeParam.C_Aba_Num, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode13860_18(), typeParam.C_Aba_Pitch, False, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode22372_16(), typeParam.C_Aba_Kigo, typeParam.OriFamName)
            ' Hara is a single diameter and count pair, not split into S_, E_ and C_.
            RevitUtils.SetDimensionParameter(famSymbol, famInstance, EncodedStringTable.Decode13538_6(), typeParam.OriFamName, typeParam.Hara_Kei, EncodedStringTable.DecodeDefaultMark())
            RevitUtils.SetParameter_Number3(famSymbol, famInstance, EncodedStringTable.Decode13450_8(), typeParam.Hara_Num, False, typeParam.OriFamName)
            ' The Syubetu strings are written after all the numeric values, in S_, E_, C_ order:
            ' main Huto, main Hoso, then Aba for each group.
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode13294_18(), typeParam.S_Main_Huto_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode13142_18(), typeParam.S_Main_Hoso_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode13046_18(), typeParam.S_Aba_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12866_18(), typeParam.E_Main_Huto_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12614_18(), typeParam.E_Main_Hoso_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12476_18(), typeParam.E_Aba_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12338_16(), typeParam.C_Main_Huto_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12210_16(), typeParam.C_Main_Hoso_Kei_Syubetu, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(famSymbol, famInstance, EncodedStringTable.Decode12010_16(), typeParam.C_Aba_Syubetu, typeParam.OriFamName)
            ' The extra host data is written only when QuavoniaFlag is 1 and HostEntries has been
            ' filled. useSecond selects entry 2, otherwise entry 1 is used. Entry 0 is never read
            ' here.
            If SCNPCheck.QuavoniaFlag = 1 Then
                Dim entryIndex As Integer = If(useSecond, 2, 1)
                If HostEntries IsNot Nothing AndAlso HostEntries(entryIndex).Check Then
                    ' Unlike the writes above, these three go only to the symbol, found with
                    ' LookupParameter and written through RevitUtils.SetParameter_String and
                    ' SetParameter_Number, with no OriFamName.
                    RevitUtils.SetParameter_String(famSymbol.LookupParameter(EncodedStringTable.Decode18084_8()), HostEntries(entryIndex).Diameter)
                    RevitUtils.SetParameter_Number(famSymbol.LookupParameter(EncodedStringTable.Decode18042_12()), HostEntries(entryIndex).Pitch, False)
                    RevitUtils.SetParameter_String(famSymbol.LookupParameter(EncodedStringTable.Decode17942_10()), HostEntries(entryIndex).Material)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places one polygon from SIRCADdata.PolygonArrayNew as a beam instance. It returns True on
    ''' success and also when the polygon is skipped, either for an excluded FgoName or because no
    ''' convert cell is found. It returns False only for an unrecognised station file or when no
    ''' symbol or instance is produced. withRebar decides whether cover types are prepared.
    ''' </summary>
    Private Function ApplyRebarCovers(ByRef polyIndex As Integer, ByVal withRebar As Boolean) As Boolean
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        ' Hai file and record locate the layout entry, and Sta file and record locate the station
        ' entry. The Sin coordinates are the polygon's end points and only feed the direction
        ' choice.
        Dim haiFile As String = SIRCADdata.PolygonArrayNew(polyIndex).HaiFile
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(polyIndex).HaiRec
        Dim staFile As String = SIRCADdata.PolygonArrayNew(polyIndex).StaFile
        Dim staRec As Integer = SIRCADdata.PolygonArrayNew(polyIndex).StaRec
        Dim fgoName As String = SIRCADdata.PolygonArrayNew(polyIndex).FgoName
        Dim sinSx As Double = SIRCADdata.PolygonArrayNew(polyIndex).SinSx
        Dim sinSy As Double = SIRCADdata.PolygonArrayNew(polyIndex).SinSy
        Dim sinEx As Double = SIRCADdata.PolygonArrayNew(polyIndex).SinEx
        Dim sinEy As Double = SIRCADdata.PolygonArrayNew(polyIndex).SinEy
        ' Two FgoName values are excluded: the method reports success at once, without touching
        ' the model.
        If fgoName = EncodedStringTable.Decode11902_8() OrElse fgoName = EncodedStringTable.Decode11838_8() Then
            Return True
        End If

        ' These hold the result of resolving haiFile. found becomes True at the first accepted
        ' grid cell.
        Dim nodeX As Integer = 0
        Dim nodeY As Integer = 0
        Dim layer As Integer = 0
        Dim direction As Integer = 0
        Dim isKoba As Boolean = False
        Dim found As Boolean = False
        ' The current YUKAH supplies the rectangle when haiFile matches neither case below; layer
        ' and direction then stay 0.
        Dim stX As Integer = SIRCADdata.YUKAH.STX
        Dim stY As Integer = SIRCADdata.YUKAH.STY
        Dim enX As Integer = SIRCADdata.YUKAH.ENX
        Dim enY As Integer = SIRCADdata.YUKAH.ENY

        Select Case haiFile
            Case EncodedStringTable.DecodeText308()
                ' AIndNode is given the record number along with nodeX, nodeY and layer, which
                ' then index YUKAhai below.
                ScadTool.AIndNode(haiRec, nodeX, nodeY, layer)
                Dim spanX As Double = Math.Abs(sinEx - sinSx)
                Dim spanY As Double = Math.Abs(sinEy - sinSy)
                ' Spans are absolute end-minus-start lengths, and a tie picks direction 0. For a
                ' start of (0, 0) and an end of (5000, 3000), 5000 >= 3000 gives direction 0.
                ' Direction picks which set of cover distances applies further down.
                If spanX >= spanY Then
                    direction = 0
                Else
                    direction = 1
                End If
                ' The selected entry is copied into the shared SIRCADdata.YUKAH, replacing
                ' whatever that field held before this call.
                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(nodeX, nodeY, layer)
                stX = SIRCADdata.YUKAH.STX
                stY = SIRCADdata.YUKAH.STY
                enX = SIRCADdata.YUKAH.ENX
                enY = SIRCADdata.YUKAH.ENY
                ' The swaps make the rectangle run from low to high on each axis, because a
                ' For...To loop whose start is above its end runs zero times. For ST (8, 2) and EN
                ' (3, 5), X becomes 3 to 8 and Y stays 2 to 5.
                If stX > enX Then
                    stX = SIRCADdata.YUKAH.ENX
                    enX = SIRCADdata.YUKAH.STX
                End If
                If stY > enY Then
                    stY = SIRCADdata.YUKAH.ENY
                    enY = SIRCADdata.YUKAH.STY
                End If
            ' In the Koba file, haiRec is a running number across all layers and is split into a
            ' layer index and a record within that layer.
            Case EncodedStringTable.DecodeKobaFileName()
                Dim kobaIndex As Integer = 0
                Dim kobaRec As Integer = 0
                Dim k As Integer = 0
                Dim startNo As Integer = 0
                Dim endNo As Integer = 0
                ' KOBAnum(k) is the record count of layer k, and startNo and endNo bracket the
                ' running numbers that layer owns. For counts {3, 0, 4}, layer 0 owns 1..3, layer
                ' 1 gets startNo = endNo = 3 (haiRec 3 is already caught by layer 0), and layer 2
                ' owns 4..7. haiRec 5 lands in layer 2 as kobaRec 2. If no layer matches, both
                ' stay 0.
                For k = 0 To UBound(SIRCADdata.KOBAnum)
                    If SIRCADdata.KOBAnum(k) > 0 Then
                        startNo = endNo + 1
                    Else
                        startNo = endNo
                    End If
                    endNo = endNo + SIRCADdata.KOBAnum(k)
                    If startNo <= haiRec And haiRec <= endNo Then
                        kobaIndex = k
                        kobaRec = haiRec - startNo + 1
                        Exit For
                    End If
                Next
                ' From here on, layer is the Koba layer index for KOBAhai, the convert area check
                ' and the placement calls.
                layer = kobaIndex
                Dim spanX As Double = Math.Abs(sinEx - sinSx)
                Dim spanY As Double = Math.Abs(sinEy - sinSy)
                If spanX >= spanY Then
                    direction = 0
                Else
                    direction = 1
                End If
                ' isKoba is handed on to ApplyFamilySymbol and PlaceBuzaiInstance.
                isKoba = True
                ' The entry is copied into the shared KOBAH, and its bounds are ordered low to
                ' high as in the YUKA case.
                SIRCADdata.KOBAH = SIRCADdata.KOBAhai(layer, kobaRec)
                stX = SIRCADdata.KOBAH.STX
                stY = SIRCADdata.KOBAH.STY
                enX = SIRCADdata.KOBAH.ENX
                enY = SIRCADdata.KOBAH.ENY
                If stX > enX Then
                    stX = SIRCADdata.KOBAH.ENX
                    enX = SIRCADdata.KOBAH.STX
                End If
                If stY > enY Then
                    stY = SIRCADdata.KOBAH.ENY
                    enY = SIRCADdata.KOBAH.STY
                End If
        End Select

        ' Scans the inclusive rectangle one X column at a time and stops at the first cell that
        ' CheckConvertArea accepts for this layer, ConvAllSkeleton and DiffIndex.Beam. found is
        ' only ever set, never cleared.
        Dim gridX As Integer = 0
        Dim gridY As Integer = 0
        Dim layerNo As Integer = layer
        For gridX = stX To enX
            For gridY = stY To enY
                If ScadTool.CheckConvertArea(gridX, gridY, layerNo, SIRCADdata.ConvAllSkeleton, DiffIndex.Beam) Then found = True
                If found Then
                    Exit For
                End If
            Next
            If found Then
                Exit For
            End If
        Next

        ' With no accepted cell the beam lies outside the convert area, and the method returns
        ' True, the same value as for a placed beam.
        If Not found Then
            Return True
        End If

        ' Spaces are stripped from staFile before matching. Each of the four station files loads
        ' its record into SIRCADdata.RGS from its own table and sets RevitData.BuzaiFlag, which
        ' later picks the cover set. Any other file returns False before the model is touched.
        Select Case MyboxLib.NoSpc(staFile)
            Case EncodedStringTable.Decode2728_12()
                SIRCADdata.RGS = SIRCADdata.BBBsta(staRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeBeamFlag()
            Case EncodedStringTable.Decode2244_12()
                SIRCADdata.RGS = SIRCADdata.CBBsta(staRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeText353()
            Case EncodedStringTable.Decode1946_12()
                SIRCADdata.RGS = SIRCADdata.FBBsta(staRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeFoundationBeamFlag()
            Case EncodedStringTable.Decode1720_12()
                SIRCADdata.RGS = SIRCADdata.CFBsta(staRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeText354()
            Case Else
                Return False
        End Select
        ' DELNG on the shared RGH is reset to 0 before every placement that gets this far.
        SIRCADdata.RGH.DELNG = 0

        ' Cover types are prepared only when rebar is requested and GlobalClass.SystemType is
        ' above 2.
        If withRebar Then
            If GlobalClass.SystemType > 2 Then
                SIRCADdata.GirInfoForRebarN = SIRCADdata.GirInfoForRebarN + 1
                ' GirInfoForRebarN counts these beams, and the array grows with ten spare slots
                ' once the count passes its upper bound. For example, a bound of 5 and a new count
                ' of 6 give a new bound of 16.
                If UBound(SIRCADdata.GirInfoForRebar) < SIRCADdata.GirInfoForRebarN Then ReDim Preserve SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN + 10)
                Dim coverBase As Integer = 0
                Dim coverSecond As Integer = 0
                Dim coverThird As Integer = 0
                Dim coverBottom As Integer = 0
                ' The first two station kinds use one pair of cover sets and the other two kinds
                ' use another. Within each pair, direction 0 or 1 picks the set. All values are
                ' integer form fields passed later through ConvertTool.mm2inch.
                If RevitData.BuzaiFlag = EncodedStringTable.DecodeBeamFlag() OrElse RevitData.BuzaiFlag = EncodedStringTable.DecodeText353() Then
                    If direction = 0 Then
                        coverBase = PitchZ
                        coverSecond = DepthA
                        coverThird = DepthB
                        coverBottom = DepthC
                    Else
                        coverBase = AltCoverA
                        coverSecond = AltCoverB
                        coverThird = AltCoverC
                        coverBottom = AltCoverD
                    End If
                Else
                    If direction = 0 Then
                        coverBase = LeftHookLength
                        coverSecond = BarSetIndex
                        coverThird = LeftSpacing
                        coverBottom = RightSpacing
                    Else
                        coverBase = _pendingCount
                        coverSecond = DepthLimit
                        coverThird = LeftStep
                        coverBottom = RightStep
                    End If
                End If

                ' Each of the four cover types is first looked up by name in RevitData.rctSet, and
                ' one is made only when no type has that name. A type that is found keeps its
                ' existing CoverDistance, so the values chosen above take effect only when a type
                ' is created.
                Dim coverName As String = EncodedStringTable.Decode3828_14()
                Dim notFound As Boolean = True
                For Each coverType As RebarCoverType In RevitData.rctSet
                    If coverType.Name = coverName Then
                        CoverTypeBase = coverType
                        notFound = False
                        Exit For
                    End If
                Next
                If notFound Then
                    For Each coverType As RebarCoverType In RevitData.rctSet
                        ' The new type duplicates the first entry of rctSet, gets the converted
                        ' cover distance and is added to the set, and Exit For ends the loop right
                        ' after the Add. With an empty rctSet nothing is created and CoverTypeBase
                        ' keeps its previous value.
                        CoverTypeBase = CType(coverType.Duplicate(coverName), RebarCoverType)
                        CoverTypeBase.CoverDistance = ConvertTool.mm2inch(coverBase)
                        RevitData.rctSet.Add(CoverTypeBase)
                        Exit For
                    Next
                End If

                ' Same find-or-create step for CoverTypeSecond, applying coverSecond only when a
                ' new type is made.
                Dim coverName2 As String = EncodedStringTable.Decode3828_14()
                notFound = True
                For Each coverType As RebarCoverType In RevitData.rctSet
                    If coverType.Name = coverName2 Then
                        CoverTypeSecond = coverType
                        notFound = False
                        Exit For
                    End If
                Next
                If notFound Then
                    For Each coverType As RebarCoverType In RevitData.rctSet
                        CoverTypeSecond = CType(coverType.Duplicate(coverName2), RebarCoverType)
                        CoverTypeSecond.CoverDistance = ConvertTool.mm2inch(coverSecond)
                        RevitData.rctSet.Add(CoverTypeSecond)
                        Exit For
                    Next
                End If

                ' Same step for CoverTypeThird with coverThird.
                Dim coverName3 As String = EncodedStringTable.Decode3828_14()
                notFound = True
                For Each coverType As RebarCoverType In RevitData.rctSet
                    If coverType.Name = coverName3 Then
                        CoverTypeThird = coverType
                        notFound = False
                        Exit For
                    End If
                Next
                If notFound Then
                    For Each coverType As RebarCoverType In RevitData.rctSet
                        CoverTypeThird = CType(coverType.Duplicate(coverName3), RebarCoverType)
                        CoverTypeThird.CoverDistance = ConvertTool.mm2inch(coverThird)
                        RevitData.rctSet.Add(CoverTypeThird)
                        Exit For
                    Next
                End If

                ' Same step for CoverTypeBottom with coverBottom.
                Dim coverName4 As String = EncodedStringTable.Decode3828_14()
                notFound = True
                For Each coverType As RebarCoverType In RevitData.rctSet
                    If coverType.Name = coverName4 Then
                        CoverTypeBottom = coverType
                        notFound = False
                        Exit For
                    End If
                Next
                If notFound Then
                    For Each coverType As RebarCoverType In RevitData.rctSet
                        CoverTypeBottom = CType(coverType.Duplicate(coverName4), RebarCoverType)
                        CoverTypeBottom.CoverDistance = ConvertTool.mm2inch(coverBottom)
                        RevitData.rctSet.Add(CoverTypeBottom)
                        Exit For
                    Next
                End If
            End If
        End If

        ' Progress text is set and repainted, and DoEvents lets the form handle pending messages
        ' so the label shows before ApplyFamilySymbol runs.
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.Decode11160_46()
        GuageLbl2.Refresh()
        Dim typeParam As BBBRC_TypeParam = Nothing
        System.Windows.Forms.Application.DoEvents()
        ' typeParam starts as Nothing and is passed to ApplyFamilySymbol, and the same variable
        ' goes on to PlaceBuzaiInstance. A Nothing symbol ends the method with False while the
        ' progress label is still showing.
        Dim famSymbol As FamilySymbol = ApplyFamilySymbol(doc, polyIndex, layer, isKoba, withRebar, typeParam, True)
        If famSymbol Is Nothing Then
            Return False
        End If
        ' The label is cleared and shown again with the placement text before PlaceBuzaiInstance
        ' runs.
        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.Decode10822_44()
        System.Windows.Forms.Application.DoEvents()
        Dim placeFlag As Boolean = True
        ' Placement gets the ordered rectangle bounds, the layer and the isKoba flag resolved
        ' above, with placeFlag passed as True.
        Dim famInstance As FamilyInstance = PlaceBuzaiInstance(uiApp, doc, famSymbol, polyIndex, layer, isKoba, placeFlag, stX, stY, enX, enY, typeParam, True)
        If famInstance Is Nothing Then
            Return False
        End If
        ' Only an instance that was actually placed is marked as a girder, and the method then
        ' reports success.
        famInstance.StructuralUsage = StructuralInstanceUsage.Girder
        Return True
    End Function
End Class
