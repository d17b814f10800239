Imports ALVINEX
Namespace Global.App.Resources
#Region "Hasp"
''' <summary>
''' Methods for working with HASP
''' </summary>
''' <remarks></remarks>
Friend Class LicenseManager
#Region "Declarations"
    ''' <summary>
    ''' Constant describing the low level transfer mode (byte level)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CodeFormatByteLevel As Short = 110

    ''' <summary>
    ''' Constant describing the protection mode for ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HaspFormatIdSpec As Short = 300

    ''' <summary>
    ''' Private structure to describe the data that we will read from the HASP
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure HaspCodeDataStructure
        ''' <summary>
        ''' The low level transfer mode (byte level)
        ''' </summary>
        ''' <remarks></remarks>
        Friend CodeFormat As Short

        ''' <summary>
        ''' Protection mode for ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend HaspFormat As Short

        ''' <summary>
        ''' NetHASP ID data
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserID As String

        ''' <summary>
        ''' User name
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserName As String

        ''' <summary>
        ''' Application ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppID As Integer

        ''' <summary>
        ''' Application version
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppVer As Short

        ''' <summary>
        ''' ID processing options
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionIDs() As Integer

        ''' <summary>
        ''' NetHASP validity
        ''' </summary>
        ''' <remarks></remarks>
        Friend ExpirationDate As DateTime

        ''' <summary>
        ''' Last application start count
        ''' </summary>
        ''' <remarks></remarks>
        Friend LastRunRev As Short

        ''' <summary>
        ''' License mode
        ''' </summary>
        ''' <remarks></remarks>
        Friend LicenseForm As Integer
    End Structure

    ''' <summary>
    ''' Private structure to describe the data that we will read from the HASP
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure HaspCodeData100Structure
        ''' <summary>
        ''' The low level transfer mode (byte level)
        ''' </summary>
        ''' <remarks></remarks>
        Friend CodeFormat As Short

        ''' <summary>
        ''' Protection mode for ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend HaspFormat As Short

        ''' <summary>
        ''' NetHASP ID data
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserID As String

        ''' <summary>
        ''' User name
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserName As String

        ''' <summary>
        ''' Application ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppID As Integer

        ''' <summary>
        ''' Application version
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppVer As Short

        ''' <summary>
        ''' ID processing options
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionIDs() As Integer

        ''' <summary>
        ''' NetHASP validity
        ''' </summary>
        ''' <remarks></remarks>
        Friend ExpirationDate As DateTime

        ''' <summary>
        ''' Last application start count
        ''' </summary>
        ''' <remarks></remarks>
        Friend LastRunRev As Short
    End Structure

    ''' <summary>
    ''' A private structure for storing information about an application
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure HaspCodeApplicationInfo
        ''' <summary>
        ''' Application ID by which it communicates with HASP
        ''' </summary>
        ''' <remarks></remarks>
        Friend ID As Long

        ''' <summary>
        ''' Application name
        ''' </summary>
        ''' <remarks></remarks>
        Friend Name As String

        ''' <summary>
        ''' Application version (major * 100 + minor)
        ''' </summary>
        ''' <remarks></remarks>
        Friend Version As Integer

        ''' <summary>
        ''' HASP structure API revision (for future application updates)
        ''' </summary>
        ''' <remarks></remarks>
        Friend Revision As Integer

        ''' <summary>
        ''' Exists an option
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionExist As Boolean

        ''' <summary>
        ''' Application directory (if undefined, Nothing)
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppPath As String
    End Structure

    ''' <summary>
    ''' The Byte structure of a low-level data representation for working with the Read operator files
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure CodeFileByteStructure
        ''' <summary>
        ''' HASP base format definition in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend HaspFormatByte() As Byte

        ''' <summary>
        ''' NetHASP ID data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserIDByte() As Byte

        ''' <summary>
        ''' User name data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserNameByte() As Byte

        ''' <summary>
        ''' Application ID in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppIDByte() As Byte

        ''' <summary>
        ''' Application version data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppVerByte() As Byte

        ''' <summary>
        ''' ID processing options in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionIDs() As CodeFileOptionsByteStructure

        ''' <summary>
        ''' Expiration date in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend ExpirationDateByte() As Byte

        ''' <summary>
        ''' Data of the last application launch count in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend LastRunRevByte() As Byte

        ''' <summary>
        ''' License mode in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend LicenseFormByte() As Byte
    End Structure

    ''' <summary>
    ''' Option ID structure
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure CodeFileOptionsByteStructure
        ''' <summary>
        ''' ID processing options in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionIDsByte() As Byte
    End Structure

    Friend Structure CodeFileByte100Structure
        ''' <summary>
        ''' HASP base format definition in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend HaspFormatByte() As Byte

        ''' <summary>
        ''' NetHASP ID data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserIDByte() As Byte

        ''' <summary>
        ''' User name data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend UserNameByte() As Byte

        ''' <summary>
        ''' Application ID in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppIDByte() As Byte

        ''' <summary>
        ''' Application version data in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend AppVerByte() As Byte

        ''' <summary>
        ''' ID processing options in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend OptionIDs() As CodeFileOptionsByteStructure

        ''' <summary>
        ''' Expiration date in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend ExpirationDateByte() As Byte

        ''' <summary>
        ''' Data of the last application launch count in bytes
        ''' </summary>
        ''' <remarks></remarks>
        Friend LastRunRevByte() As Byte
    End Structure

    ''' <summary>
    ''' Structure for storing information about the NetHASP application option
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure appOptionStructure
        ''' <summary>
        ''' Application options ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend appOptionID As Long

        ''' <summary>
        ''' Name of the application option
        ''' </summary>
        ''' <remarks></remarks>
        Friend appOptionName As String
    End Structure

    ''' <summary>
    ''' Set NetHASP protection mode
    ''' </summary>
    ''' <param name="HaspType"></param>
    ''' <remarks></remarks>
    Private Declare Sub SetHaspType Lib "Genuine.dll" (ByVal HaspType As Short)

    ''' <summary>
    ''' This call is used to log in an application to a HASP key.
    ''' </summary>
    ''' <param name="Code">Code used for the software to interact with the HASP hardware key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Declare Function HaspLogin Lib "Genuine.dll" (ByVal Code As Short) As Short

    ''' <summary>
    ''' Stops the work of the program with the key
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Declare Function HaspLogout Lib "Genuine.dll" () As Short

    ''' <summary>
    ''' Read HASP file
    ''' </summary>
    ''' <param name="FeatureData">Data obtained from the HASP protection key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Declare Function HaspRead Lib "Genuine.dll" (ByRef FeatureData As Byte) As Short

    ''' <summary>
    ''' NetHASP code file data structure
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CodeFileData As HaspCodeDataStructure

    ''' <summary>
    ''' NetHASP response data structure
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared HaspKeyData As HaspCodeDataStructure

    ''' <summary>
    ''' The path to the code file
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CodeFileFullPath As String

    ''' <summary>
    ''' List of options of the current application
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared AppOptions() As appOptionStructure

    ''' <summary>
    ''' The highest index of the option array in the code file
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared OptionsUpperIndex As Integer

    ''' <summary>
    ''' List of option IDs of the current application
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CurrentOptionIDs() As Long

    ''' <summary>
    ''' Info about current application
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CurrentAppInfo As HaspCodeApplicationInfo

    ''' <summary>
    ''' The user name in the code file
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared LicensedUserName As String

    ''' <summary>
    ''' Expiration date in the code file
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared LicenseExpirationDate As DateTime

    ''' <summary>
    ''' License mode in the code file
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CurrentLicenseForm As Integer
#End Region

#Region "Methods for working with HASP"

    ''' <summary>
    ''' Initialize data in the NetHASP code file
    ''' </summary>
    ''' <param name="CodeFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function LoadCodeFile(CodeFilePath As String) As Boolean
        Dim ClFormatReadData As Short
        Dim ReadStatus As Boolean = False
        Dim TmpData As New HaspCodeDataStructure
        ReadStatus = False
        If Not CodeFilePath = "" Then
            If My.Computer.FileSystem.FileExists(CodeFilePath) Then

                ' открываем двоичный файл на чтение
                Dim err As Boolean = False
                Dim BReadStream As New System.IO.FileStream(CodeFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim BReader As New System.IO.BinaryReader(BReadStream)
                Try

                    '  определяем формат данных
                    ClFormatReadData = BReader.ReadInt16()

                Catch tmp_exp As Exception
                    err = True
                Finally
                    '  закрываем файл
                    BReader.Close()
                    BReadStream.Close()
                End Try

                If Not err Then

                    Select Case ClFormatReadData
                        Case 100
                            If Not ReadCodeFile100(CodeFilePath, TmpData) Then Exit Function
                        Case 110
                            If Not ReadCodeFile110(CodeFilePath, TmpData) Then Exit Function
                    End Select

                    ReadStatus = True

                End If

            End If
        End If

        If ReadStatus Then CodeFileData = TmpData
        Return ReadStatus
    End Function

    ''' <summary>
    ''' Read the NetHASP structure. Always in protection mode for ID (H_ID_SPEC)
    ''' </summary>
    ''' <param name="NotReportError">Do not display error messages 
    ''' in case of HASP failure</param>
    ''' <param name="ErrorCode">Code of the error that occurred during the login to HASP</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadHaspKey(Optional ByVal NotReportError As Boolean = False, Optional ByRef ErrorCode As Short = 0) As Boolean
        '   ReadHaspFormat:
        '   Структура данных hardware protection key:
        '   Смещение  Количество байт   Описание
        '       0          2        Формат структуры данных, записанных в hardware protection key
        '       2          8        ID пользователя
        '      10         50        Имя пользователя
        '      60          4        ID приложения

        Dim ReadStatus As Boolean = False
        Const BufferLen As Short = 112
        Dim HaspType As Short = 1
        Dim ReturnStatus As Short
        Dim ReadResult As Short
        Dim Buffer(BufferLen - 1) As Byte

        ' Устанавливаем низкоуровневый формат чтения ключа
        SetHaspType(HaspType + 10)

        ' Подключаемся к ключу с нужным идентификатором
        ReturnStatus = HaspLogin(&H8001S)
        If ReturnStatus <> 0 Then
            ErrorCode = ReturnStatus
            GoTo Exit_Function
        End If

        ' Считываем закодированные данные из ключа
        ReadResult = HaspRead(Buffer(0))
        If ReadResult <> 0 Then
            ErrorCode = ReturnStatus
            GoTo CloseKey
        End If

        ' Переносим данные в структуру
        HaspKeyData.HaspFormat = BitConverter.ToInt16(Buffer, 0)
        HaspKeyData.UserID = Trim(System.Text.Encoding.Default.GetString(Buffer, 2, 8))
        HaspKeyData.UserName = Trim(System.Text.Encoding.Default.GetString(Buffer, 10, 50))
        HaspKeyData.AppID = BitConverter.ToInt32(Buffer, 60)

        ReadStatus = True

CloseKey:
        '   закрываем ключ
        HaspLogout()

Exit_Function:
        '   выходим из функции
        Return ReadStatus
    End Function

    ''' <summary>
    ''' Reading data from the NetHASP code file with version band (1.00)
    ''' </summary>
    ''' <param name="CodeFilePath"></param>
    ''' <param name="HaspCodeData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadCodeFile100(CodeFilePath As String, ByRef HaspCodeData As HaspCodeDataStructure) As Boolean
        Dim ReadStatus As Boolean = False

        Dim NetHASPFormat As Integer = 100
        Dim HaspCodeData100 As New HaspCodeData100Structure
        Dim CodeFileByte100 As New CodeFileByte100Structure
        Dim ErrStatus As Boolean
        Dim BufferLen As Short = 0

        Dim BufferByte() As Byte = Nothing   ' Буфер данных в виде массива
        Dim TmpByte() As Byte = Nothing   ' Temporary buffer to switch bytes
        ErrStatus = False

        ' Opening code file

        Dim BReadStream As New System.IO.FileStream(CodeFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BReader As New System.IO.BinaryReader(BReadStream)
        Try

            ' Definition of data structure format in the protection key file
            HaspCodeData100.CodeFormat = BReader.ReadInt16()

            ' Determination of the numbers of lines and dimensions of the arrays

            '  - Number of string containing the base format definition in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.HaspFormatByte(BufferLen)

            '  - Number of string containing a user ID in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.UserIDByte(BufferLen)

            '  - String number containing the username in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.UserNameByte(BufferLen)

            '  - Number of strings containing the Application ID in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.AppIDByte(BufferLen)

            '  - Number of strings containing the version of the application in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.AppVerByte(BufferLen)

            '  - Number of strings containing the ID card in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.OptionIDs(BufferLen)

            For i As Integer = 1 To CodeFileByte100.OptionIDs.Length - 1

                '  - Number of strings containing the option ID in bytes
                BufferLen = BReader.ReadInt16()

                ReDim CodeFileByte100.OptionIDs(i).OptionIDsByte(BufferLen)

            Next

            '  - Number of strings containing expiration date in bytes
            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.ExpirationDateByte(BufferLen)

            '  - String number containing the data of the last application launch count in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte100.LastRunRevByte(BufferLen)

            ReDim BufferByte(BReadStream.Length - BReadStream.Position + 1)

            BufferByte = BReader.ReadBytes(BufferByte.Length - 1)

        Catch tmp_exp As Exception
            ErrStatus = True
        Finally
            '  Closing code file
            BReader.Close()
            BReadStream.Close()
        End Try

        If ErrStatus Then Exit Function

        ' Reading buffer

        ' если данные в формате 1.00, то разбиваем байты в массиве на двойные байты, чтобы взять только действительные данные
        If Not HaspCodeData100.CodeFormat = NetHASPFormat Then Exit Function

        ReDim TmpByte((BufferByte.Length - 1) / 2 - 1)
        Dim NumberByte As Integer = 0
        Dim NumberTmpByte As Integer = 0
        For NumberByte = UBound(BufferByte) - 1 To 0 Step -2
            TmpByte(NumberTmpByte) = BufferByte(NumberByte)
            NumberTmpByte = NumberTmpByte + 1

        Next NumberByte

        '' начинаем разбор
        Try

            NumberByte = 0

            For NumberTmpByte = 0 To UBound(CodeFileByte100.HaspFormatByte)
                CodeFileByte100.HaspFormatByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte100.UserIDByte)
                CodeFileByte100.UserIDByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte100.UserNameByte)
                CodeFileByte100.UserNameByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte100.AppIDByte)
                CodeFileByte100.AppIDByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte100.AppVerByte)
                CodeFileByte100.AppVerByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For i = 1 To UBound(CodeFileByte100.OptionIDs)
                For NumberTmpByte = 0 To UBound(CodeFileByte100.OptionIDs(i).OptionIDsByte)
                    CodeFileByte100.OptionIDs(i).OptionIDsByte(NumberTmpByte) = TmpByte(NumberByte)
                    NumberByte = NumberByte + 1
                Next NumberTmpByte
            Next i

            For NumberTmpByte = 0 To UBound(CodeFileByte100.ExpirationDateByte)
                CodeFileByte100.ExpirationDateByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte100.LastRunRevByte)
                CodeFileByte100.LastRunRevByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

        Catch tmp_exp As Exception
            ErrStatus = True
        End Try
        If ErrStatus Then Exit Function
        ' Определяем значения различных пунктов кода
        Try
            '  - Определение формата считывания данных. 

            HaspCodeData100.HaspFormat = CShort(Trim(System.Text.Encoding.Default.GetString(CodeFileByte100.HaspFormatByte)))

            '  - Определение ID пользователя

            HaspCodeData100.UserID = Trim(System.Text.Encoding.Default.GetString(CodeFileByte100.UserIDByte))

            '  - Определение имени пользователя

            HaspCodeData100.UserName = Trim(System.Text.Encoding.Default.GetString(CodeFileByte100.UserNameByte))

            '  - Определение ID приложения

            HaspCodeData100.AppID = System.Text.Encoding.Default.GetString(CodeFileByte100.AppIDByte)

            '  - Определение версии приложения

            HaspCodeData100.AppVer = System.Text.Encoding.Default.GetString(CodeFileByte100.AppVerByte)

            '  - Определение ID обработки опции

            ReDim HaspCodeData100.OptionIDs(UBound(CodeFileByte100.OptionIDs))
            For i = 1 To UBound(CodeFileByte100.OptionIDs)
                HaspCodeData100.OptionIDs(i) = System.Text.Encoding.Default.GetString(CodeFileByte100.OptionIDs(i).OptionIDsByte)
            Next i

            '  - Определение даты истечения

            HaspCodeData100.ExpirationDate = System.Text.Encoding.Default.GetString(CodeFileByte100.ExpirationDateByte)

            '  - Определение последней даты запуска

            HaspCodeData100.LastRunRev = System.Text.Encoding.Default.GetString(CodeFileByte100.LastRunRevByte)

        Catch tmp_exp As Exception
            ErrStatus = True
        End Try

        If ErrStatus Then Exit Function
        If Not HaspCodeData100.HaspFormat = HaspFormatIdSpec Then Exit Function

        HaspCodeData.CodeFormat = CodeFormatByteLevel
        HaspCodeData.HaspFormat = HaspCodeData100.HaspFormat
        HaspCodeData.UserID = HaspCodeData100.UserID
        HaspCodeData.UserName = HaspCodeData100.UserName
        HaspCodeData.AppID = HaspCodeData100.AppID
        HaspCodeData.AppVer = HaspCodeData100.AppVer
        HaspCodeData.OptionIDs = HaspCodeData100.OptionIDs
        HaspCodeData.ExpirationDate = HaspCodeData100.ExpirationDate
        HaspCodeData.LastRunRev = HaspCodeData100.LastRunRev
        HaspCodeData.LicenseForm = 0

        ReadStatus = True
Exit_Function:
        '   выходим из функции
        Return ReadStatus

    End Function

    ''' <summary>
    ''' Reading data from NetHASP code file with version band 1.10
    ''' </summary>
    ''' <param name="CodeFilePath">Path to the code file</param>
    ''' <param name="HaspCodeData">Data structure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadCodeFile110(CodeFilePath As String, ByRef HaspCodeData As HaspCodeDataStructure) As Boolean
        Dim ReadStatus As Boolean = False

        Const NetHASPFormat As Integer = 110
        Dim CodeFileByte As New CodeFileByteStructure
        Dim ErrStatus As Boolean
        Dim BufferLen As Short = 0

        Dim BufferByte() As Byte = Nothing   ' Буфер данных в виде массива
        Dim TmpByte() As Byte = Nothing   ' Temporary buffer to switch bytes
        ErrStatus = False

        ' Opening code file

        Dim BReadStream As New System.IO.FileStream(CodeFilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BReader As New System.IO.BinaryReader(BReadStream)
        Try

            ' Definition of data structure format in the protection key file

            HaspCodeData.CodeFormat = BReader.ReadInt16()

            ' Determination of the numbers of lines and dimensions of the arrays

            '  - Number of string containing the base format definition in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.HaspFormatByte(BufferLen)

            '  - Number of string containing a user ID in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.UserIDByte(BufferLen)

            '  - String number containing the username in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.UserNameByte(BufferLen)

            '  - Number of strings containing the Application ID in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.AppIDByte(BufferLen)

            '  - Number of strings containing the version of the application in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.AppVerByte(BufferLen)

            '  - Number of strings containing the ID card in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.OptionIDs(BufferLen)

            For i As Integer = 1 To CodeFileByte.OptionIDs.Length - 1

                '  - Number of strings containing the option ID in bytes
                BufferLen = BReader.ReadInt16()

                ReDim CodeFileByte.OptionIDs(i).OptionIDsByte(BufferLen)

            Next

            '  - Number of strings containing expiration date in bytes
            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.ExpirationDateByte(BufferLen)

            '  - String number containing the data of the last application launch count in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.LastRunRevByte(BufferLen)

            '  - Number of strings containing the license mode in bytes

            BufferLen = BReader.ReadInt16()

            ReDim CodeFileByte.LicenseFormByte(BufferLen)

            ReDim BufferByte(BReadStream.Length - BReadStream.Position + 1)

            BufferByte = BReader.ReadBytes(BufferByte.Length - 1)

        Catch tmp_exp As Exception

            ErrStatus = True

        Finally
            '  Closing code file

            BReader.Close()
            BReadStream.Close()

        End Try

        If ErrStatus Then Exit Function

        ' Reading buffer

        ' Isolating the valid bytes from the double bytes of the array
        If Not HaspCodeData.CodeFormat = NetHASPFormat Then Exit Function

        ReDim TmpByte((BufferByte.Length - 1) / 2 - 1)
        Dim NumberByte As Integer = 0
        Dim NumberTmpByte As Integer = 0
        For NumberByte = UBound(BufferByte) - 1 To 0 Step -2
            TmpByte(NumberTmpByte) = BufferByte(NumberByte)
            NumberTmpByte = NumberTmpByte + 1

        Next NumberByte

        '' begin parsing
        Try

            NumberByte = 0

            For NumberTmpByte = 0 To UBound(CodeFileByte.HaspFormatByte)
                CodeFileByte.HaspFormatByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.UserIDByte)
                CodeFileByte.UserIDByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.UserNameByte)
                CodeFileByte.UserNameByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.AppIDByte)
                CodeFileByte.AppIDByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.AppVerByte)
                CodeFileByte.AppVerByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For i = 1 To UBound(CodeFileByte.OptionIDs)
                For NumberTmpByte = 0 To UBound(CodeFileByte.OptionIDs(i).OptionIDsByte)
                    CodeFileByte.OptionIDs(i).OptionIDsByte(NumberTmpByte) = TmpByte(NumberByte)
                    NumberByte = NumberByte + 1
                Next NumberTmpByte
            Next i

            For NumberTmpByte = 0 To UBound(CodeFileByte.ExpirationDateByte)
                CodeFileByte.ExpirationDateByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.LastRunRevByte)
                CodeFileByte.LastRunRevByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

            For NumberTmpByte = 0 To UBound(CodeFileByte.LicenseFormByte)
                CodeFileByte.LicenseFormByte(NumberTmpByte) = TmpByte(NumberByte)
                NumberByte = NumberByte + 1
            Next NumberTmpByte

        Catch tmp_exp As Exception

            ErrStatus = True

        End Try

        If ErrStatus Then Exit Function

        ' Determining the values of various points of the code
        Try

            '  - Определение формата считывания данных.

            HaspCodeData.HaspFormat = CShort(Trim(System.Text.Encoding.Default.GetString(CodeFileByte.HaspFormatByte)))

            '  - Определение ID пользователя

            HaspCodeData.UserID = Trim(System.Text.Encoding.Default.GetString(CodeFileByte.UserIDByte))

            '  - Определение имени пользователя

            HaspCodeData.UserName = Trim(System.Text.Encoding.Default.GetString(CodeFileByte.UserNameByte))

            '  - Определение ID приложения

            HaspCodeData.AppID = System.Text.Encoding.Default.GetString(CodeFileByte.AppIDByte)

            '  - Определение версии приложения

            HaspCodeData.AppVer = System.Text.Encoding.Default.GetString(CodeFileByte.AppVerByte)

            '  - Определение ID обработки опции

            ReDim HaspCodeData.OptionIDs(UBound(CodeFileByte.OptionIDs))
            For i = 1 To UBound(CodeFileByte.OptionIDs)
                HaspCodeData.OptionIDs(i) = System.Text.Encoding.Default.GetString(CodeFileByte.OptionIDs(i).OptionIDsByte)
            Next i

            '  - Определение даты истечения

            HaspCodeData.ExpirationDate = System.Text.Encoding.Default.GetString(CodeFileByte.ExpirationDateByte)

            '  - Определение последней даты запуска

            HaspCodeData.LastRunRev = System.Text.Encoding.Default.GetString(CodeFileByte.LastRunRevByte)

            '  - Определение режима лицензии

            HaspCodeData.LicenseForm = CShort(System.Text.Encoding.Default.GetString(CodeFileByte.LicenseFormByte))

        Catch tmp_exp As Exception

            ErrStatus = True

        End Try

        If ErrStatus Then Exit Function
        If Not HaspCodeData.HaspFormat = HaspFormatIdSpec Then Exit Function

        ReadStatus = True

Exit_Function:
        '   выходим из функции
        Return ReadStatus

    End Function

    ''' <summary>
    ''' Setting the data of the current application
    ''' </summary>
    ''' <param name="AppID">Unique application ID</param>
    ''' <param name="AppName">Name of the application file</param>
    ''' <param name="VersionMajor">Major version of the application</param>
    ''' <param name="VersionMinor">Minor version of the application</param>
    ''' <param name="HIndex">Application revision</param>
    ''' <param name="HasOption">Exists an option</param>
    ''' <param name="AppPath">Path to the directory of the code file</param>
    ''' <returns>True при успешном задании данных</returns>
    ''' <remarks></remarks>
    Friend Shared Function InitializeAppInfo(AppID As Long, AppName As String, VersionMajor As Integer,
                         VersionMinor As Integer, HIndex As Integer, HasOption As Boolean,
                         AppPath As String) As Boolean
        InitializeAppInfo = True

        '   устанавливаем данные в структуре
        CurrentAppInfo.ID = AppID
        CurrentAppInfo.Name = AppName & EncodedStringTable.DecodeAt9848Len10() & Format(VersionMajor, "") & EncodedStringTable.DecodeAt74Len2() & Format(VersionMinor, EncodedStringTable.DecodeAt7630Len4())
        CurrentAppInfo.Version = VersionMajor * 100 + VersionMinor
        CurrentAppInfo.Revision = HIndex
        CurrentAppInfo.OptionExist = HasOption
        CurrentAppInfo.AppPath = AppPath

        '   записываем путь для чтения NetHASP кодового файла
        CodeFileFullPath = AppPath
        If Not Right(CodeFileFullPath, 1) = EncodedStringTable.DecodeAt1072Len2() Then CodeFileFullPath &= EncodedStringTable.DecodeAt1072Len2()

        CodeFileFullPath &= AppID & EncodedStringTable.DecodeAt9808Len10()

        OptionsUpperIndex = 0

        ReDim CurrentOptionIDs(OptionsUpperIndex)
        ReDim AppOptions(0)

    End Function

    ''' <summary>
    ''' Задание данных дополнительной опции приложения
    ''' </summary>
    ''' <param name="AddAppOptID">Application Option ID</param>
    ''' <param name="AddAppOptName">Name of additional application option</param>
    ''' <returns>True in case of successful data storage</returns>
    ''' <remarks></remarks>
    Friend Shared Function AddAppOption(AddAppOptID As Long, AddAppOptName As String) As Boolean
        AddAppOption = False

        '   проверяем наличие опции приложения с таким номером
        Dim i As Integer
        For i = 1 To AppOptions.Length - 1
            If AppOptions(i).appOptionID = AddAppOptID Then Exit Function
        Next i

        '   резервируем место для новой опции
        ReDim Preserve AppOptions(AppOptions.Length)

        '   задаем данные в новой опции
        AppOptions(AppOptions.Length - 1).appOptionID = AddAppOptID
        AppOptions(AppOptions.Length - 1).appOptionName = AddAppOptName

        '   успешное завершение
        Return True
    End Function

    ''' <summary>
    ''' Check HASP (define current application options)
    ''' </summary>
    ''' <param name="NotReportError">Do not display error messages 
    ''' in case of HASP failure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function ValidateLicense(Optional ByVal NotReportError As Boolean = False) As Boolean
        Dim CheckStatus As Boolean = False
        Dim ChecksPassed As Boolean
        Dim ErrorCode As Short = 0
        CheckStatus = False

        '   считываем закодированный файл
        If Not LoadCodeFile(CodeFileFullPath) Then
            If Not NotReportError Then MsgBox(EncodedStringTable.DecodeAt122Len2() & CurrentAppInfo.Name & EncodedStringTable.DecodeAt9642Len66(), MsgBoxStyle.Exclamation, CurrentAppInfo.Name)
            Exit Function
        End If

        '   получаем последнюю дату запуска
        CodeFileData.LastRunRev = GetSetting(EncodedStringTable.DecodeAt6080Len20(), CurrentAppInfo.Name, EncodedStringTable.DecodeAt9008Len4(), EncodedStringTable.К())

        '   читаем HASP структуру
        If Not ReadHaspKey(NotReportError, ErrorCode) Then
            If Not NotReportError Then
                If ErrorCode = 0 Then    'There is a problem in the data transfer line between the HASP protection key and software that runs the program
                    MsgBox(EncodedStringTable.DecodeAt122Len2() & CurrentAppInfo.Name & EncodedStringTable.DecodeAt8828Len68(), MsgBoxStyle.Exclamation, CurrentAppInfo.Name)
                Else
                    MsgBox(EncodedStringTable.DecodeAt8304Len18() & ErrorCode & EncodedStringTable.DecodeAt7032Len10() & CurrentAppInfo.Name & EncodedStringTable.DecodeAt8828Len68(), MsgBoxStyle.Exclamation, CurrentAppInfo.Name)
                End If
            End If
            Exit Function
        End If

        ChecksPassed = False
        Do
            '   проверяем ID пользователя запуска из файла и ключа
            If Not Trim(CodeFileData.UserID) = Trim(HaspKeyData.UserID) Then Exit Do

            '   проверяем имени пользователя запуска из файла и ключа
            If Not Trim(CodeFileData.UserName) = Trim(HaspKeyData.UserName) Then Exit Do

            '   проверяем ID привязки из файла и ключа
            If Not CodeFileData.AppID = HaspKeyData.AppID Then Exit Do

            '   проверяем номер текущего приложения и ID привязки из файла
            If Not CurrentAppInfo.ID = CodeFileData.AppID Then Exit Do

            '   проверяем номер текущего приложения и ID привязки из ключа hasp4
            If Not CurrentAppInfo.ID = HaspKeyData.AppID Then Exit Do

            '   проверяем версию приложения и привязки из файла
            If Not CurrentAppInfo.Version = CodeFileData.AppVer Then Exit Do

            '   определяем успешное прохождение проверок
            ChecksPassed = True
        Loop While False

        If Not ChecksPassed Then
            If Not NotReportError Then MsgBox(EncodedStringTable.DecodeAt122Len2() & CurrentAppInfo.Name & EncodedStringTable.DecodeAt7362Len94(), MsgBoxStyle.Exclamation, CurrentAppInfo.Name)

            Exit Function
        End If

        '   при успешной проверке сохраняем данные нового запуска в реестр
        CodeFileData.LastRunRev = CurrentAppInfo.Revision
        SaveSetting(EncodedStringTable.DecodeAt6080Len20(), CurrentAppInfo.Name, EncodedStringTable.DecodeAt9008Len4(), CStr(CodeFileData.LastRunRev))

        '   задаем текущие опции запуска приложения
        OptionsUpperIndex = UBound(CodeFileData.OptionIDs)
        ReDim CurrentOptionIDs(OptionsUpperIndex)
        For i As Integer = 1 To OptionsUpperIndex
            CurrentOptionIDs(i) = CodeFileData.OptionIDs(i)
        Next i

        '   задаем дополнительные данные
        LicensedUserName = Trim(CodeFileData.UserName)
        LicenseExpirationDate = CodeFileData.ExpirationDate
        CurrentLicenseForm = CodeFileData.LicenseForm

        '   проверка завершена успешно
        CheckStatus = True

        Return CheckStatus
    End Function

    ''' <summary>
    ''' Check HASP (see if the license manager is running)
    ''' </summary>
    ''' <param name="NotReportError">Do not display error messages 
    ''' in case of HASP failure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function IsLicenseActive(Optional ByVal NotReportError As Boolean = False) As Boolean
        IsLicenseActive = True
    End Function

    ''' <summary>
    ''' A function that checks the current application for the presence of additional options
    ''' </summary>
    ''' <param name="AddAppOption">Application Option number</param>
    ''' <returns>True, if the option specified by the program is enabled, otherwise it returns False</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsOptionEnabled(AddAppOption As Integer, Optional ByVal Error_Message As Boolean = False) As Boolean
        Dim QueueNumber As Integer

        '   проверяем наличие опции с таким номером
        For QueueNumber = OptionsUpperIndex To 1 Step -1
            If CurrentOptionIDs(QueueNumber) = AddAppOption Then Exit For
        Next QueueNumber

        IsOptionEnabled = QueueNumber > 0

        If Error_Message And Not IsOptionEnabled Then
            Dim AddAppOptionName As String = ""

            For QueueNumber = 1 To AppOptions.Length - 1
                If AppOptions(QueueNumber).appOptionID = AddAppOption Then
                    AddAppOptionName = AppOptions(QueueNumber).appOptionName
                    Exit For
                End If
            Next

            If AddAppOptionName = "" Then
                System.Windows.Forms.MessageBox.Show(EncodedStringTable.DecodeAt7470Len66(), CurrentAppInfo.Name, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Else
                System.Windows.Forms.MessageBox.Show(EncodedStringTable.DecodeAt6968Len32() & AddAppOptionName & EncodedStringTable.DecodeAt6752Len30(), CurrentAppInfo.Name, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End If

        End If

    End Function

#End Region

#Region "Functions to access data in this class"

    ''' <summary>
    ''' Getting the user name from the HASP file
    ''' </summary>
    ''' <returns>username</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetLicensedUser() As String
        GetLicensedUser = LicensedUserName
    End Function

    ''' <summary>
    ''' Get the expiration date of hasp from hasp file
    ''' </summary>
    ''' <returns>NetHASP expiration date</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetExpirationDate() As DateTime
        GetExpirationDate = LicenseExpirationDate
    End Function

    Friend Shared Function IsLicenseFormTwo() As Boolean
        Return CurrentLicenseForm = 2
    End Function

    Friend Shared Function IsLicenseFormFour() As Boolean
        Return CurrentLicenseForm = 4
    End Function

#End Region

End Class    '  HardwareKey
#End Region

End Namespace
