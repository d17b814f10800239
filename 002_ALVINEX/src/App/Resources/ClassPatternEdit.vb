' Parses fixed-layout binary placement records and holds level values. PlacementRecord's
' constructor reads each field from a byte buffer at an offset the caller owns, in a fixed order.
' It advances the offset past its own fields and passes the same buffer and offset to
' SectionRecord and JudgementRecord for the nested parts, so the field order must match the byte
' layout. LevelRecord only carries zero and empty defaults.
Imports ALVINEX
Imports ALVINEX.ScadHAIStructure

Namespace Global.App.Resources
Friend Class PlacementRecord
    '所属Ｆ情報クラス
    Friend Property Code As Integer '所属階情報（0始まり[-1=PH,0=GL,1からFL1階,...]）
    Friend Property Fugo As String '符号
    Friend Property PosX As Double 'DX オフセット量X
    Friend Property PosY As Double 'DY オフセット量Y
    Friend Property HType As String 'H上段 継手、定着タイプ
    Friend Property TopHeader As SectionRecord 'TH 上端長さ
    Friend Property BottomHeader As SectionRecord 'BH 下端長さ
    Friend Property JType As String 'J上段 継手、定着タイプ
    Friend Property TopJoint As SectionRecord 'TJ 上端長さ
    Friend Property BottomJoint As SectionRecord 'BJ 下端長さ
    Friend Property Hflag As String 'H下段 継手、定着タイプ
    Friend Property Jflag As String 'J下段 継手、定着タイプ
    Friend Property TopHeaderAnchorX As JudgementRecord 'H上段X 端末位置情報
    Friend Property TopHeaderAnchorY As JudgementRecord 'H上段Y 端末位置情報
    Friend Property BottomHeaderAnchorX As JudgementRecord 'H下段X 端末位置情報
    Friend Property BottomHeaderAnchorY As JudgementRecord 'H下段Y 端末位置情報
    Friend Property TopJointAnchorX As JudgementRecord 'J上段X 端末位置情報
    Friend Property TopJointAnchorY As JudgementRecord 'J上段Y 端末位置情報
    Friend Property BottomJointAnchorX As JudgementRecord 'J下段X 端末位置情報
    Friend Property BottomJointAnchorY As JudgementRecord 'J下段Y 端末位置情報

    ''' <summary>
    ''' c is ByRef, so the caller can carry on from wherever this record's reads leave it. A buffer
    ''' too short for any of the reads makes the constructor throw.
    ''' </summary>
    Friend Sub New(ByVal b() As Byte, ByRef c As Integer)
        ' Every one of these defaults is replaced by the reads below.
        Me.Code = 0 '所属階情報（0始まり[-1=PH,0=GL,1からFL1階,...]）
        Me.Fugo = "" '記号
        Me.PosX = 0.0# 'DX
        Me.PosY = 0.0# 'DY
        Me.HType = "" '上段継手状態
        Me.TopHeader = Nothing 'TH
        Me.BottomHeader = Nothing 'BH
        Me.JType = "" '下段継手状態
        Me.TopJoint = Nothing 'TJ
        Me.BottomJoint = Nothing 'BJ
        Me.Hflag = ""
        Me.Jflag = ""
        Me.TopHeaderAnchorX = Nothing 'X1 
        Me.TopHeaderAnchorY = Nothing 'Y1
        Me.BottomHeaderAnchorX = Nothing 'X1 
        Me.BottomHeaderAnchorY = Nothing 'Y1
        Me.TopJointAnchorX = Nothing 'X2 
        Me.TopJointAnchorY = Nothing 'Y2
        Me.BottomJointAnchorX = Nothing 'X2 
        Me.BottomJointAnchorY = Nothing 'Y2
        ' BitConverter reads in the machine's byte order, and the signed Int16 keeps its sign when
        ' widened to Integer.
        Me.Code = BitConverter.ToInt16(b, c) : c += 2 '所属階情報（0始まり[-1=PH,0=GL,1からFL1階,...]）
        ' Example: entering with c = 0, Code takes bytes 0-1, Fugo 2-8, PosX 9-12, PosY 13-16 and
        ' HType byte 17, so TopHeader starts reading at 18. Fugo is decoded with the encoding
        ' named by EncodedStringTable and trimmed of whitespace.
        Me.Fugo = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 7).Trim : c += 7 '記号
        ' Each position is stored as a 4-byte Single and widened to Double, so it keeps only
        ' single precision.
        Me.PosX = BitConverter.ToSingle(b, c) : c += 4
        Me.PosY = BitConverter.ToSingle(b, c) : c += 4
        Me.HType = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1 '上段継手状態
        Me.TopHeader = New SectionRecord(b, c) 'TH
        Me.BottomHeader = New SectionRecord(b, c) 'BH
        Me.JType = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1 '下段継手状態
        Me.TopJoint = New SectionRecord(b, c) 'TJ
        Me.BottomJoint = New SectionRecord(b, c) 'BJ
        Me.Hflag = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1
        Me.Jflag = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1
        ' The eight anchor records follow in X and Y pairs, in this order: top header, bottom
        ' header, top joint, bottom joint.
        Me.TopHeaderAnchorX = New JudgementRecord(b, c) 'X1 
        Me.TopHeaderAnchorY = New JudgementRecord(b, c) 'Y1
        Me.BottomHeaderAnchorX = New JudgementRecord(b, c) 'X1 
        Me.BottomHeaderAnchorY = New JudgementRecord(b, c) 'Y1
        Me.TopJointAnchorX = New JudgementRecord(b, c) 'X2 
        Me.TopJointAnchorY = New JudgementRecord(b, c) 'Y2
        Me.BottomJointAnchorX = New JudgementRecord(b, c) 'X2 
        Me.BottomJointAnchorY = New JudgementRecord(b, c) 'Y2
    End Sub

    Public Overrides Function ToString() As String
        ' Code and Fugo fill arguments 0 and 1 of the format string from
        ' EncodedStringTable.DecodeRecordFormat().
        Return String.Format(EncodedStringTable.DecodeRecordFormat(), Me.Code, Me.Fugo)
    End Function
End Class

Friend Class LevelRecord
    Friend Property FirstLevel() As Integer
    Friend Property SecondLevel() As Integer
    Friend Property Fugo() As String
    Friend Property TopRatioX() As Double
    Friend Property TopRatioY() As Double
    Friend Property BottomRatioX() As Double
    Friend Property BottomRatioY() As Double

    ''' <summary>
    ''' Fugo starts as an empty string, not Nothing.
    ''' </summary>
    Public Sub New()
        Me.FirstLevel = 0
        Me.SecondLevel = 0
        Me.Fugo = ""
        Me.TopRatioX = 0.0#
        Me.TopRatioY = 0.0#
        Me.BottomRatioX = 0.0#
        Me.BottomRatioY = 0.0#
    End Sub
End Class

End Namespace
