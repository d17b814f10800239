Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Security.Cryptography
Imports App.Resources

''' <summary>
''' The add-in's names and folders, its temporary work files, the tables read from its data files
''' (mapping table, part-name map, size table) and the section tables used by the conversion.
''' Everything is Shared, so there is one copy per process.
''' </summary>
Public Class Commons

#Region "名称・フォルダ"
    ''' <summary>Ribbon split-button name and message caption.</summary>
    Public Const AddinFolderName As String = "TALTANOR"
    ''' <summary>
    ''' Product and version name: captions, the Visual Basic settings AppName and the name of the
    ''' temporary work folders.
    ''' </summary>
    Public Const YearFolderName As String = "TALTANOR 2023"
    ''' <summary>Sub-folder of the roaming application data folder that holds the INI files.</summary>
    Public Const YearDataName As String = "TALTANOR2023"

    ''' <summary>Per-user INI folder, ending with the separator (set by DoSIRCAD.Do_TALTANOR).</summary>
    Public Shared BasePath As String = ""
    ''' <summary>The add-in's own folder, without a trailing separator (set by DoSIRCAD.Do_TALTANOR).</summary>
    Public Shared ExtraPath As String = ""
#End Region

#Region "変換状態"
    ''' <summary>
    ''' True while a mapped family was asked for but is missing from the document, so the original
    ''' family is used and the parameter names are written unmapped.
    ''' </summary>
    Public Shared MappingReady As Boolean = False
    ''' <summary>Angle limit in degrees, 0 to 90 (conversion option 58).</summary>
    Public Shared StatusCode As Integer = 0
    ''' <summary>Set when the Revit family check of the option read failed; the menu is then not reopened.</summary>
    Public Shared SizeTableLoaded As Boolean = False
#End Region

#Region "テーブル"
    ''' <summary>Size table rows in ascending MaxDiameter order (LoadSizeTable).</summary>
    Public Shared SizeRecords As New List(Of SizeRecord)
    ''' <summary>SIRCAD family name → Revit family, type and parameter names (LoadMappingTable).</summary>
    Public Shared MappingTable As New Dictionary(Of String, MappingTableStruct)
    ''' <summary>Material code → part (material) name (LoadPartNameMap).</summary>
    Public Shared PartNameMap As New Dictionary(Of String, String)

    ''' <summary>One row of the size table; GetSizeTableValues takes the first row with diam &lt;= MaxDiameter.</summary>
    Public Class SizeRecord
        Public MaxDiameter As Double
        Public Param0 As Double
        Public Param1 As Double
        Public Param2 As Double
        Public Param9 As Double
        Public Param10 As Double
    End Class

    ''' <summary>Type name of a mapped family, upper case.</summary>
    Public Class TnameRecord
        Public KNAM As String = ""
    End Class

    ''' <summary>One family of the mapping table.</summary>
    Public Class MappingTableStruct
        ''' <summary>Revit family name; empty keeps the SIRCAD name.</summary>
        Public FamilyName As String = ""
        Public Tnam1 As New TnameRecord
        ''' <summary>SIRCAD parameter name → comma-separated Revit parameter names ("" = none).</summary>
        Friend ReadOnly Params As New Dictionary(Of String, String)

        ''' <summary>
        ''' Comma-separated Revit parameter names for a SIRCAD parameter name; a name the table does
        ''' not list maps to itself.
        ''' </summary>
        Public ReadOnly Property ParamName(ByVal key As String) As String
            Get
                Dim value As String = Nothing
                If key IsNot Nothing AndAlso Params.TryGetValue(key, value) Then Return value
                Return key
            End Get
        End Property
    End Class
#End Region

#Region "断面・設定"
    ''' <summary>Thread settings of one host kind (MakeBuzaiForm.HostEntries: 0 column, 1/2 beams, 3 wall).</summary>
    Public Class ThreadSpec
        Public Check As Boolean
        Public Diameter As String = ""
        Public Pitch As Double
        Public Material As String = ""
    End Class

    ''' <summary>Angle (L) section with its root and toe radii.</summary>
    Public Class AngleSection
        Public LegA As Double
        Public LegB As Double
        Public Thickness As Double
        Public RootRadius As Double
        Public ToeRadius As Double
        ''' <summary>Size key, as VVV_TypeParam.FA_ID builds it: legs and thickness.</summary>
        Public ReadOnly Property FA As String
            Get
                Return MakeBuzaiForm.SectionKey(LegA, LegB, Thickness)
            End Get
        End Property
    End Class

    ''' <summary>Channel/H section with its root and toe radii.</summary>
    Public Class HSection
        Public Height As Double
        Public FlangeWidth As Double
        Public FlangeThickness As Double
        Public WebThickness As Double
        Public RootRadius As Double
        Public ToeRadius As Double
        ''' <summary>Size key, as VVV_TypeParam.FA_ID builds it: the four sizes in table order.</summary>
        Public ReadOnly Property FA As String
            Get
                Return MakeBuzaiForm.SectionKey(Height, FlangeWidth, FlangeThickness, WebThickness)
            End Get
        End Property
    End Class
#End Region

#Region "一時フォルダ"
    ''' <summary>Folder for the helper exchange files and the work folders (the user's temp folder).</summary>
    Public Shared Function GetTempDirectory() As String
        Return Path.GetTempPath()
    End Function

    ''' <summary>Work folder that DoSIRCAD.InitializeTempEnvironment fills, without a trailing separator.</summary>
    Private Shared Function WorkFolder() As String
        Return DoSIRCAD.tempFolder & YearFolderName & EncodedStringTable.WorkFolderSuffix()
    End Function

    ''' <summary>
    ''' Copies the user's INI files (mapping and settings templates) from BasePath into the work
    ''' folder, so the helper started next works on the same settings as the add-in. Missing
    ''' files are skipped.
    ''' </summary>
    Public Shared Sub CopyTemplateFiles()
        Dim destFolder As String = WorkFolder() & EncodedStringTable.DecodeAt1072Len2()
        For Each name As String In {EncodedStringTable.BaseIniFileName(), EncodedStringTable.ParamIniFileName()}
            Try
                If File.Exists(BasePath & name) Then File.Copy(BasePath & name, destFolder & name, True)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Removes the work folder and the settings folder that a run creates under the temp folder.
    ''' The temp folder itself and the exchange files stay (DoSIRCAD.FileDelete removes those).
    ''' </summary>
    Public Shared Sub CleanupTempFiles()
        If String.IsNullOrEmpty(DoSIRCAD.tempFolder) Then Return
        Dim folders As String() = {WorkFolder(),
                                   DoSIRCAD.tempFolder & EncodedStringTable.DecodeAt1072Len2() & YearFolderName}
        For Each folder As String In folders
            Try
                If Directory.Exists(folder) Then
                    DoSIRCAD.RemoveReadonlyAttribute(New DirectoryInfo(folder))
                    Directory.Delete(folder, True)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region

#Region "マッピングテーブル"
    ''' <summary>
    ''' Reads the mapping table (BasePath &amp; ParamIniFileName, encoding IniEncodingName). The first
    ''' line is a header. Each further line is
    '''   SIRCAD family, Revit family, Revit type, SIRCAD parameter, Revit parameter, Revit parameter...
    ''' Lines of one SIRCAD family accumulate parameters; its first line sets the Revit family and
    ''' type. An empty Revit parameter list marks the parameter as blank. Returns False, after a
    ''' message, when the file cannot be read.
    ''' </summary>
    Public Shared Function LoadMappingTable() As Boolean
        Dim table As New Dictionary(Of String, MappingTableStruct)
        Dim fileName As String = BasePath & EncodedStringTable.ParamIniFileName()
        Try
            Dim lines As String() = File.ReadAllLines(fileName, Encoding.GetEncoding(EncodedStringTable.IniEncodingName()))
            For i As Integer = 1 To lines.Length - 1
                Dim items As String() = lines(i).Split(","c).Select(Function(s) s.Trim()).ToArray()
                If items.Length < 2 OrElse items(0) = "" Then Continue For
                Dim entry As MappingTableStruct = Nothing
                If Not table.TryGetValue(items(0), entry) Then
                    entry = New MappingTableStruct With {.FamilyName = items(1)}
                    entry.Tnam1.KNAM = If(items.Length > 2 AndAlso items(2) <> "", items(2), items(1)).ToUpper()
                    table.Add(items(0), entry)
                End If
                If items.Length > 3 AndAlso items(3) <> "" Then
                    entry.Params(items(3)) = String.Join(",", items.Skip(4))
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("マッピングテーブルを読み込めません。" & vbCrLf & fileName, YearFolderName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        MappingTable = table
        MappingReady = False
        Return True
    End Function

    ''' <summary>Revit family for a SIRCAD family name; the name itself when it is not mapped.</summary>
    Public Shared Function MapFamilyName(ByVal name As String) As String
        Dim entry As MappingTableStruct = Nothing
        If name IsNot Nothing AndAlso MappingTable.TryGetValue(name, entry) AndAlso entry.FamilyName <> "" Then
            Return entry.FamilyName
        End If
        Return name
    End Function

    ''' <summary>
    ''' Comma-separated Revit parameter names of a SIRCAD parameter of a SIRCAD family; the
    ''' parameter name itself when the table does not map it, "" when it is mapped to nothing.
    ''' </summary>
    Public Shared Function MapParamName(ByVal familyName As String, ByVal paramName As String) As String
        Dim entry As MappingTableStruct = Nothing
        If familyName IsNot Nothing AndAlso MappingTable.TryGetValue(familyName, entry) Then
            Return entry.ParamName(paramName)
        End If
        Return paramName
    End Function

    ''' <summary>True when the table lists the parameter for the family with no Revit parameter.</summary>
    Public Shared Function IsParamBlank(ByVal familyName As String, ByVal paramName As String) As Boolean
        Dim entry As MappingTableStruct = Nothing
        Dim value As String = Nothing
        If familyName Is Nothing OrElse paramName Is Nothing Then Return False
        If Not MappingTable.TryGetValue(familyName, entry) Then Return False
        If Not entry.Params.TryGetValue(paramName, value) Then Return False
        Return value.Replace(",", "").Trim() = ""
    End Function
#End Region

#Region "部材名マップ・サイズテーブル"
    ''' <summary>
    ''' Replaces PartNameMap with the file's entries: one "material code,part name" a line
    ''' (encoding as the job's CSV files); lines without a comma are skipped. A missing or
    ''' unreadable file leaves the map empty.
    ''' </summary>
    Public Shared Sub LoadPartNameMap(ByVal path As String)
        Dim map As New Dictionary(Of String, String)
        Try
            If File.Exists(path) Then
                For Each line As String In File.ReadAllLines(path, Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))
                    Dim at As Integer = line.IndexOf(","c)
                    If at <= 0 Then Continue For
                    map(line.Substring(0, at).Trim()) = line.Substring(at + 1).Trim()
                Next
            End If
        Catch ex As Exception
        End Try
        PartNameMap = map
    End Sub

    ''' <summary>Loads the job's own part-name map when it exists; otherwise the current map stays.</summary>
    Public Shared Sub ReloadPartNameMap(ByVal path As String)
        If File.Exists(path) Then LoadPartNameMap(path)
    End Sub

    ''' <summary>
    ''' Replaces SizeRecords with the file's rows "MaxDiameter,Param0,Param1,Param2,Param9,Param10"
    ''' (invariant numbers), sorted by MaxDiameter. Lines that are not six numbers (a header) are
    ''' skipped; a missing file gives an empty table, so the callers' defaults apply.
    ''' </summary>
    Public Shared Sub LoadSizeTable(ByVal path As String)
        Dim records As New List(Of SizeRecord)
        Try
            If File.Exists(path) Then
                For Each line As String In File.ReadAllLines(path)
                    Dim items As String() = line.Split(","c)
                    If items.Length < 6 Then Continue For
                    Dim v(5) As Double
                    Dim ok As Boolean = True
                    For k As Integer = 0 To 5
                        If Not Double.TryParse(items(k).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(k)) Then ok = False
                    Next
                    If Not ok Then Continue For
                    records.Add(New SizeRecord With {.MaxDiameter = v(0), .Param0 = v(1), .Param1 = v(2), .Param2 = v(3), .Param9 = v(4), .Param10 = v(5)})
                Next
            End If
        Catch ex As Exception
        End Try
        SizeRecords = records.OrderBy(Function(r) r.MaxDiameter).ToList()
    End Sub
#End Region

#Region "ファミリ確認"
    ''' <summary>
    ''' Before a rebar conversion: every rebar family that MakeTekinForm loads (column, girder,
    ''' footing/pile) must be in the active document or its file must exist in the rebar family
    ''' folder. Lists the missing ones in a message and returns False.
    ''' </summary>
    Public Shared Function CheckRevitFamilies() As Boolean
        Dim folder As String = If(RevitData.IsRevitOneBox, EncodedStringTable.DecodeText181(), EncodedStringTable.DecodeText183()) & (2023).ToString()
        Dim families As String()() = {
            New String() {EncodedStringTable.DecodeText186(), folder & EncodedStringTable.DecodeText195()},
            New String() {EncodedStringTable.DecodeAt7630Len4(), folder & EncodedStringTable.DecodeText195()},
            New String() {EncodedStringTable.DecodeText180(), folder & EncodedStringTable.DecodeText182()}}
        Dim doc As Autodesk.Revit.DB.Document = Nothing
        Try
            doc = RevitData.RevitCommandData.Application.ActiveUIDocument.Document
        Catch ex As Exception
        End Try
        Dim missing As New List(Of String)
        For Each fam As String() In families
            Dim fileName As String = fam(1) & fam(0) & EncodedStringTable.DecodeText159()
            If doc IsNot Nothing AndAlso RevitUtils.GetFamily(doc, fam(0)) IsNot Nothing Then Continue For
            If File.Exists(fileName) Then Continue For
            missing.Add(EncodedStringTable.DecodeText161() & fam(0) & EncodedStringTable.DecodeSeparator() & fileName)
        Next
        If missing.Count = 0 Then Return True
        MessageBox.Show(String.Join(vbCrLf, missing), YearFolderName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function
#End Region

#Region "ID暗号化"
    ''' <summary>
    ''' Encrypts the challenge id for the licence program, which undoes it in BuildModeKey:
    ''' the id as hexadecimal text, UTF-8, TripleDES in its default mode (CBC, PKCS7) with the
    ''' launcher's key and IV, as Base64.
    ''' </summary>
    Public Shared Function EncryptId(ByVal id As Integer) As String
        Dim bytesKey As Byte() = Encoding.UTF8.GetBytes(CStr(Global.Licensing.StringTable.ReadTextAt1718()))
        Dim bytesIV As Byte() = Encoding.UTF8.GetBytes(CStr(Global.Licensing.StringTable.ReadTextAt666()))
        Dim data As Byte() = Encoding.UTF8.GetBytes(id.ToString("X", CultureInfo.InvariantCulture))
        Using tdes As New TripleDESCryptoServiceProvider
            Using ms As New MemoryStream
                Using cs As New CryptoStream(ms, tdes.CreateEncryptor(bytesKey, bytesIV), CryptoStreamMode.Write)
                    cs.Write(data, 0, data.Length)
                End Using
                Return System.Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
    End Function
#End Region

End Class
