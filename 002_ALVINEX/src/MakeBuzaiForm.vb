' Shows a small progress dialog that, on its first activation, reads stored settings and runs the
' member-building step, then ends itself by setting a dialog result. OnLoad puts a marker string
' in Tag and presets the result to Abort. OnActivated runs the work only while Tag holds that
' marker, and it changes Tag at once so later activations skip the work. OnFormClosing refuses
' every close while Tag is non-empty, so OnActivated clears Tag just before it assigns
' DialogResult. The two Revit helpers apply a named cover type to every face of a host element and
' recover a floor's outline points through a rolled-back delete.
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports App.Resources

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private Components As System.ComponentModel.IContainer

    Friend WithEvents GuageLbl As System.Windows.Forms.Label
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl2 As System.Windows.Forms.Label

#Region "変数"
    Friend Shared GirderEntries As List(Of ChangeRecord)
    Private BraceWidth As Integer
    Private BraceHeight As Integer
    Private ColumnCoverDistance As Integer
    Private BeamCoverDistance As Integer
    Private PitchZ As Integer
    Private DepthA As Integer
    Private DepthB As Integer
    Private DepthC As Integer
    Private AltCoverA As Integer
    Private AltCoverB As Integer
    Private AltCoverC As Integer
    Private AltCoverD As Integer
    Private LeftHookLength As Integer
    Private BarSetIndex As Integer
    Private LeftSpacing As Integer
    Private RightSpacing As Integer
    Private _pendingCount As Integer
    Private DepthLimit As Integer
    Private LeftStep As Integer
    Private RightStep As Integer
    ''' <summary>
    ''' Also used by ApplyCoverType to hold a newly duplicated cover type, so after that call it
    ''' refers to the last cover type that method created.
    ''' </summary>
    Private ColumnCoverType As RebarCoverType
    Private BeamCoverType As RebarCoverType
    Private FlangeIndex As Integer
    Private BottomOffset As Integer
    Private HeadIndex As Integer
    Private HashiraItemsA As HashiraHaiti()
    Private HashiraItemsB As HashiraHaiti()
    Private CaptionPrimary As String = EncodedStringTable.DecodeCaptionText1()
    Private CaptionSecondary As String = EncodedStringTable.DecodeCaptionText2()
    Private CaptionTertiary As String = EncodedStringTable.DecodeCaptionText3()
    Private CaptionQuaternary As String = EncodedStringTable.DecodeCaptionText4()
    Private CaptionQuinary As String = EncodedStringTable.DecodeCaptionText5()

    Friend Shared BraceCandidates As List(Of List(Of BuzaiItem)) = Nothing
    Friend Shared DifferenceRows As List(Of List(Of String)) = Nothing
    ''' <summary>
    ''' 1000 mm run through ConvertTool.mm2inch once, when the type initializes; because the field
    ''' is Shared, every form instance and every reader sees the same value.
    ''' </summary>
    Friend Shared MaxGap As Double = ConvertTool.mm2inch(1000)
    ''' <summary>
    ''' 10 mm converted the same way as MaxGap and shared across all instances.
    ''' </summary>
    Friend Shared MatchTolerance As Double = ConvertTool.mm2inch(10)
    Friend Shared ConvertFlags As List(Of Boolean) = Nothing
    Friend Shared FilterEnabled As Boolean = False
    Friend Shared Labels As New List(Of String)
    Friend Shared IncludeNeighbour As Boolean = False
    Friend Shared IsLastFlagSet As Boolean = True
    Friend Shared StripText As String = EncodedStringTable.DecodeText295()
    Friend Shared HostEntries As List(Of Commons.ThreadSpec) = Nothing
    Friend Shared LinkEntries As List(Of Commons.AngleSection) = Nothing
    Friend Shared AltRecords As List(Of Commons.HSection) = Nothing
#End Region
#Region "定数"
    Private Const VerticalBraceAssemblyName As String = "垂直ブレース組"
    Private Const BraceName As String = "ブレース"
    Friend Shared ReadOnly RequiredNames As New List(Of String)(New String() {EncodedStringTable.DecodeRequiredNameText()})
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MakeBuzaiForm))
        Me.GuageLbl = New System.Windows.Forms.Label
        Me.Guage = New System.Windows.Forms.ProgressBar
        Me.GuageLbl2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 0
        Me.GuageLbl.Text = "処理状況"
        '
        'Guage
        '
        Me.Guage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Guage.Location = New System.Drawing.Point(8, 25)
        Me.Guage.Name = "Guage"
        Me.Guage.Size = New System.Drawing.Size(346, 25)
        Me.Guage.TabIndex = 1
        '
        'GuageLbl2
        '
        Me.GuageLbl2.AutoSize = True
        Me.GuageLbl2.Location = New System.Drawing.Point(8, 57)
        Me.GuageLbl2.Name = "GuageLbl2"
        Me.GuageLbl2.Size = New System.Drawing.Size(45, 12)
        Me.GuageLbl2.TabIndex = 2
        Me.GuageLbl2.Text = "進捗率"
        '
        'MakeBuzaiForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 76)
        Me.ControlBox = False
        Me.Controls.Add(Me.GuageLbl2)
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MakeBuzaiForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "配筋作成中..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    '被り厚さのタイプを要素の各面に設定する
    Private Sub ApplyCoverType(RebarData As Element, Distance As Double)

        '被り厚さのタイプ名
        Dim RebarCoverTypeName As String = EncodedStringTable.DecodeCoverTypePrefix() & Distance
        ' ComputeReferences must be True, or Face.Reference comes back null and SetCoverType below
        ' would have no face to target.
        Dim geometryOptions As New Options() With {.ComputeReferences = True}
        Dim RebarCoverTypeObj As RebarCoverType = Nothing

        '形状を取得
        Dim geometryElement As GeometryElement = RebarData.Geometry(geometryOptions)
        ' Looks for an existing type by exact name: a Distance of 40 gives the prefix followed by
        ' "40", and 40.5 gives the prefix followed by "40.5".
        For Each defaultName In RevitData.rctSet
            If defaultName.Name = RebarCoverTypeName Then
                RebarCoverTypeObj = defaultName
                Exit For
            End If
        Next

        If Nothing Is RebarCoverTypeObj Then
            '未存在ならつくる
            For Each defaultCoverType In RevitData.rctSet
                ' Duplicates only the first entry of rctSet, because of the Exit For, then gives
                ' the copy the requested distance; this changes the document, so the caller must
                ' have a transaction open.
                ColumnCoverType = CType(defaultCoverType.Duplicate(RebarCoverTypeName), RebarCoverType)
                ColumnCoverType.CoverDistance = ConvertTool.mm2inch(Distance)
                RebarCoverTypeObj = ColumnCoverType
                Exit For
            Next
        End If

        ' Reached when rctSet is empty, since nothing could be found or duplicated; the element is
        ' then left unchanged.
        If Nothing Is RebarCoverTypeObj Then Exit Sub

        ' Top-level geometry is either a Solid, whose faces are used directly, or a
        ' GeometryInstance, whose symbol geometry is searched one level down.
        Dim geometryEnumerator = geometryElement.GetEnumerator
        geometryEnumerator.Reset()
        While geometryEnumerator.MoveNext
            Dim instanceGeometryObj = TryCast(geometryEnumerator.Current, Solid)
            ' Solids with no faces are skipped, so empty solids in the geometry never reach
            ' SetCoverType.
            If Not instanceGeometryObj Is Nothing AndAlso instanceGeometryObj.Faces.Size > 0 Then
                Dim faceArray As FaceArray = instanceGeometryObj.Faces
                For Each face In faceArray
                    Dim existingReference As Reference = CType(face, Face).Reference
                    '被り作成
                    RebarHostData.GetRebarHostData(RebarData).SetCoverType(existingReference, RebarCoverTypeObj)
                Next
            Else
                ' Anything that is neither a faced Solid nor a GeometryInstance, such as curves,
                ' points or an empty solid, is ignored.
                Dim instanceArray = TryCast(geometryEnumerator.Current, GeometryInstance)
                If Not instanceArray Is Nothing Then
                    Dim instanceGeoEnumerator = instanceArray.SymbolGeometry.GetEnumerator
                    instanceGeoEnumerator.Reset()
                    While instanceGeoEnumerator.MoveNext
                        Dim instanceGeometryObj2 = TryCast(instanceGeoEnumerator.Current, Solid)
                        If Not instanceGeometryObj2 Is Nothing AndAlso instanceGeometryObj2.Faces.Size > 0 Then
                            Dim faceArray As FaceArray = instanceGeometryObj2.Faces
                            For Each face In faceArray
                                Dim existingReference As Reference = CType(face, Face).Reference
                                '被り作成
                                RebarHostData.GetRebarHostData(RebarData).SetCoverType(existingReference, RebarCoverTypeObj)
                            Next
                        End If
                    End While
                End If
            End If
        End While
    End Sub

    '床の外形線の頂点を取得
    Private Shared Function GetFloorOutline(ByVal floorData As Floor, ByVal revitDocument As Document) As List(Of XYZ)
        ' 外形点リスト
        Dim frameLineList As New List(Of XYZ)
        ' Filled from the return value of Delete: the floor's own Id plus the Ids of every element
        ' deleted along with it, which include its sketch model lines.
        Dim delFrameIdList As ICollection(Of ElementId)

        ' 床を一旦削除し、従属する要素のIDを取得する
        Dim subTransaction As New SubTransaction(revitDocument)
        ' A SubTransaction can only start inside an already open Transaction, so the caller must
        ' provide one.
        subTransaction.Start()
        ' Deleting is used only to discover which elements depend on the floor; the rollback on
        ' the next step restores both the floor and those elements.
        delFrameIdList = revitDocument.Delete(floorData.Id)
        '一旦Rollbackして、削除を元に戻す
        subTransaction.RollBack()

        ' フレームラインのモデルラインを抽出
        Dim frameLines As List(Of ModelLine) = delFrameIdList.Select(Function(frameId) revitDocument.GetElement(frameId)).OfType(Of ModelLine).ToList

        ' 直線以外を除外
        frameLines.RemoveAll(Function(cutFLMLine) Not cutFLMLine.GeometryCurve.GetType().FullName.Equals("Autodesk.Revit.DB.Line"))

        ' 2本以下なら終了
        If frameLines.Count <= 2 Then
            ' Curved edges were removed just above, so a floor whose outline has two or fewer
            ' straight edges yields an empty list.
            Return frameLineList
        End If

        ' 最初のモデルラインを基点に、接続する線を順にたどる
        Dim frameLinePointList As New List(Of XYZ) From {frameLines.Item(0).GeometryCurve.GetEndPoint(0), frameLines.Item(0).GeometryCurve.GetEndPoint(1)}
        Dim candidateIdList As List(Of ElementId) = frameLines.Select(Function(x) x.Id).ToList
        Dim usedIdList As New List(Of ElementId) From {frameLines.Item(0).Id}
        Dim indexFrameLine As ModelLine = frameLines.Item(0)

        ' Each pass follows the current line's end 1 to an adjoining candidate line that has not
        ' been used yet, appends that line's far endpoint and makes it current. For a square with
        ' edges A(0,0)-(1,0), B(1,0)-(1,1), C(1,1)-(0,1) and D(0,1)-(0,0), the points become
        ' (0,0), (1,0), (1,1), (0,1), (0,0), and the repeated start point is then dropped.
        Do
            ' 終点側に接続する未処理の線
            Dim frameLineIdList As List(Of ElementId) = indexFrameLine.GetAdjoinedCurveElements(1).Where(Function(frameLineId) candidateIdList.Contains(frameLineId) AndAlso Not usedIdList.Contains(frameLineId)).ToList
            If frameLineIdList.Count = 0 Then
                ' ないなら終了
                Exit Do
            End If
            For Each frameLineId As ElementId In frameLineIdList
                ' 次の処理対象の線を取得
                Dim checkIndexFrameLine As ModelLine = frameLines.Find(Function(mline) mline.Id.Equals(frameLineId))
                For i = 0 To 1
                    ' 現在の線に接続している端点を調べ、反対側の端点を追加する
                    If checkIndexFrameLine.GetAdjoinedCurveElements(i).Any(Function(frameId) frameId.Equals(indexFrameLine.Id)) Then
                        ' Turns the end that touches the current line into the opposite end: 0
                        ' becomes 1 and 1 becomes 0.
                        Dim index As Integer = (i + 1) Mod 2
                        frameLinePointList.Add(checkIndexFrameLine.GeometryCurve.GetEndPoint(index))
                        indexFrameLine = checkIndexFrameLine
                        usedIdList.Add(checkIndexFrameLine.Id)
                        ' Only the first matching neighbour is taken; the Do loop then restarts
                        ' from the newly chosen line.
                        Continue Do
                    End If
                Next
            Next
        Loop

        ' 最後の点（始点と重複）を除く
        frameLinePointList.RemoveAt(frameLinePointList.Count - 1)

        ' 床上面へ投影
        For Each vec As XYZ In frameLinePointList
            ' Projects each point vertically onto the floor's top face; if the projection returns
            ' Nothing, the unprojected point is kept.
            Dim frameLineVec As XYZ = floorData.GetVerticalProjectionPoint(vec, FloorFace.Top)
            frameLineList.Add(If(frameLineVec IsNot Nothing, frameLineVec, vec))
        Next

        Return frameLineList
    End Function

    Private Sub OnActivated(sender As Object, e As EventArgs) Handles Me.Activated
        ' True only on the first activation after OnLoad, which stored this same marker in Tag.
        If Me.Tag.ToString = EncodedStringTable.DecodeText008() Then
            Me.BringToFront()
            Me.Refresh()
            ' Replaces the marker so that re-activation, for example after a message box closes,
            ' does not run the work again; Tag stays non-empty, so closing is still blocked.
            Me.Tag = EncodedStringTable.DecodeText009()

            Me.Text = Commons.YearFolderName

            ' 進捗データ初期化
            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            ' With Maximum at 0, the bar shows no progress until later code sets the range.
            Me.Guage.Maximum = 0

            Me.GuageLbl.Text = ""
            Me.GuageLbl2.Text = ""

            '配筋作成処理を起動
            Dim result As DialogResult = DialogResult.OK
            ' ReadSettings runs the whole build synchronously on the UI thread, so the dialog
            ' stays open until it returns.
            If ReadSettings() = False Then result = DialogResult.Abort

            Me.GuageLbl2.Text = ""
            Me.GuageLbl.Text = ""
            ' Tag must be empty before the result ends the dialog, because FormClosing cancels
            ' every close while Tag holds text.
            Me.Tag = ""

            ' Assigning DialogResult on a modal form closes it and returns this value to the
            ' caller of ShowDialog.
            Me.DialogResult = result
        End If
    End Sub

    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any non-empty Tag, whether the load marker or the in-progress value, cancels the close,
        ' including one started by the user.
        If Me.Tag.ToString <> "" Then
            e.Cancel = True
        End If
    End Sub

    Private Sub OnLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' Marker that OnActivated checks to decide whether to start the work.
        Me.Tag = EncodedStringTable.DecodeText008()
        Me.GuageLbl.Text = ""
        Me.Guage.Minimum = 0
        Me.Guage.Value = 0
        Me.Guage.Maximum = 0
        Me.Guage.Style = ProgressBarStyle.Blocks

        Me.GuageLbl2.Text = ""
        Me.GuageLbl2.Visible = False

        ' Preset so that the form reports Abort unless OnActivated finishes and overwrites this
        ' value.
        Me.DialogResult = DialogResult.Abort
    End Sub

    '登録情報取得
    Private Function ReadSettings() As Boolean

        ' Stored settings are read only when SystemType is 3; otherwise these Integer fields keep
        ' the values they already hold, which is 0 on a new form.
        If GlobalClass.SystemType = 3 Then

            ' GetSetting reads a per-user value under the application name YearFolderName and
            ' falls back to the given default; CInt throws if the stored text is not numeric.
            ColumnCoverDistance = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey01(), EncodedStringTable.DecodeSettingDefault01()))
            BeamCoverDistance = 50
            PitchZ = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey02(), EncodedStringTable.DecodeSettingDefault01()))
            DepthA = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey03(), EncodedStringTable.DecodeSettingDefault02()))
            DepthB = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey04(), EncodedStringTable.DecodeSettingDefault01()))
            DepthC = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey05(), EncodedStringTable.DecodeSettingDefault01()))
            AltCoverA = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey06(), EncodedStringTable.DecodeSettingDefault02()))
            AltCoverB = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey07(), EncodedStringTable.DecodeSettingDefault01()))
            AltCoverC = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey08(), EncodedStringTable.DecodeSettingDefault01()))
            AltCoverD = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey09(), EncodedStringTable.DecodeSettingDefault01()))
            LeftHookLength = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey10(), EncodedStringTable.DecodeSettingDefault03()))
            BarSetIndex = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey11(), EncodedStringTable.DecodeSettingDefault04()))
            LeftSpacing = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey12(), EncodedStringTable.DecodeSettingDefault03()))
            RightSpacing = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey13(), EncodedStringTable.DecodeSettingDefault03()))
            _pendingCount = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey14(), EncodedStringTable.DecodeSettingDefault05()))
            DepthLimit = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey15(), EncodedStringTable.DecodeSettingDefault06()))
            LeftStep = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey16(), EncodedStringTable.DecodeSettingDefault03()))
            RightStep = CInt(GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeSettingSection(), EncodedStringTable.DecodeSettingKey17(), EncodedStringTable.DecodeSettingDefault03()))

            ColumnCoverDistance = 10
            BeamCoverDistance = 10
            PitchZ = 10
            DepthA = 10
            DepthB = 10
            DepthC = 10
            AltCoverA = 10
            AltCoverB = 10
            AltCoverC = 10
            AltCoverD = 10
            LeftHookLength = 10
            BarSetIndex = 10
            LeftSpacing = 10
            RightSpacing = 10
            _pendingCount = 10
            DepthLimit = 10
            LeftStep = 10
            RightStep = 10

            ColumnCoverDistance = 0
            BeamCoverDistance = 0
            PitchZ = 0
            DepthA = 0
            DepthB = 0
            DepthC = 0
            AltCoverA = 0
            AltCoverB = 0
            AltCoverC = 0
            AltCoverD = 0
            LeftHookLength = 0
            BarSetIndex = 0
            LeftSpacing = 0
            RightSpacing = 0
            _pendingCount = 0
            DepthLimit = 0
            LeftStep = 0
            RightStep = 0

        End If


        ' Reset on each run, so a result from an earlier run cannot carry over when ReadLogFile
        ' returns False.
        RevitData.ConvFugoFlag = False
        '変換指示書ファイルの存在チェック
        If SIRCADReadlogFile.ReadLogFile() = True Then RevitData.ConvFugoFlag = True

        ' A fresh list for every run, created before CreateSharedParameters and the build step
        ' run.
        RevitData.ParamSetIds = New List(Of ElementId)

        '共有パラメータ作成
        CreateSharedParameters()

        '鉄筋かぶりタイプ取得
        LoadRebarCoverTypes()

        ' Only the build step is guarded: CreateSharedParameters and LoadRebarCoverTypes above can
        ' still throw out of this function.
        Try

            BuildBuzaiElements()

        Catch ex As Exception
            Dim i As String = ex.Message
            ' Any failure in the build step is shown to the user and then logged when QuavoniaFlag
            ' is 1; the exception is not rethrown.
            MessageBox.Show(EncodedStringTable.DecodeRestartMessage(), EncodedStringTable.DecodeText246())

            If SCNPCheck.QuavoniaFlag = 1 Then
                Call Convertlog.Log.WriteMessage(EncodedStringTable.DecodeStartErrorMessage())
                Call Convertlog.Log.WriteMessage(ex.Message.ToString)
            End If
        End Try
        ' Reached both after a successful build and after a failure has been reported, so
        ' OnActivated sets OK in either case.
        Return True

    End Function


End Class
