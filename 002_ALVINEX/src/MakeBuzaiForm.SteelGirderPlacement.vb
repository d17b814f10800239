' Places one steel girder family instance in Revit for the polygon entry at index Mcount, and
' decodes a packed member number into a row of a section's KOBH table. PlaceBuzai fills the shared
' fields SGH, SGJ, SGS and GGTH from the stored records and sets BuzaiFlag. It then places only if
' the girder touches the conversion area. Placement builds the family symbol with
' ApplyStructureParams and hands it to PlaceMemberInstance together with the girder's plan end
' points.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    '调用内部小肋板
    Private Function PlaceBuzai(ByRef Mcount As Integer) As Boolean
        Dim uiapp As UIApplication = RevitData.RevitCommandData.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim doc As Document = uidoc.Document

        ' The polygon entry supplies two file and record pairs: one picks the girder header
        ' record, the other picks the section record.
        Dim B_hFile As String = SIRCADdata.PolygonArrayNew(Mcount).HaiFile
        Dim B_hRecno As Integer = SIRCADdata.PolygonArrayNew(Mcount).HaiRec
        Dim B_sFile As String = SIRCADdata.PolygonArrayNew(Mcount).StaFile 'S F
        Dim B_sRecno As Integer = SIRCADdata.PolygonArrayNew(Mcount).StaRec 'S Recno
        Dim J_index As Integer = 0
        Dim J_index2 As Integer = 0
        Dim J_index3 As Integer = 0
        Dim J_index4 As Integer = 0
        Dim J_index5 As Integer = 0
        ' Only this branch reads SGH and SGJ from a girder record and sets J_index4. The other
        ' branch starts both from the blank record 0, so nothing of the previous item stays, and
        ' copies the mark, plan coordinates and levels from GGTH into SGH, leaving J_index4 at 0.
        If B_hFile = RibFileName Then
            Call AGhiRec(B_hRecno, J_index, J_index2, J_index3, J_index4)
            SGH = SGhai(J_index, J_index2, J_index3, J_index4)
            SGJ = SGjoi(J_index, J_index2, J_index3, J_index4)
        Else
            Call AIndNodeTN(B_hFile, B_hRecno, J_index3, J_index5)
            GGTH = GGThai(J_index3, J_index5)
            SGH = SGhai(0, 0, 0, 0)
            SGJ = SGjoi(0, 0, 0, 0)
            SGH.FUGO = GGTH.Fugo
            SGH.STX = GGTH.STX
            SGH.STY = GGTH.STY
            SGH.ENX = GGTH.ENX
            SGH.ENY = GGTH.ENY
            SGH.LSUIHEI = GGTH.LSUIHEI
            SGH.RSUIHEI = GGTH.RSUIHEI
        End If
        ' HSL1 starts at 1 and gains one for each joint side marked "有" in SGJ, so with both sides
        ' marked it is 3.
        Dim HSL1 As Integer
        HSL1 = 1
        If SGJ.JOLF = "有" Then
            HSL1 = HSL1 + 1
        End If
        If SGJ.JORF = "有" Then
            HSL1 = HSL1 + 1
        End If
        Dim ThisFlName As String

        ThisFlName = MyboxLib.NoSpc(B_sFile)

        ' Spaces are stripped before the file name is matched, and any section file other than the
        ' two handled ones returns False without placing.
        Select Case ThisFlName
            Case HIYSta
                SGS = SGGsta(B_sRecno)
                BuzaiFlag = HIYSta
                ' *****内部処理時*****
            Case HINGsta
                SGS = SCGsta(B_sRecno)
                BuzaiFlag = "HSCSta"
            Case Else
                Return False
        End Select

        ' ***ON SgS***
        If SGS.LHH <= 0 Then SGS.LHH = 9999
        If SGS.LBB <= 0 Then SGS.LBB = 9999
        If SGS.LTW <= 0 Then SGS.LTW = 99
        If SGS.LTF <= 0 Then SGS.LTF = 99
        If SGS.CHH <= 0 Then SGS.CHH = 9999
        If SGS.CBB <= 0 Then SGS.CBB = 9999
        If SGS.CTW <= 0 Then SGS.CTW = 99
        If SGS.CTF <= 0 Then SGS.CTF = 99
        If SGS.RHH <= 0 Then SGS.RHH = 9999
        If SGS.RBB <= 0 Then SGS.RBB = 9999
        If SGS.RTW <= 0 Then SGS.RTW = 99
        If SGS.RTF <= 0 Then SGS.RTF = 99
        ' The old end lengths are kept in LLL2 and RLL2 before ComputeLengths overwrites LLL and
        ' RLL for this item.
        If SGS.Type <> SKTyp Then
            SGS.LLL2 = SGS.LLL
            SGS.RLL2 = SGS.RLL

            Call ComputeLengths(Mcount)
            ' When neither end has a positive length, both ends take the centre section.
            If SGS.LLL <= 0 And SGS.RLL <= 0 Then
                SGS.LTP = SGS.CTP : SGS.LHH = SGS.CHH : SGS.LBB = SGS.CBB : SGS.LTW = SGS.CTW : SGS.LTF = SGS.CTF : SGS.LRR = SGS.CRR
                SGS.RTP = SGS.CTP : SGS.RHH = SGS.CHH : SGS.RBB = SGS.CBB : SGS.RTW = SGS.CTW : SGS.RTF = SGS.CTF : SGS.RRR = SGS.CRR
            End If

            ' When only one end has a positive length, the other end copies the centre section and
            ' gets length 0.5: for example, LLL=300 and RLL=0 leaves the left end alone and sets
            ' RLL to 0.5.
            If SGS.LLL > 0 And SGS.RLL <= 0 Then
                SGS.RTP = SGS.CTP : SGS.RHH = SGS.CHH : SGS.RBB = SGS.CBB : SGS.RTW = SGS.CTW : SGS.RTF = SGS.CTF : SGS.RRR = SGS.CRR
                SGS.RLL = 0.5
            ElseIf SGS.LLL <= 0 And SGS.RLL > 0 Then
                SGS.LTP = SGS.CTP : SGS.LHH = SGS.CHH : SGS.LBB = SGS.CBB : SGS.LTW = SGS.CTW : SGS.LTF = SGS.CTF : SGS.LRR = SGS.CRR
                SGS.LLL = 0.5
            End If

            ' A length still exactly 0, as in the case with no end lengths, becomes 0.5, while
            ' negative values stay as they are.
            If SGS.LLL = 0 Then SGS.LLL = 0.5
            If SGS.RLL = 0 Then SGS.RLL = 0.5
        End If


        ' Every grid cell in the rectangle spanned by the girder's start and end is tested, and
        ' the first hit leaves both loops. With no hit the function returns True and places
        ' nothing.
        Dim LsuiX, LsuiY, LsuiNode As Integer
        LsuiX = 0 : LsuiY = 0 : LsuiNode = J_index3
        Dim KetuFlg3 As Boolean = False
        For LsuiX = Min(SGH.STX, SGH.ENX) To Max(SGH.STX, SGH.ENX)
            For LsuiY = Min(SGH.STY, SGH.ENY) To Max(SGH.STY, SGH.ENY)
                If CheckConvertArea(LsuiX, LsuiY, LsuiNode, ConvAllSkeleton, DiffIndex.Girder) = True Then
                    KetuFlg3 = True
                End If
                If KetuFlg3 = True Then
                    Exit For
                End If
            Next
            If KetuFlg3 = True Then
                Exit For
            End If
        Next

        If KetuFlg3 = False Then Return True

        '回転の有無
        Dim R180 As Boolean = False
        ' The rotation test depends on J_index4, which only the girder record branch sets. With
        ' J_index4 = 1 an "東" value turns the member 180 degrees, and otherwise any value other
        ' than "東" does.
        If J_index4 = 1 Then
            If SGH.Osae = "東" Then
                R180 = True
            End If
        Else
            If SGH.Osae <> "東" Then
                R180 = True
            End If
        End If
        ' The label is refreshed and DoEvents runs, so the form repaints before the slow Revit
        ' calls.
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = "縦ブラケットのファミリ配置中"
        GuageLbl2.Refresh()

        Dim TypPrm As BBBS_TypeParam = Nothing
        Application.DoEvents()

        Dim Lblkb_FamSym As FamilySymbol = ApplyStructureParams(doc, Mcount, J_index3, R180, TypPrm, False, 0)
        ' A missing symbol stops the placement with False before any instance is made.
        If Lblkb_FamSym Is Nothing Then Return False

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = "縦ブラケット 本体ファミリ配置中"
        GuageLbl2.Refresh()

        Application.DoEvents()

        Dim Lblkb_FamIns5 As FamilyInstance = PlaceMemberInstance(uiapp, doc, Lblkb_FamSym, Mcount, J_index3, 0, SGH.STX, SGH.STY, SGH.ENX, SGH.ENY, TypPrm, False)

        If Lblkb_FamIns5 Is Nothing Then Return False

        ' The placed instance is marked as a girder.
        Lblkb_FamIns5.StructuralUsage = StructuralInstanceUsage.Girder

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        Return True

    End Function
    ''' <summary>
    ''' LBBangou3 is split into three numbers: everything above four digits, the hundreds pair and
    ''' the last two digits. For example, 30512 gives KZ 3, ST 5 and EN 12.
    ''' </summary>
    Private Function FindKobhIndex(ByVal LBBangou3 As Long, ByVal StaData As ScadSTAStructure.KABExSTA) As Integer
        Dim ii As Integer
        Dim KZ, ST, EN As Integer
        KZ = LBBangou3 \ 10000
        ST = (LBBangou3 \ 100) Mod 100
        EN = (LBBangou3) Mod 100
        FindKobhIndex = 0
        ii = 1
        ' Rows 1 to 20 are scanned until the first blank FUGO. A later match overwrites an earlier
        ' one, and 0 means no match.
        Do While 1
            If MyboxLib.NoSpc(StaData.KOBH(ii).FUGO) = "" Then
                Exit Do
            End If
            If KZ = StaData.KOBH(ii).TORIY And ST = StaData.KOBH(ii).STX And EN = StaData.KOBH(ii).ENX Then FindKobhIndex = ii
            ii = ii + 1
            If ii > 20 Then
                Exit Do
            End If
        Loop

    End Function

End Class
