' Copies wall reinforcement data held in the form's SIRCADdata onto the type parameters of a Revit
' WallType, as part of the MakeBuzaiForm partial class. The single method branches first on
' SCNPCheck.QuavoniaFlag, then on ZaiKind against EncodedStringTable.DecodeText309 or
' DecodeText310, and for the WWS record on whether Typ equals DecodeTextDefaultType. Every write
' goes through RevitUtils.SetParameter_String or SetParameter_Number, with parameter names taken
' from EncodedStringTable and resolved by LookupParameter. Besides the arguments it reads shared
' form state: SIRCADdata, ConvertFlags, HostEntries and SCNPCheck. In the second layout diameter
' strings pass through ExtractNumber and are stored as numbers; in the first they stay strings.
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "部材作成"


#Region "壁筋属性設定"

    ''' <summary>
    ''' Writes wall reinforcement values from SIRCADdata onto RefWallType in one of two parameter
    ''' layouts chosen by SCNPCheck.QuavoniaFlag. LevelIndex is used only in the first layout and
    ''' PolyRec only in the second. In the first layout, IsNewType and ConvertFlags(3) decide
    ''' whether values are written at all.
    ''' </summary>
    Private Sub ApplyWallParameters(ByVal RefWallType As WallType, ByVal SaveDocName As String, ByVal ZaiKind As String, ByVal PolyRec As Integer, ByVal LevelIndex As Integer, ByVal IsNewType As Boolean)

        ' A flag value of exactly 1 selects the first layout; every other value, including 0,
        ' falls through to the Else layout.
        If SCNPCheck.QuavoniaFlag = 1 Then

            ' This block runs only when both tests hold. Otherwise nothing in it is written, but
            ' the HostEntries block further down still runs, because it does not depend on ZaiKind
            ' or Typ.
            If ZaiKind = EncodedStringTable.DecodeText309() AndAlso SIRCADdata.WWS.Typ <> EncodedStringTable.DecodeTextDefaultType() Then
                ' The built-in type mark is set only for a newly created type. An existing type
                ' keeps its mark even when ConvertFlags(3) asks for the values below to be
                ' refreshed.
                If IsNewType Then
                    RevitUtils.SetParameter_String(RefWallType.Parameter(BuiltInParameter.ALL_MODEL_TYPE_MARK), SaveDocName)
                End If
                ' Values are written for a new type, or for an existing one when ConvertFlags(3)
                ' is set. An existing type with ConvertFlags(3) False keeps whatever values it
                ' already holds. Index 3 is the same index that the HostEntries block uses.
                If ConvertFlags(3) OrElse IsNewType Then
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText359()), SIRCADdata.WWS.Typ)
                    ' HAI(1) and HAI(2) each supply two diameter strings and a pitch. The
                    ' diameters are stored unchanged as strings here, unlike the Else layout,
                    ' which converts them with ExtractNumber.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText360()), SIRCADdata.WWS.HAI(1).KEI1)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText361()), SIRCADdata.WWS.HAI(1).KEI2)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText362()), SIRCADdata.WWS.HAI(1).PITCH, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText363()), SIRCADdata.WWS.HAI(2).KEI1)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText364()), SIRCADdata.WWS.HAI(2).KEI2)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText365()), SIRCADdata.WWS.HAI(2).PITCH, False)
                    ' The KTN/KTK, KYN/KYK and KNN/KNK pairs are written as a number followed by a
                    ' string, in that order, to consecutive parameters DecodeText366 through
                    ' DecodeText371.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText366()), SIRCADdata.WWS.KTN, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText367()), SIRCADdata.WWS.KTK)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText368()), SIRCADdata.WWS.KYN, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText369()), SIRCADdata.WWS.KYK)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText370()), SIRCADdata.WWS.KNN, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText371()), SIRCADdata.WWS.KNK)
                    ' Each material comes from FindMatchingMaterial on SupportListUpper for this
                    ' LevelIndex, with the two middle arguments fixed at 0, keyed by the value
                    ' ExtractNumber returns for one diameter string. LevelIndex is read only in
                    ' these five calls.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText372()), FindMatchingMaterial(SIRCADdata.SupportListUpper, LevelIndex, 0, 0, ExtractNumber(SIRCADdata.WWS.HAI(1).KEI1)))
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText373()), FindMatchingMaterial(SIRCADdata.SupportListUpper, LevelIndex, 0, 0, ExtractNumber(SIRCADdata.WWS.HAI(1).KEI2)))
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText374()), FindMatchingMaterial(SIRCADdata.SupportListUpper, LevelIndex, 0, 0, ExtractNumber(SIRCADdata.WWS.HAI(2).KEI1)))
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText375()), FindMatchingMaterial(SIRCADdata.SupportListUpper, LevelIndex, 0, 0, ExtractNumber(SIRCADdata.WWS.HAI(2).KEI2)))
                    ' KTK also gets a material lookup. KYK and KNK get none, so there are five
                    ' material parameters against five diameter strings: the four HAI diameters
                    ' plus KTK.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText376()), FindMatchingMaterial(SIRCADdata.SupportListUpper, LevelIndex, 0, 0, ExtractNumber(SIRCADdata.WWS.KTK)))
                End If
            End If
            ' HostEntries is checked for Nothing before it is indexed. Whenever it is not Nothing,
            ' index 3 must exist. This block is independent of ZaiKind, so it runs for any member
            ' kind whose entry 3 is checked.
            If HostEntries IsNot Nothing AndAlso HostEntries(3).Check Then
                ' This uses the same new-type-or-ConvertFlags(3) gate as the WWS block, so an
                ' unchecked or unflagged existing type keeps its previous host values.
                If ConvertFlags(3) OrElse IsNewType Then
                    ' Diameter and Material are written as strings and Pitch as a number, taken
                    ' directly from the entry without ExtractNumber or a material lookup.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText377()), HostEntries(3).Diameter)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText378()), HostEntries(3).Pitch, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText379()), HostEntries(3).Material)
                End If
            End If

        Else

            ' In this layout SaveDocName goes to a looked-up parameter rather than the built-in
            ' type mark. It is written on every call, since IsNewType, ConvertFlags and LevelIndex
            ' are not consulted anywhere in the Else branch.
            RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText380()), SaveDocName)

            ' This starts empty so that, when no rebar record carries this PolyRec, an empty
            ' string is still written below and overwrites any earlier value.
            Dim SYUKIN_ As String = ""
            '鉄筋径の記入
            For MaterialIndex As Integer = 1 To UBound(SIRCADdata.MaterialArray_Rebar) Step 1
                ' The scan starts at index 1, so element 0 is never examined, and Exit For keeps
                ' the first match. For example, with records 1 to 3 carrying PolyRec 5, 7 and 7
                ' and PolyRec = 7, record 2 is used. If UBound is 0 the loop body never runs.
                If SIRCADdata.MaterialArray_Rebar(MaterialIndex).PolyRec = PolyRec Then
                    ' The record's Syukin code is turned into its label by MapCodeToLabel, and
                    ' that label, not the raw code, is what gets written.
                    SYUKIN_ = MapCodeToLabel(SIRCADdata.MaterialArray_Rebar(MaterialIndex).Syukin)
                    Exit For
                End If
            Next
            ' This write happens for every ZaiKind, including kinds that match neither
            ' DecodeText309 nor DecodeText310, which otherwise write nothing beyond this point.
            RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText381()), SYUKIN_)

            ' DecodeText309 reads the WWS record and DecodeText310 reads the BWS record. Any other
            ' ZaiKind leaves all the reinforcement parameters below untouched.
            If ZaiKind = EncodedStringTable.DecodeText309() Then
                ' When Typ equals the default type, the expanded form is written: twelve
                ' diameter/diameter/pitch triples in parameters DecodeText385 through
                ' DecodeText420.
                If SIRCADdata.WWS.Typ = EncodedStringTable.DecodeTextDefaultType() Then
                    ' DecodeText382 holds the type string in all three cases: WWS.Typ here and at
                    ' the compact branch, and BWS.HTYP in the BWS branch.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText382()), SIRCADdata.WWS.Typ)
                    ' The second type field is cleared to an empty string because WWS supplies
                    ' nothing for it. In the BWS branch it receives WTYP instead.
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText383()), "")
                    ' DecodeText384 is set to 1.0 here and in the BWS branch, and to 0.0 in the
                    ' compact WWS branch. This tells the three layouts apart by which parameter
                    ' set was filled.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText384()), 1.0, False)
                    ' Each WWS HAI entry fills three consecutive triples. HAI(1) goes to
                    ' DecodeText385 through DecodeText393, HAI(2) to 394–402, HAI(3) to 403–411
                    ' and HAI(4) to 412–420. Each diameter is converted with ExtractNumber and
                    ' each pitch is passed straight through.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText385()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText386()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText387()), SIRCADdata.WWS.HAI(1).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText388()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText389()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText390()), SIRCADdata.WWS.HAI(1).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText391()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText392()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText393()), SIRCADdata.WWS.HAI(1).PITCH, False)
                    ' From here HAI(2) repeats its two diameters and pitch across three triples,
                    ' exactly as HAI(1) did above.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText394()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText395()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText396()), SIRCADdata.WWS.HAI(2).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText397()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText398()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText399()), SIRCADdata.WWS.HAI(2).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText400()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText401()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText402()), SIRCADdata.WWS.HAI(2).PITCH, False)
                    ' HAI(3) fills the third group of three triples.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText403()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText404()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText405()), SIRCADdata.WWS.HAI(3).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText406()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText407()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText408()), SIRCADdata.WWS.HAI(3).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText409()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText410()), ExtractNumber(SIRCADdata.WWS.HAI(3).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText411()), SIRCADdata.WWS.HAI(3).PITCH, False)
                    ' HAI(4) fills the last group. WWS entries above HAI(4) are not read in this
                    ' branch.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText412()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText413()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText414()), SIRCADdata.WWS.HAI(4).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText415()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText416()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText417()), SIRCADdata.WWS.HAI(4).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText418()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText419()), ExtractNumber(SIRCADdata.WWS.HAI(4).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText420()), SIRCADdata.WWS.HAI(4).PITCH, False)
                Else
                    ' In the compact form only HAI(1) and HAI(2) are written, to their own
                    ' parameters DecodeText423 through DecodeText428. The twelve-triple slots and
                    ' DecodeText383 are not touched, so they keep whatever values the type already
                    ' had.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText421()), SIRCADdata.WWS.JYU, False)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText382()), SIRCADdata.WWS.Typ)
                    RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText422()), SIRCADdata.WWS.OIB)
                    ' A value of 0.0 here distinguishes the compact form from the two triple-based
                    ' forms, which both write 1.0.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText384()), 0.0, False)
                    ' JYU and OIB, written just above, appear only in this compact branch. Neither
                    ' the expanded WWS form nor the BWS form writes them.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText423()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText424()), ExtractNumber(SIRCADdata.WWS.HAI(1).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText425()), SIRCADdata.WWS.HAI(1).PITCH, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText426()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI1), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText427()), ExtractNumber(SIRCADdata.WWS.HAI(2).KEI2), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText428()), SIRCADdata.WWS.HAI(2).PITCH, False)
                    ' The K-pairs are stored differently from the first layout. Each count is
                    ' written as a number, and each string companion goes through ExtractNumber
                    ' and is stored as a number too.
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText429()), SIRCADdata.WWS.KTN, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText430()), ExtractNumber(SIRCADdata.WWS.KTK), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText431()), SIRCADdata.WWS.KYN, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText432()), ExtractNumber(SIRCADdata.WWS.KYK), False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText433()), SIRCADdata.WWS.KNN, False)
                    RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText434()), ExtractNumber(SIRCADdata.WWS.KNK), False)
                End If
            ElseIf ZaiKind = EncodedStringTable.DecodeText310() Then
                ' BWS fills both type fields, from HTYP and WTYP, and sets the layout value to
                ' 1.0. It shares the twelve-triple slots with the expanded WWS form.
                RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText382()), SIRCADdata.BWS.HTYP)
                RevitUtils.SetParameter_String(RefWallType.LookupParameter(EncodedStringTable.DecodeText383()), SIRCADdata.BWS.WTYP)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText384()), 1.0, False)
                ' Unlike the expanded WWS form, each BWS HAI entry gets exactly one triple. HAI(n)
                ' lands in the n-th triple, starting at DecodeText385 for HAI(1).
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText385()), ExtractNumber(SIRCADdata.BWS.HAI(1).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText386()), ExtractNumber(SIRCADdata.BWS.HAI(1).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText387()), SIRCADdata.BWS.HAI(1).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText388()), ExtractNumber(SIRCADdata.BWS.HAI(2).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText389()), ExtractNumber(SIRCADdata.BWS.HAI(2).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText390()), SIRCADdata.BWS.HAI(2).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText391()), ExtractNumber(SIRCADdata.BWS.HAI(3).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText392()), ExtractNumber(SIRCADdata.BWS.HAI(3).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText393()), SIRCADdata.BWS.HAI(3).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText394()), ExtractNumber(SIRCADdata.BWS.HAI(4).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText395()), ExtractNumber(SIRCADdata.BWS.HAI(4).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText396()), SIRCADdata.BWS.HAI(4).PITCH, False)
                ' For example, HAI(5) lands in DecodeText397 through DecodeText399. In the
                ' expanded WWS form that same triple holds the second copy of WWS.HAI(2).
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText397()), ExtractNumber(SIRCADdata.BWS.HAI(5).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText398()), ExtractNumber(SIRCADdata.BWS.HAI(5).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText399()), SIRCADdata.BWS.HAI(5).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText400()), ExtractNumber(SIRCADdata.BWS.HAI(6).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText401()), ExtractNumber(SIRCADdata.BWS.HAI(6).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText402()), SIRCADdata.BWS.HAI(6).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText403()), ExtractNumber(SIRCADdata.BWS.HAI(7).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText404()), ExtractNumber(SIRCADdata.BWS.HAI(7).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText405()), SIRCADdata.BWS.HAI(7).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText406()), ExtractNumber(SIRCADdata.BWS.HAI(8).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText407()), ExtractNumber(SIRCADdata.BWS.HAI(8).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText408()), SIRCADdata.BWS.HAI(8).PITCH, False)
                ' HAI(9) occupies the triple DecodeText409 through DecodeText411. In the expanded
                ' WWS form that is the third copy of WWS.HAI(3).
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText409()), ExtractNumber(SIRCADdata.BWS.HAI(9).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText410()), ExtractNumber(SIRCADdata.BWS.HAI(9).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText411()), SIRCADdata.BWS.HAI(9).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText412()), ExtractNumber(SIRCADdata.BWS.HAI(10).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText413()), ExtractNumber(SIRCADdata.BWS.HAI(10).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText414()), SIRCADdata.BWS.HAI(10).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText415()), ExtractNumber(SIRCADdata.BWS.HAI(11).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText416()), ExtractNumber(SIRCADdata.BWS.HAI(11).KEI2), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText417()), SIRCADdata.BWS.HAI(11).PITCH, False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText418()), ExtractNumber(SIRCADdata.BWS.HAI(12).KEI1), False)
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText419()), ExtractNumber(SIRCADdata.BWS.HAI(12).KEI2), False)
                ' HAI(12) fills the final triple, so BWS.HAI must have at least index 12 whenever
                ' this branch runs.
                RevitUtils.SetParameter_Number(RefWallType.LookupParameter(EncodedStringTable.DecodeText420()), SIRCADdata.BWS.HAI(12).PITCH, False)
            End If
        End If

    End Sub

#End Region

#End Region
End Class
