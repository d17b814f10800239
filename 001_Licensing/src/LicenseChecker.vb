''' <summary>
''' Verifies a license by checking a hardware protection key against an encoded license file, then
''' exposes the accepted values through shared fields. InitializeSession must run first: it fills
''' the session, builds the base license file path and creates the 1-based key and module arrays.
''' CheckLicense reads the key through ReadDongle and loads the file through LoadLicenseFile, which
''' picks ReadLicenseFileV1 or ReadLicenseFileV2 by the file's leading format code. It then compares
''' names and serial numbers, and on a match copies modules, customer name, date and kind into
''' shared fields. IsKeyRegistered, the getters and the type tests read only those fields, so they
''' report defaults until a CheckLicense call succeeds.
''' </summary>
Friend Class LicenseChecker
    '
    Friend Structure LicenseHeader
        ''' <summary>
        ''' Intermediate result of a format-100 file in ReadLicenseFileV1; every field except
        ''' FormatCode is parsed from text bytes and then remapped onto LicenseInfo.
        ''' </summary>
        Friend FormatCode As Int16
        Friend Marker As Int16
        Friend ProductName As String
        Friend ProductVersion As String
        Friend MaxUsers As Int32
        Friend Flags As Int16
        ''' <summary>
        ''' Index 0 stays unused; entries 1 to UBound hold one parsed number per module block.
        ''' </summary>
        Friend Modules() As Int32 'dynamic
        Friend IssueDate As Date
        Friend Revision As Int16
    End Structure
    '
    Friend Structure LicenseInfo
        ''' <summary>
        ''' Common shape for both file formats and for the key's data; ReadDongle fills only Marker,
        ''' ProductName, CustomerName and SerialNumber, while the file readers fill every field (V1
        ''' fixes UseCount at 0 and sets FormatCode to LicenseFormatV2).
        ''' </summary>
        Friend FormatCode As Int16
        Friend Marker As Int16
        Friend ProductName As String
        Friend CustomerName As String
        Friend SerialNumber As Int32
        Friend TypeFlags As Int16
        Friend Modules() As Int32 'dynamic
        Friend IssueDate As Date
        Friend LicenseType As Int16
        ''' <summary>
        ''' Copied into licenseKind by CheckLicense, which IsTypeTwo and IsTypeFour test.
        ''' </summary>
        Friend UseCount As Int32
    End Structure
    '
    Friend Structure DataBlock
        ''' <summary>
        ''' One variable-length module field; its upper bound comes from a size word in the file
        ''' header.
        ''' </summary>
        Friend Bytes() As Byte 'dynamic
    End Structure
    '
    Friend Structure RawLicenseBlocks
        ''' <summary>
        ''' Per-field byte buffers for a format-100 file; each gets an upper bound equal to the
        ''' Int16 size read from the header, so it holds size + 1 bytes, and they are filled in this
        ''' declaration order from the de-interleaved payload.
        ''' </summary>
        Friend MarkerBytes() As Byte 'dynamic
        Friend ProductNameBytes() As Byte 'dynamic
        Friend ProductVersionBytes() As Byte 'dynamic
        Friend MaxUsersBytes() As Byte 'dynamic
        Friend FlagsBytes() As Byte 'dynamic
        ''' <summary>
        ''' Element 0 is created but never filled; blocks 1 to UBound carry the module numbers.
        ''' </summary>
        Friend ModuleBlocks() As DataBlock 'dynamic
        Friend IssueDateBytes() As Byte 'dynamic
        Friend RevisionBytes() As Byte 'dynamic
    End Structure
    '
    Friend Structure RawLicenseBlocksV2
        ''' <summary>
        ''' Same scheme as RawLicenseBlocks for format 110, with customer name and serial fields, a
        ''' license type, and an extra trailing sequence field that becomes UseCount.
        ''' </summary>
        Friend MarkerBytes() As Byte 'dynamic
        Friend ProductNameBytes() As Byte 'dynamic
        Friend CustomerNameBytes() As Byte 'dynamic
        Friend SerialBytes() As Byte 'dynamic
        Friend TypeFlagBytes() As Byte 'dynamic
        Friend ModuleBlocks() As DataBlock 'dynamic
        Friend IssueDateBytes() As Byte 'dynamic
        Friend LicenseTypeBytes() As Byte 'dynamic
        Friend SequenceBytes() As Byte 'dynamic
    End Structure
    '
    Friend Structure ActiveSession
        ''' <summary>
        ''' Filled by InitializeSession; ApplicationTitle is the caption of the message boxes and
        ''' the registry section for the stored license type, and ProductCode must equal the file's
        ''' TypeFlags for CheckLicense to accept.
        ''' </summary>
        Friend SerialNumber As Long
        Friend ApplicationTitle As String
        Friend ProductCode As Integer
        Friend LicenseType As Integer
        Friend IsTrial As Boolean
        Friend RegistrationKey As String
    End Structure
    '
    Friend Structure KeyEntry
        ''' <summary>
        ''' KeyId is the lookup key for RegisterKey and IsKeyRegistered; KeyText is only placed into
        ''' a message by IsKeyRegistered.
        ''' </summary>
        Friend KeyId As Long
        Friend KeyText As String
    End Structure
    '
    Private Declare Function HaspLogin Lib "Genuine.dll" Alias "HaspLogin" (ByVal loginMode As Short) As Short
    Private Declare Function HaspLogout Lib "Genuine.dll" Alias "HaspLogout" () As Short
    Private Declare Function HaspRead Lib "Genuine.dll" Alias "HaspRead" (ByRef Buffer As Byte) As Short
    Private Declare Sub SetHaspType Lib "Genuine.dll" Alias "SetHaspType" (ByVal keyType As Short)
    '
    Private Const LicenseFormatV2 As Short = 110
    ''' <summary>
    ''' Marker value both file readers require after parsing before they report success.
    ''' </summary>
    Private Const DataFileType As Short = 300
    ''' <summary>
    ''' Replaced only by a successful LoadLicenseFile; CheckLicense then overwrites its LicenseType
    ''' from the registry and later from the session.
    ''' </summary>
    Private Shared fileLicense As LicenseInfo
    ''' <summary>
    ''' Filled field by field by ReadDongle only when a read succeeds, so values from an earlier
    ''' read remain after a failed one.
    ''' </summary>
    Private Shared dongleLicense As LicenseInfo
    ''' <summary>
    ''' Built by InitializeSession and possibly extended with the key's product name by
    ''' CheckLicense; that change persists for later calls.
    ''' </summary>
    Private Shared configPath As String
    ''' <summary>
    ''' 1-based list; element 0 is a placeholder created by InitializeSession, and RegisterKey
    ''' appends after it.
    ''' </summary>
    Private Shared keyEntries() As KeyEntry 'dynamic
    ''' <summary>
    ''' Upper bound of modules; 0 means no modules, which makes IsKeyRegistered return False for
    ''' every id.
    ''' </summary>
    Private Shared moduleCount As Integer
    ''' <summary>
    ''' Copy of fileLicense.Modules taken by CheckLicense, with index 0 unused.
    ''' </summary>
    Private Shared modules() As Long 'dynamic
    Private Shared session As ActiveSession
    ''' <summary>
    ''' These three are published by a successful CheckLicense and read by the getters and type
    ''' tests below.
    ''' </summary>
    Private Shared customerName As String
    Private Shared expiryDate As Date
    Private Shared licenseKind As Integer
    '
    Private Shared Function LoadLicenseFile(ByVal path As String) As Boolean
        Dim formatCode As Int16
        Dim loaded As Boolean
        Dim license As LicenseInfo
        loaded = False
        ' An empty path, a missing file or an unreadable first word leaves loaded False, so
        ' fileLicense keeps its previous value.
        If Not (path = "") Then
            If (My.Computer.FileSystem.FileExists(path)) Then
                Dim readFailed As Boolean = False
                ' The file is opened here only to peek at the leading Int16 format code and closed
                ' again; the chosen reader reopens it and reads from the start.
                Dim stream As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
                Dim reader As New IO.BinaryReader(stream)
                Try
                    formatCode = reader.ReadInt16
                Catch ex As Exception
                    readFailed = True
                Finally
                    reader.Close()
                    stream.Close()
                End Try
                If Not (readFailed) Then
                    ' 100 selects the older layout and 110 the newer one; a reader failure returns
                    ' False at once, before fileLicense is touched.
                    Select Case formatCode
                        Case 100
                            If Not (ReadLicenseFileV1(path, license)) Then Return False
                        Case 110
                            If Not (ReadLicenseFileV2(path, license)) Then Return False
                    End Select
                    loaded = True
                End If
            End If
        End If
        If (loaded) Then
            fileLicense = license
        End If
        LoadLicenseFile = loaded
    End Function
    '
    Private Shared Function ReadDongle(Optional ByVal silent As Boolean = False, Optional ByRef errorCode As Int16 = 0) As Boolean
        '
        ' read from protection key and create class variable with this
        '
        Dim result As Boolean = False
        Try
            '
            Call SetHaspType(1 + 10) 'set protection key type
            '
            Dim loginResult As Int16
            ' The key type is set before this login; a nonzero login result is handed back through
            ' errorCode and Exit Try skips both the read and the logout.
            loginResult = HaspLogin(CShort(&HFFFF8001)) 'login to protection key
            If (loginResult <> 0) Then
                errorCode = loginResult
                Exit Try
            End If
            '
            Dim buffer(111) As Byte
            Dim readResult As Int16
            ' The key writes into the 112-byte buffer (upper bound 111) passed through its first
            ' element; only bytes 0 to 63 are interpreted below.
            readResult = HaspRead(buffer(0)) 'read from protection key
            If (readResult = 0) Then
                '
                dongleLicense.Marker = BitConverter.ToInt16(buffer, 0)
                dongleLicense.ProductName = Trim(System.Text.Encoding.Default.GetString(buffer, 2, 8))
                dongleLicense.CustomerName = Trim(System.Text.Encoding.Default.GetString(buffer, 10, 50))
                dongleLicense.SerialNumber = BitConverter.ToInt32(buffer, 60)
                '
                result = True
            Else
                ' A failed read still reaches the logout below.
                errorCode = readResult
            End If
            '
            Call HaspLogout() 'logout from protection key
            '
        Catch ex As Exception
            ' When an exception is raised before any status code was stored, errorCode stays 0,
            ' which CheckLicense uses to choose its generic message over the coded one.
            If Not (silent) Then
                System.Windows.Forms.MessageBox.Show(ex.Message.ToString, session.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            result = False
        End Try
        '
        ReadDongle = result
        '
    End Function
    '
    Private Shared Function ReadLicenseFileV1(ByVal path As String, ByRef license As LicenseInfo) As Boolean
        '
        ' read from protection key file and create class variable with this
        '
        Dim result As Boolean = False 'local result
        '
        Dim expectedFormat As Integer = 100
        ' Works in three stages, each leaving result False on failure: read header sizes and
        ' payload, de-interleave the payload and slice it into raw fields, then parse each field's
        ' text into header and map it onto license, which is only assigned at the very end.
        Dim header As New LicenseHeader 'new class variable
        Dim raw As New RawLicenseBlocks 'new encrypted class variable
        Dim failed As Boolean
        Dim size As Int16 = 0
        Dim data() As Byte = Nothing
        Dim decoded() As Byte = Nothing
        failed = False 'result of file reading
        Dim pos As Integer
        Dim idx As Integer
        Dim blk As Integer
        '
        Dim stream As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
        Dim reader As New IO.BinaryReader(stream)
        '
        ' read from file
        '
        Try
            '
            With header
                ' After the format code the header holds one Int16 size per field in declaration
                ' order, the module count, one size per module, then the date and revision sizes;
                ' each ReDim makes size + 1 bytes, so a size of 7 gives an 8-byte field.
                .FormatCode = reader.ReadInt16 'Type
                size = reader.ReadInt16
                ReDim raw.MarkerBytes(size) 'MA1
                size = reader.ReadInt16
                ReDim raw.ProductNameBytes(size) 'MA2
                size = reader.ReadInt16
                ReDim raw.ProductVersionBytes(size) 'MA 3
                size = reader.ReadInt16
                ReDim raw.MaxUsersBytes(size) 'MA 4
                size = reader.ReadInt16
                ReDim raw.FlagsBytes(size) 'MA 5
                size = reader.ReadInt16
                ' A count of 3 creates blocks 0 to 3; only 1 to 3 read a size, so the header holds
                ' exactly count module sizes.
                ReDim raw.ModuleBlocks(size) 'SA
                For idx = 1 To raw.ModuleBlocks.Length - 1
                    size = reader.ReadInt16
                    ReDim raw.ModuleBlocks(idx).Bytes(size) 'SA
                Next idx
                size = reader.ReadInt16
                ReDim raw.IssueDateBytes(size) 'ED
                size = reader.ReadInt16
                ReDim raw.RevisionBytes(size) 'SL
            End With
            '
            ReDim data(stream.Length - stream.Position + 1)
            data = reader.ReadBytes(data.Length - 1)
            '
        Catch
            ' A truncated header ends up here, and Finally still closes both streams.
            failed = True
        Finally
            reader.Close()
            stream.Close()
        End Try
        '
        ' convert encrypted data into class variable with this
        '
        If Not (failed) Then
            ' Any format code other than 100 leaves result False.
            If (header.FormatCode = expectedFormat) Then
                '
                ' decrypt encrypted data
                '
                ReDim decoded(((data.Length - 1) / 2) - 1)
                '
                idx = 0 'pointer of encrypted fields
                For pos = UBound(data) - 1 To 0 Step -2
                    decoded(idx) = data(pos) 'fill encrypted fields with data; omit empty spaces
                    idx = idx + 1
                Next pos
                '
                ' copy encrypted fields to class variable with encrypted fields
                '
                Try
                    ' Slices decoded in order into the raw fields sized by the header; if the
                    ' header sizes add up to more than decoded holds, the index error is caught
                    ' and reading fails.
                    pos = 0
                    For idx = 0 To UBound(raw.MarkerBytes) 'MA 1
                        raw.MarkerBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.ProductNameBytes) 'MA 2
                        raw.ProductNameBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.ProductVersionBytes) 'MA 3
                        raw.ProductVersionBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.MaxUsersBytes) 'MA 4
                        raw.MaxUsersBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.FlagsBytes) 'MA 5
                        raw.FlagsBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    ' Block 0 is skipped, matching the header loop.
                    For blk = 1 To UBound(raw.ModuleBlocks) 'SA
                        For idx = 0 To UBound(raw.ModuleBlocks(blk).Bytes)
                            raw.ModuleBlocks(blk).Bytes(idx) = decoded(pos)
                            pos = pos + 1
                        Next idx
                    Next blk
                    For idx = 0 To UBound(raw.IssueDateBytes) 'Expire Date
                        raw.IssueDateBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.RevisionBytes) 'Serial Link No
                        raw.RevisionBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                Catch
                    failed = True
                End Try
                '
                ' copy decrypted variables to class variables
                '
                If Not (failed) Then
                    Try
                        With header
                            ' Every field is stored as text: marker, numbers and revision go
                            ' through CShort or CInt and the date through CDate, all using the
                            ' current culture, so unparseable text throws and sets failed.
                            .Marker = CShort(Trim(System.Text.Encoding.Default.GetString(raw.MarkerBytes))) 'Type of Data file
                            .ProductName = Trim(System.Text.Encoding.Default.GetString(raw.ProductNameBytes)) 'Main alpha key 1
                            .ProductVersion = Trim(System.Text.Encoding.Default.GetString(raw.ProductVersionBytes)) 'Main alpha key 2
                            .MaxUsers = CInt(System.Text.Encoding.Default.GetString(raw.MaxUsersBytes)) 'Main numeric key
                            .Flags = CShort(System.Text.Encoding.Default.GetString(raw.FlagsBytes)) 'Main special key
                            ' Modules gets the same upper bound as ModuleBlocks, with element 0
                            ' left at 0.
                            ReDim .Modules(UBound(raw.ModuleBlocks)) 'protection key
                            For idx = 1 To UBound(raw.ModuleBlocks) 'protection key
                                .Modules(idx) = CInt(System.Text.Encoding.Default.GetString(raw.ModuleBlocks(idx).Bytes)) 'protection key
                            Next idx
                            .IssueDate = CDate(System.Text.Encoding.Default.GetString(raw.IssueDateBytes)) 'expiration date
                            .Revision = CShort(System.Text.Encoding.Default.GetString(raw.RevisionBytes)) 'Serial Link No
                        End With
                    Catch
                        failed = True
                    End Try
                    If Not (failed) Then
                        ' A successful parse is accepted only if the marker equals DataFileType.
                        If (header.Marker = DataFileType) Then
                            '
                            ' convert file data to class variable
                            '
                            license.FormatCode = LicenseFormatV2
                            license.Marker = header.Marker 'Type
                            license.ProductName = header.ProductName 'main key alpha 1
                            license.CustomerName = header.ProductVersion 'main key alpha 2
                            license.SerialNumber = header.MaxUsers 'main key numeric
                            license.TypeFlags = header.Flags 'main key special key
                            license.Modules = header.Modules 'protection key
                            license.IssueDate = header.IssueDate 'expire date
                            license.LicenseType = header.Revision
                            license.UseCount = 0
                            '
                            result = True
                        End If
                    End If
                End If
            End If
        End If
        '
        ReadLicenseFileV1 = result
        '
    End Function
    '
    Private Shared Function ReadLicenseFileV2(ByVal path As String, ByRef license As LicenseInfo) As Boolean
        '
        ' read from protection key file and create class variable with this
        '
        Dim result As Boolean = False 'local result
        '
        Dim raw As New RawLicenseBlocksV2 'new encrypted class variable
        Dim failed As Boolean
        Dim size As Int16 = 0
        Dim data() As Byte = Nothing
        Dim decoded() As Byte = Nothing
        '
        failed = False 'result of file reading
        Dim pos As Integer
        Dim idx As Integer
        Dim blk As Integer
        '
        Dim stream As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
        Dim reader As New IO.BinaryReader(stream)
        '
        ' read from file
        '
        Try
            '
            With license
                ' Header sizes follow the V1 order with customer name and serial in place of
                ' version and max users, plus a third trailing size for the sequence field.
                .FormatCode = reader.ReadInt16 'Type
                size = reader.ReadInt16
                ReDim raw.MarkerBytes(size) 'MA1
                size = reader.ReadInt16
                ReDim raw.ProductNameBytes(size) 'MA2
                size = reader.ReadInt16
                ReDim raw.CustomerNameBytes(size) 'MA 3
                size = reader.ReadInt16
                ReDim raw.SerialBytes(size) 'MA 4
                size = reader.ReadInt16
                ReDim raw.TypeFlagBytes(size) 'MA 5
                size = reader.ReadInt16
                ReDim raw.ModuleBlocks(size) 'SA
                For idx = 1 To raw.ModuleBlocks.Length - 1
                    size = reader.ReadInt16
                    ReDim raw.ModuleBlocks(idx).Bytes(size) 'SA
                Next idx
                size = reader.ReadInt16
                ReDim raw.IssueDateBytes(size) 'ED
                size = reader.ReadInt16
                ReDim raw.LicenseTypeBytes(size) 'SL
                size = reader.ReadInt16
                ReDim raw.SequenceBytes(size) 'SL
            End With
            '
            ReDim data(stream.Length - stream.Position + 1)
            data = reader.ReadBytes(data.Length - 1)
            '
        Catch
            failed = True
        Finally
            reader.Close()
            stream.Close()
        End Try
        '
        ' convert encrypted data into class variable with this
        '
        If Not (failed) Then
            ' Only files whose leading code is LicenseFormatV2 are decoded.
            If (license.FormatCode = LicenseFormatV2) Then
                '
                ' decrypt encrypted data
                '
                ReDim decoded(((data.Length - 1) / 2) - 1)
                '
                idx = 0 'pointer of encrypted fields
                ' De-interleaves exactly as ReadLicenseFileV1 does.
                For pos = UBound(data) - 1 To 0 Step -2
                    decoded(idx) = data(pos) 'fill encrypted fields with data; omit empty spaces
                    idx = idx + 1
                Next pos
                '
                ' copy encrypted fields to class variable with encrypted fields
                '
                Try
                    ' The sequence field adds one more slice at the end, so the header sizes must
                    ' cover it too or the index error sets failed.
                    pos = 0
                    For idx = 0 To UBound(raw.MarkerBytes) 'ID
                        raw.MarkerBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.ProductNameBytes) 'IS
                        raw.ProductNameBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.CustomerNameBytes) 'AK
                        raw.CustomerNameBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.SerialBytes) 'NK
                        raw.SerialBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.TypeFlagBytes) 'SK
                        raw.TypeFlagBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For blk = 1 To UBound(raw.ModuleBlocks) 'PK
                        For idx = 0 To UBound(raw.ModuleBlocks(blk).Bytes)
                            raw.ModuleBlocks(blk).Bytes(idx) = decoded(pos)
                            pos = pos + 1
                        Next idx
                    Next blk
                    For idx = 0 To UBound(raw.IssueDateBytes)
                        raw.IssueDateBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.LicenseTypeBytes) 'PM
                        raw.LicenseTypeBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                    For idx = 0 To UBound(raw.SequenceBytes) 'PD
                        raw.SequenceBytes(idx) = decoded(pos)
                        pos = pos + 1
                    Next idx
                Catch
                    failed = True
                End Try
                '
                ' copy decrypted variables to class variables
                '
                If Not (failed) Then
                    Try
                        ' Text parsing as in ReadLicenseFileV1; UseCount goes through CShort, so
                        ' sequence text outside the Int16 range throws even though the field is
                        ' Int32.
                        license.Marker = CShort(Trim(System.Text.Encoding.Default.GetString(raw.MarkerBytes))) 'Type of Data file
                        license.ProductName = Trim(System.Text.Encoding.Default.GetString(raw.ProductNameBytes)) 'Main alpha key 1
                        license.CustomerName = Trim(System.Text.Encoding.Default.GetString(raw.CustomerNameBytes)) 'Main alpha key 2
                        license.SerialNumber = CInt(System.Text.Encoding.Default.GetString(raw.SerialBytes)) 'Main numeric key
                        license.TypeFlags = CShort(System.Text.Encoding.Default.GetString(raw.TypeFlagBytes)) 'Main special key
                        ReDim license.Modules(UBound(raw.ModuleBlocks)) 'protection key
                        For idx = 1 To UBound(raw.ModuleBlocks) 'protection key
                            license.Modules(idx) = CInt(System.Text.Encoding.Default.GetString(raw.ModuleBlocks(idx).Bytes)) 'protection key
                        Next idx
                        license.IssueDate = CDate(System.Text.Encoding.Default.GetString(raw.IssueDateBytes)) 'expiration date
                        license.LicenseType = CShort(System.Text.Encoding.Default.GetString(raw.LicenseTypeBytes)) 'Serial Link No
                        license.UseCount = CShort(System.Text.Encoding.Default.GetString(raw.SequenceBytes))
                    Catch
                        failed = True
                    End Try
                    '
                    ' convert file data to class variable
                    '
                    If Not (failed) Then
                        ' A different marker returns False with license already filled.
                        If (license.Marker = DataFileType) Then
                            result = True
                        End If
                    End If
                End If
            End If
        End If
        '
        ReadLicenseFileV2 = result
        '
    End Function
    '
    Friend Shared Function InitializeSession(ByVal serialNumber As Long, ByVal title As String, ByVal major As Integer, ByVal minor As Integer, ByVal licenseType As Integer, ByVal isTrial As Boolean, ByVal configFolder As String) As Boolean
        '
        ' initialize module
        '
        Dim result As Boolean
        ' Always returns True; it resets shared state and must run before CheckLicense,
        ' RegisterKey or IsKeyRegistered, which use the arrays it creates.
        Dim initialized As Boolean = True
        '
        session.SerialNumber = serialNumber
        ' The title is both message caption and registry section for the saved license type, so
        ' changing how it is built moves that setting.
        session.ApplicationTitle = title & StringTable.ReadTextAt1540() & Format(major, "") & StringTable.ReadTextAt318() & Format(minor, StringTable.ReadTextAt1766())
        ' Combines the version parts, e.g. major 3 and minor 7 give 307; CheckLicense requires
        ' this to equal the file's TypeFlags.
        session.ProductCode = (major * 100) + minor
        session.LicenseType = licenseType
        session.IsTrial = isTrial
        session.RegistrationKey = configFolder
        '
        configPath = configFolder 'create configuration file name
        ' Adds the separator only when missing, then appends the serial number and a fixed suffix
        ' to form the license file name.
        If Not (Right(configPath, 1) = StringTable.ReadTextAt132()) Then
            configPath = configPath & StringTable.ReadTextAt132()
        End If
        configPath = configPath & serialNumber & StringTable.ReadTextAt800()
        '
        moduleCount = 0
        ReDim modules(moduleCount)
        ReDim keyEntries(0)
        '
        result = initialized
        '
        InitializeSession = result
        '
    End Function
    '
    Friend Shared Function RegisterKey(ByVal keyId As Long, ByVal keyText As String) As Boolean
        '
        ' check key
        '
        Dim result As Boolean = False 'result
        ' Linear search of entries 1 to UBound; when nothing matches, the For loop leaves index at
        ' UBound + 1, which signals an append.
        Dim index As Integer
        'search in all customers
        For index = 1 To UBound(keyEntries)
            If keyEntries(index).KeyId = keyId Then
                Exit For
            End If
        Next index
        ' A duplicate id returns False and keeps the first text; right after InitializeSession
        ' UBound is 0, the loop is skipped, index is 1 and the entry lands at index 1.
        If (index > UBound(keyEntries)) Then
            '
            ReDim Preserve keyEntries(UBound(keyEntries) + 1)
            keyEntries(UBound(keyEntries)).KeyId = keyId
            keyEntries(UBound(keyEntries)).KeyText = keyText
            result = True
            '
        End If
        '
        RegisterKey = result
        '
    End Function
    '
    Friend Shared Function CheckLicense(Optional ByVal silent As Boolean = False) As Boolean
        Dim result As Boolean
        Dim valid As Boolean = False
        Dim matched As Boolean
        Dim errorCode As Int16 = 0
        '
        valid = False 'initialize result domain
        '
        If Not (ReadDongle(silent, errorCode)) Then
            If Not (silent) Then
                If (errorCode = 0) Then
                    MsgBox(StringTable.ReadTextAt32() & session.ApplicationTitle & StringTable.ReadTextAt340(), MsgBoxStyle.Exclamation, session.ApplicationTitle)
                Else
                    MsgBox(StringTable.ReadTextAt114() & errorCode & StringTable.ReadTextAt1862() & session.ApplicationTitle & StringTable.ReadTextAt340(), MsgBoxStyle.Exclamation, session.ApplicationTitle)
                End If
            End If
        Else
            ' If a file exists whose name is the base path plus a separator string and the key's
            ' product name, configPath switches to it; being shared, the longer path stays for
            ' later calls.
            If (Dir(configPath & StringTable.ReadTextAt318() & Trim(dongleLicense.ProductName), FileAttribute.Normal) <> "") Then
                configPath = configPath & StringTable.ReadTextAt318() & Trim(dongleLicense.ProductName)
            End If
            If Not (LoadLicenseFile(configPath)) Then
                If Not (silent) Then
                    MsgBox(StringTable.ReadTextAt32() & session.ApplicationTitle & StringTable.ReadTextAt1136(), MsgBoxStyle.Exclamation, session.ApplicationTitle)
                End If
            Else
                ' LicenseType is first read from the registry under the application title with a
                ' fixed default, and is overwritten by the session value on a match.
                fileLicense.LicenseType = CShort(GetSetting(StringTable.ReadTextAt1212(), session.ApplicationTitle, StringTable.ReadTextAt1100(), StringTable.ReadTextAt4()))
                matched = False
                ' Every check must pass: product and customer names equal after trimming, the same
                ' serial on file, key and session, and ProductCode equal to TypeFlags; a session
                ' serial of 1234 is rejected unless file and key both carry 1234.
                If (Trim(fileLicense.ProductName) = Trim(dongleLicense.ProductName)) Then
                    If (Trim(fileLicense.CustomerName) = Trim(dongleLicense.CustomerName)) Then
                        If (fileLicense.SerialNumber = dongleLicense.SerialNumber) Then
                            If (session.SerialNumber = fileLicense.SerialNumber) Then
                                If (session.SerialNumber = dongleLicense.SerialNumber) Then
                                    If (session.ProductCode = fileLicense.TypeFlags) Then
                                        matched = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                If Not (matched) Then
                    If Not (silent) Then
                        MsgBox(StringTable.ReadTextAt32() & session.ApplicationTitle & StringTable.ReadTextAt134(), MsgBoxStyle.Exclamation, session.ApplicationTitle)
                    End If
                Else
                    ' The session's license type replaces the file's and is saved to the registry,
                    ' where the GetSetting above reads it on the next call.
                    fileLicense.LicenseType = CShort(session.LicenseType)
                    SaveSetting(StringTable.ReadTextAt1212(), session.ApplicationTitle, StringTable.ReadTextAt1100(), CStr(fileLicense.LicenseType))
                    ' Modules are copied from index 1, keeping index 0 unused; moduleCount becomes
                    ' the upper bound IsKeyRegistered walks down from.
                    moduleCount = UBound(fileLicense.Modules)
                    ReDim modules(moduleCount)
                    Dim index As Integer
                    For index = 1 To moduleCount
                        modules(index) = fileLicense.Modules(index)
                    Next index
                    customerName = Trim(fileLicense.CustomerName)
                    expiryDate = fileLicense.IssueDate
                    ' UseCount becomes licenseKind; format-100 files always supply 0.
                    licenseKind = fileLicense.UseCount
                    valid = True
                End If
            End If
        End If
        '
        result = valid
        CheckLicense = result
        '
    End Function
    '
    Friend Shared Function AllowAll(Optional ByVal silent As Boolean = False) As Boolean
        '
        Dim result As Boolean = True
        ' Returns True unconditionally and ignores silent, without any key or file check and
        ' without changing shared state.
        AllowAll = result
        '
    End Function
    '
    Friend Shared Function IsKeyRegistered(ByVal keyId As Integer, Optional ByVal showMessage As Boolean = False) As Boolean
        '
        ' check valid district; if result = true do return valid district
        '
        Dim index As Integer
        Dim keyText As String
        ' search in valid district list
        For index = moduleCount To 1 Step -1
            If modules(index) = keyId Then
                Exit For
            End If
        Next index
        'result
        IsKeyRegistered = index > 0
        ' The message path runs only when requested and the id is not licensed; it reads the
        ' function's own return value set just above.
        If (showMessage And Not (IsKeyRegistered)) Then
            'search in all customers for matching key
            keyText = ""
            ' Looks up text registered through RegisterKey for this id; without a matching entry
            ' the generic message is shown, otherwise the text is placed inside the other message.
            For index = 1 To (UBound(keyEntries))
                If keyEntries(index).KeyId = keyId Then
                    keyText = keyEntries(index).KeyText
                    Exit For
                End If
            Next index
            If (keyText = "") Then
                System.Windows.Forms.MessageBox.Show(StringTable.ReadTextAt810(), session.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                System.Windows.Forms.MessageBox.Show(StringTable.ReadTextAt1334() & keyText & StringTable.ReadTextAt682(), session.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        '
    End Function
    '
    Friend Shared Function GetCustomerName() As String
        ' Returns the trimmed customer name stored by the last successful CheckLicense, or the
        ' field's default before one succeeds.
        Dim name As String
        '
        ' alphaname2 protection key
        '
        name = customerName
        '
        GetCustomerName = name
        '
    End Function
    '
    Friend Shared Function GetExpiryDate() As Date
        ' Returns the file's IssueDate as stored by the last successful CheckLicense, or the
        ' default Date before that.
        Dim value As Date
        '
        ' dateexpire1 protection key
        '
        value = expiryDate
        '
        GetExpiryDate = value
        '
    End Function
    '
    Friend Shared Function IsTypeTwo() As Boolean
        ' True only when licenseKind, taken from the file's UseCount, is 2; always False after a
        ' format-100 file or before CheckLicense succeeds.
        Dim result As Boolean
        '
        ' return only if protection ID is type network
        '
        If (licenseKind = 2) Then
            result = True
        Else
            result = False
        End If
        '
        IsTypeTwo = result
        '
    End Function
    '
    Friend Shared Function IsTypeFour() As Boolean
        ' Same test as IsTypeTwo for the value 4.
        Dim result As Boolean
        If (licenseKind = 4) Then
            result = True
        Else
            result = False
        End If
        IsTypeFour = result
    End Function
End Class
