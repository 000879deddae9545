Imports XGCore.Enums
Imports System.Runtime.InteropServices

Public Class XGValidation

    ''' <summary>
    ''' Mirrors the Win32 SECURITY_ATTRIBUTES layout passed by reference to RegCreateKeyEx;
    ''' SetRegStr passes a default instance, so every field is zero.
    ''' </summary>
    Private Structure SecurityAttributes
        Dim nLength As Integer
        Dim lpSecuritytDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure
    ''' <summary>
    ''' Five blocks of five characters make the 25-character serial that UnpackSerialNumber accepts,
    ''' or 29 characters with four dashes; the decoding code uses literal 5s rather than these
    ''' constants.
    ''' </summary>
    Const intSNLength As Short = 5
    Const intSNBlocks As Short = 5
    ''' <summary>
    ''' Number of option slots per product in ExtentionStatus, and the number of flag characters
    ''' ExpandFlags reads.
    ''' </summary>
    Const intNoParameters As Short = 12
    ''' <summary>
    ''' Root key for every registry read and write in this class.
    ''' </summary>
    Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Const ERROR_SUCCESS As Short = 0
    Const STANDARD_RIGHTS_ALL = &H1F0000
    Const READ_CONTROL = &H20000
    Const STANDARD_RIGHTS_READ = (READ_CONTROL)
    Const REG_SZ As Short = 1
    Const KEY_QUERY_VALUE As Short = &H1
    Const KEY_SET_VALUE As Short = &H2
    Const KEY_CREATE_LINK As Short = &H20
    Const KEY_CREATE_SUB_KEY As Short = &H4
    Const KEY_ENUMERATE_SUB_KEYS As Short = &H8
    Const KEY_NOTIFY As Short = &H10
    Const SYNCHRONIZE As Integer = &H100000
    Const REG_OPTION_NON_VOLATILE As Short = 0
    ''' <summary>
    ''' SetRegStr opens keys with KEY_ALL_ACCESS and GetRegStr with KEY_READ.
    ''' </summary>
    Const KEY_ALL_ACCESS As Integer = &HF003F
    Const KEY_READ As Integer = &H20019
    ''' <summary>
    ''' Product table indexed 1 to 36: row 1 holds the one-character product ID (A-Z then 0-9) and
    ''' row 2 the product name; index 0 of each dimension is unused.
    ''' </summary>
    Private ReadOnly _systemName(2, 36) As String
    Private _xgSystemExt As String
    Private _companyNameLengthCheck As Integer
    Private _companyNameCharacterCheck As String
    Private _installByDate As Date
    Private _flags As String
    Private _regLocation1 As String
    Private _regLocation2 As String
    ''' <summary>
    ''' First holds the single base-36 trial digit from the serial (0 to 35), then
    ''' GetRegistrationDetails overwrites it with the days remaining until expiry.
    ''' </summary>
    Private _daysLeft As Long
    Private _expiryDate, _installDate As Date
    Private _xgProduct, _status, _userName, _userCompany As String
    Private _serialNumber As String
    Private _year As Integer
    Private _licenceNo As String
    Private _enabled As Boolean
    ''' <summary>
    ''' Captured once at construction, so install-by, expiry and days-left calculations are all
    ''' relative to this moment and not to the time of the call.
    ''' </summary>
    Private _date As Date = Now
    ''' <summary>
    ''' Zero-valued until CheckInstallerValues records a failure; nothing in this class resets it
    ''' between calls.
    ''' </summary>
    Private _globalError As ErrorTypes = CType(0, ErrorTypes)

    ''' <summary>
    ''' These are the ANSI (A-suffixed) registry entry points, so the value lengths passed in and
    ''' returned count single-byte characters.
    ''' </summary>
    Private Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SecurityAttributes, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Private Declare Function RegSetValueExstr Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDeired As Integer, ByRef phkResult As Integer) As Integer
    Private Declare Function RegQueryValueExStr Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal nKey As Integer, ByVal lpSubKey As String) As Integer

    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            _enabled = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal Value As String)
            _userName = Value
        End Set
    End Property

    Public Property UserCompany() As String
        Get
            Return _userCompany
        End Get
        Set(ByVal Value As String)
            _userCompany = Value
        End Set
    End Property
    ''' <summary>
    ''' A successful decode sets this to the serial as entered, trimmed.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            Return _serialNumber
        End Get
        Set(ByVal Value As String)
            _serialNumber = Value
        End Set
    End Property
    Public Property RegYear() As Integer
        Get
            Return _year
        End Get
        Set(ByVal Value As Integer)
            _year = Value
        End Set
    End Property
    Public Property LicenceNo() As String
        Get
            Return _licenceNo
        End Get
        Set(ByVal Value As String)
            _licenceNo = Value
        End Set
    End Property
    Public Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal Value As String)
            _status = Value
        End Set
    End Property
    Public Property XGProduct() As String
        Get
            Return _xgProduct
        End Get
        Set(ByVal Value As String)
            _xgProduct = Value
        End Set
    End Property
    ''' <summary>
    ''' Before GetRegistrationDetails this is the raw trial digit; afterwards it is the day count to
    ''' ExpiryDate, and negative once expired.
    ''' </summary>
    Public Property DaysLeft() As Long
        Get
            Return _daysLeft
        End Get
        Set(ByVal Value As Long)
            _daysLeft = Value
        End Set
    End Property
    ''' <summary>
    ''' Set only by GetRegistrationDetails: the install date plus the trial period, or 100 years
    ''' after construction when the trial digit is 0.
    ''' </summary>
    Public Property ExpiryDate() As Date
        Get
            Return _expiryDate
        End Get
        Set(ByVal Value As Date)
            _expiryDate = Value
        End Set
    End Property
    Public Property InstallDate() As Date
        Get
            Return _installDate
        End Get
        Set(ByVal Value As Date)
            _installDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Key names under HKLM\SOFTWARE that begin every registry path here; they must be set before
    ''' CheckIfRegistered.
    ''' </summary>
    Public Property RegLocation1() As String
        Get
            Return _regLocation1
        End Get
        Set(ByVal Value As String)
            _regLocation1 = Value
        End Set
    End Property
    Public Property RegLocation2() As String
        Get
            Return _regLocation2
        End Get
        Set(ByVal Value As String)
            _regLocation2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Eleven base-36 option characters from the decoded serial; ExpandFlags reads character i as
    ''' the choice for option slot i.
    ''' </summary>
    Public Property Flags() As String
        Get
            Return _flags
        End Get
        Set(ByVal Value As String)
            _flags = Value
        End Set
    End Property
    ''' <summary>
    ''' Built from two decoded digits and the decoded year; when the first digit is 0 it is instead
    ''' set 100 years after construction.
    ''' </summary>
    Public Property InstallByDate() As Date
        Get
            Return _installByDate
        End Get
        Set(ByVal Value As Date)
            _installByDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Company-name length embedded in the serial as one base-36 digit, so at most 35;
    ''' CheckInstallerValues compares it with the supplied name's length.
    ''' </summary>
    Public Property CompanyNameLengthCheck() As Integer
        Get
            Return _companyNameLengthCheck
        End Get
        Set(ByVal Value As Integer)
            _companyNameLengthCheck = Value
        End Set
    End Property
    ''' <summary>
    ''' Embedded check character that CheckInstallerValues compares with GetCheckLetter of the
    ''' supplied company name.
    ''' </summary>
    Public Property CompanyNameCharacterCheck() As String
        Get
            Return _companyNameCharacterCheck
        End Get
        Set(ByVal Value As String)
            _companyNameCharacterCheck = Value
        End Set
    End Property
    ''' <summary>
    ''' Last failure recorded by CheckInstallerValues.
    ''' </summary>
    Public ReadOnly Property ErrorType() As ErrorTypes
        Get
            Return _globalError
        End Get
    End Property


    ''' <summary>
    ''' Runs the full registry check, and any exception escaping CheckRegistration becomes False.
    ''' productName must equal a row-2 name in the product table, or the registry key name and the
    ''' decoded product will not line up.
    ''' </summary>
    Public Function CheckIfRegistered(ByRef productName As String) As Boolean
        Dim blnRegistered As Boolean = False
        Try
            blnRegistered = CheckRegistration(productName)
        Catch ex As Exception
        End Try

        Return blnRegistered
    End Function

    ''' <summary>
    ''' Validates installer input without touching the registry. The key must decode, then the
    ''' company name's length and its check letter must match the values DecodeSerialNumber stored.
    ''' Spaces become '#' before the check letter, and '#' (code 35) counts as 35-48 = -13; for
    ''' example "AB CD" gives 10+11-13+12+13 = 33, check letter "X". An undecodable key sets
    ''' InvalidSerialNumber and returns False.
    ''' </summary>
    Public Function CheckInstallerValues(ByVal productName As String, ByVal companyName As String, ByVal productKey As String) As Boolean
        Dim blnRegistered As Boolean = False

        blnRegistered = Not String.IsNullOrEmpty(DecodeSerialNumber(productKey, productName).Trim)

        If blnRegistered Then
            ' The length check comes first so the check-letter range 1 to length never runs past
            ' the end of the name.
            If companyName.Length <> CompanyNameLengthCheck Then
                _globalError = ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber
                Return False
            End If

            If GetCheckLetter(1, CompanyNameLengthCheck, companyName.Replace(" ", "#")) <> CompanyNameCharacterCheck Then
                _globalError = ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber
                Return False
            End If

            If _expiryDate > Date.Now Then
                _globalError = ErrorTypes.TrialPeriodHasExpired
                Return False
            End If
        Else
            _globalError = ErrorTypes.InvalidSerialNumber
        End If
        Return blnRegistered
    End Function

    ''' <summary>
    ''' Reads the product version of the named DLL as a relative path, so the result depends on the
    ''' process's current directory; a missing file throws FileNotFoundException.
    ''' </summary>
    Friend ReadOnly Property VersionNo() As String
        Get
            Dim fvi As FileVersionInfo
            fvi = FileVersionInfo.GetVersionInfo("XGLicencing.dll")

            Return fvi.ProductVersion.ToString.Trim
        End Get
    End Property

   
#Region " Convert Routines - Internal "

    ''' <summary>
    ''' Encoding counterpart of UnconvertChars. Character i is shifted up by convertInteger(i)
    ''' modulo intNo and written to slot convertInteger(i)+1, then slots 1 to 36 are read in order,
    ''' so each key value serves as both shift and destination. With keys 5, 2, 9 the input "683"
    ''' puts 6+5=11 "B" in slot 6, 8+2=10 "A" in slot 3 and 3+9=12 "C" in slot 10, read back as
    ''' "ABC". Keys must be distinct or characters overwrite each other.
    ''' </summary>
    Private Function ConvertChars(ByRef cstring As String, ByRef convertChar() As Char, ByRef convertInteger() As Integer, ByRef intNo As Integer) As String
        Dim i As Integer
        Dim nInt As Integer
        Dim constring As String = String.Empty
        Dim stringMax As Integer
        stringMax = cstring.Length
        ' Input longer than intNo+1 is rejected with a message box and an empty result.
        If stringMax > intNo + 1 Then
            MsgBox("Convert string is too long : " & Str(stringMax), MsgBoxStyle.Exclamation, "lorroRen Software Registration")
            Return constring
        End If
        ' initialise
        For i = 1 To intNo
            convertChar(i) = String.Empty
        Next i
        constring = String.Empty
        ' do transform
        For i = 1 To stringMax
            nInt = ConvertInTo036(cstring.Substring(i - 1, 1)) + convertInteger(i)
            ' Wraps sums past 35 back into 0..35; one subtraction is enough while both operands
            ' are below intNo.
            If nInt > intNo - 1 Then nInt = nInt - intNo

            ' Values 0-9 become digits and 10-35 become A-Z (10+55 is the code of "A").
            If nInt < 10 Then
                convertChar(convertInteger(i) + 1) = nInt.ToString.Trim
            Else
                convertChar(convertInteger(i) + 1) = Chr(nInt + 55)
            End If
        Next i
        ' extract as string
        For i = 1 To 36
            If convertChar(i) <> CChar(String.Empty) Then
                constring = constring & convertChar(i).ToString.Trim
            End If
        Next i

        Return constring
    End Function
#End Region

#Region " Serial Number Convert and Extend - Internal "

    ''' <summary>
    ''' Decodes a serial and, on success, fills the flag, product, year, licence, trial, install-by
    ''' and company-check fields. It returns them joined as
    ''' flags#length:check#a/b#days#product#year#licence. A failed check letter returns an empty
    ''' string and _status names which check failed. A key whose length is neither 25 nor 29, or any
    ''' other exception, also returns empty, because the blocks stay unset and the catch swallows
    ''' the error.
    ''' </summary>
    Public Function DecodeSerialNumber(ByRef snToDecode As String, ByRef productName As String) As String
        Dim convertInteger(36) As Integer
        Dim converterChar(36) As String
        Dim newString As String
        Dim uctransform(36, 2) As Integer

        Dim returnString As String = String.Empty


        Try
            ' Only these fields are cleared up front; _status, the install-by date and the company
            ' checks keep values from the previous decode until this one succeeds.
            _userName = String.Empty
            _flags = String.Empty
            _xgProduct = String.Empty
            _year = 0
            _licenceNo = String.Empty
            _serialNumber = String.Empty
            _daysLeft = 0

            ' Blank input returns here, before any of the fields below are set.
            If Trim(snToDecode) = String.Empty Then Return returnString


            ' define serial number
            Dim snBlocks(5) As String
            UnpackSerialNumber(snToDecode, snBlocks)
            ' define convert Integers defined by first letter of serial number - last electronic key
            GetConvertInteger(GetPattern(snBlocks(1).Substring(0, 1).Trim), convertInteger, 36)
            ' join string
            newString = snBlocks(1).Substring(1, 4).Trim
            ' The 21 payload characters are block 1 minus its key character (4), the first four of
            ' block 2 (4), all of block 3 (5), and the first four of blocks 4 and 5 (4 each); the
            ' fifth characters of blocks 2, 4 and 5 are check letters.
            newString = newString & snBlocks(2).Substring(0, 4).Trim
            newString = newString & snBlocks(3).Substring(0, 5).Trim
            newString = newString & snBlocks(4).Substring(0, 4).Trim
            newString = newString & snBlocks(5).Substring(0, 4).Trim
            ' check string
            If Trim(GetCheckLetter(1, 9, snBlocks(1).Substring(0, 1).Trim & newString.Trim)) <> snBlocks(2).Substring(4, 1).Trim Then
                _status = "INCORRECT 1"
                Return String.Empty
            End If
            If GetCheckLetter(10, 18, snBlocks(1).Substring(0, 1).Trim & newString.Trim).Trim <> snBlocks(4).Substring(4, 1).Trim Then
                _status = "INCORRECT 2"
                Return String.Empty
            End If
            If GetCheckLetter(19, 22, snBlocks(1).Substring(0, 1).Trim & newString.Trim).Trim <> snBlocks(5).Substring(4, 1).Trim Then
                _status = "INCORRECT 3"
                Return String.Empty
            End If
            ' unconvert string
            newString = UnconvertChars(newString.Trim, converterChar, convertInteger, 36, uctransform)

            ' Layout of the unconverted 21 characters: 0-10 flags, 11 company-name length, 12
            ' company-name check character, 13 high licence digit, 14 and 15 install-by date
            ' parts, 16 trial digit, 17 product ID, 18 years after 2000, 19-20 low licence digits.
            returnString = newString.Substring(0, 11)
            ' The returned string shows the check character as its base-36 value, while
            ' _companyNameCharacterCheck keeps the raw character.
            returnString = returnString & "#" & ConvertInTo036(newString.Substring(11, 1)) & ":" & ConvertInTo036(newString.Substring(12, 1))
            returnString = returnString & "#" & ConvertInTo036(newString.Substring(14, 1)) & "/" & ConvertInTo036(newString.Substring(15, 1))
            returnString = returnString & "#" & ConvertInTo036(newString.Substring(16, 1))
            returnString = returnString & "#" & GetSystemNameFromID(newString.Substring(17, 1))
            ' A year digit of 5 gives 2005; because it is one base-36 digit, the year ranges from
            ' 2000 to 2035.
            returnString = returnString & "#" & (ConvertInTo036(newString.Substring(18, 1)) + 2000)
            ' The licence number uses characters 13, 19 and 20, in that order, as three base-36
            ' digits.
            returnString = returnString & "#" & UnConvertLicenceNo(newString.Substring(13, 1) & newString.Substring(19, 2))

            _flags = newString.Substring(0, 11)
            _xgProduct = GetSystemNameFromID(newString.Substring(17, 1))
            _year = ConvertInTo036(newString.Substring(18, 1)) + 2000
            _licenceNo = UnConvertLicenceNo(newString.Substring(13, 1) & newString.Substring(19, 2))
            _serialNumber = snToDecode.Trim
            ' _status becomes the ';'-separated list of option labels that the flags select for
            ' the product the caller names, which IsLicensed then searches.
            _status = ExtentionStatus(productName, _flags)
            _daysLeft = ConvertInTo036(newString.Substring(16, 1))
            Dim i As Integer = ConvertInTo036(newString.Substring(14, 1))
            ' A first date part of 0 means no install-by limit, so the date is pushed 100 years
            ' past construction; otherwise CDate parses "a/b/year" using the current culture's
            ' day-month order.
            If i.ToString.Trim <> "0" Then
                _installByDate = CDate((ConvertInTo036(newString.Substring(14, 1))).ToString.Trim & "/" & ConvertInTo036(newString.Substring(15, 1)).ToString.Trim & "/" & _year)
            Else
                _installByDate = DateAdd(DateInterval.Year, CDbl(100), _date)
            End If
            _companyNameLengthCheck = ConvertInTo036(newString.Substring(11, 1))
            _companyNameCharacterCheck = newString.Substring(12, 1)
        Catch ex As Exception

        End Try
        Return returnString
    End Function

    ''' <summary>
    ''' Fills serialNo(1..5), leaving index 0 unused. A 25-character key is cut into five
    ''' 5-character blocks and a 29-character key is split on '-'. Any other length leaves the array
    ''' untouched, so the caller's Substring calls throw. In the dashed form each block is whatever
    ''' lies between dashes, and a block shorter than the caller reads throws there.
    ''' </summary>
    Private Shared Sub UnpackSerialNumber(ByRef snText As String, serialNo() As String)
        Select Case snText.Length - 25
            Case 0
                For i = 1 To 5
                    serialNo(i) = snText.Substring((i - 1) * 5, 5)
                Next i
            Case 4
                Dim tmpSN() As String = snText.Split("-"c)

                For i = 1 To 5
                    serialNo(i) = tmpSN(i - 1)
                Next i
        End Select

    End Sub
    ''' <summary>
    ''' Maps the serial's first character, case-insensitively, to a fixed 36-character string that
    ''' GetConvertInteger turns into shift-and-position keys; each letter and digit has its own
    ''' string. Any other character returns an empty string, which leaves every key at -1.
    ''' </summary>
    Private Function GetPattern(ByRef id As String) As String
        Select Case id.Trim.ToUpper
            Case "A"
                Return "IJ9XO0MTY1AKZ8VHQL6SBU753NC2R4PGWDEF"
            Case "B"
                Return "8I3VK0G2SW716ZNYQP4RT95HJXDOMAUBFELC"
            Case "C"
                Return "WLKD3GXPM0ZY9EAO86I4QVCFURB1TJ72SH5N"
            Case "D"
                Return "3QFOIW05128ZTBDAXRUK64VPGSNJY7C9EHML"
            Case "E"
                Return "3F9RN8J720UI65AMVQPZCHXBGKOLWEDY1TS4"
            Case "F"
                Return "Y40BGRFWMLVHU7A8D3NKCO562TZJQS1PX9IE"
            Case "G"
                Return "UG6LNIM4W5V1OH792JZ0ARETQDX3KSYCFB8P"
            Case "H"
                Return "YRMDX8ACP3GU241OI9KFQ5EZWLV7SBHTN06J"
            Case "I"
                Return "57AP1FLM8WKGQJR2IEB60NSO4VDZT9U3XYCH"
            Case "J"
                Return "8TKBCPGQDZL65370EF4WOY9NXHMV2AJUISR1"
            Case "K"
                Return "MKTI7P2CY69US5N41GJAD3LWRBQOXH8Z0FEV"
            Case "L"
                Return "H6WF0C8LOS42V37MIX9BRKNZTQJEGPUDYA51"
            Case "M"
                Return "EJ1H6SRTMAKN53Z0VCXW4O7UI82B9LDYGPFQ"
            Case "N"
                Return "7JOES8YXZ90RMGCL5QDH1VTP46B3AN2WFKIU"
            Case "O"
                Return "5EIHO1BU8FCY7KGTRD203AP4NML6QSVZWJ9X"
            Case "P"
                Return "0W29IO1TF8ACGY6S7PUMNB5RJLVKDZQ3XH4E"
            Case "Q"
                Return "98NLXMYVJS5TC74BK21AQOPIDZ63EUG0HRWF"
            Case "R"
                Return "RCDNXLE472O6TPHMF351ZKJ0IGQWSUV9AY8B"
            Case "S"
                Return "KQNLX7FETUA8MBC9062PHR41IY3ZSDWJGVO5"
            Case "T"
                Return "S7FRPCD96KTUE1N5M4GQZHI32BOVJ8AL0XWY"
            Case "U"
                Return "K9RSGB074VOW5J2UZAMD1NI3PCHQEF8YT6XL"
            Case "V"
                Return "MF5KIPA1DS9T6L0RBUZJ4W3YEG2C8QVX7NHO"
            Case "W"
                Return "ELGF4T5XI2SHO91MAY7RQVCN3ZJ0BWKP8UD6"
            Case "X"
                Return "92LBGQCVA1Y3OS5P0TE8ID6JHNKXZ7URF4WM"
            Case "Y"
                Return "4B0PS86Q5A97MCY2HXDL3JTUZKRGFOEINWV1"
            Case "Z"
                Return "7BTFZP13QLKN5EDJVXM2S846AOHCGRUI0WY9"
            Case "0"
                Return "TC74BK21AQOPIDZ63EUG0HRWF98NLXMYVJS5"
            Case "1"
                Return "6TPHMF351ZKJ0IGQWSUV9AY8BRCDNXLE472O"
            Case "2"
                Return "BC9062PHR41IY3ZSDWJGVO5KQNLX7FETUA8M"
            Case "3"
                Return "E1N5M4GQZHI32BOVJ8AL0XWYS7FRPCD96KTU"
            Case "4"
                Return "W5J2UZAMD1NI3PCHQEF8YT6XLK9RSGB074VO"
            Case "5"
                Return "L0RBUZJ4W3YEG2C8QVX7NHOMF5KIPA1DS9T6"
            Case "6"
                Return "HO91MAY7RQVCN3ZJ0BWKP8UD6ELGF4T5XI2S"
            Case "7"
                Return "S5P0TE8ID6JHNKXZ7URF4WM92LBGQCVA1Y3O"
            Case "8"
                Return "CY2HXDL3JTUZKRGFOEINWV14B0PS86Q5A97M"
            Case "9"
                Return "KN5EDJVXM2S846AOHCGRUI0WY97BTFZP13QL"
            Case Else
                Return String.Empty
        End Select

    End Function
#End Region

#Region " Convert Licence No - Internal "
    ''' <summary>
    ''' Forwards a new Integer, which is zero.
    ''' </summary>
    Private Function ConvertLicenceNo() As String
        Dim licenceNumber As Integer
        Return ConvertLicenceNo(licenceNumber)
    End Function

    ''' <summary>
    ''' Encodes a licence number from 1 to 46656 (36^3) as three base-36 digits, the inverse of
    ''' UnConvertLicenceNo, which adds 1 after decoding. For 1300 the first digit is Int(1299/1296)
    ''' = 1; the remainder 4 gives Int(3/36) = 0, and 4-1 = 3, so the result is "103". Decoding
    ''' gives 1296+0+3+1 = 1300. Working in value-minus-one keeps an exact multiple such as 1296 as
    ''' "0ZZ" rather than spilling into the next digit.
    ''' </summary>
    Private Function ConvertLicenceNo(ByRef licenceNumber As Integer) As String
        Dim stringFirst, stringSecond As Double
        Dim returnString As String = String.Empty
        Try
            ' A larger number would need a fourth digit, so it shows a message and returns a
            ' marker text instead.
            If licenceNumber > 46656 Then
                MsgBox("Licence number (" & licenceNumber.ToString.Trim & ") has exceeded the allowable maximum (46656)", MsgBoxStyle.Exclamation, "lorroRen Software Registration")
                Return "TOO LARGE"
            End If

            stringFirst = CInt(Int((licenceNumber - 1) / 1296))

            If stringFirst < 10 Then
                returnString = stringFirst.ToString.Trim
            Else
                returnString = Chr(CInt(stringFirst) + 55)
            End If

            If licenceNumber > 1296 Then
                stringSecond = licenceNumber - (stringFirst * 1296)
            Else
                stringSecond = licenceNumber
            End If

            stringFirst = CInt(Int((stringSecond - 1) / 36))
            If stringFirst < 10 Then
                returnString = returnString & stringFirst.ToString.Trim
            Else
                returnString = returnString & Chr(CInt(stringFirst) + 55)
            End If

            If stringSecond > 36 Then
                stringSecond = stringSecond - (stringFirst * 36)
            Else
                stringSecond = stringSecond
            End If

            stringFirst = stringSecond
            ' The last digit is value minus 1: values 1-10 give "0"-"9" by subtraction, and 11-36
            ' give "A"-"Z" as code value+54.
            If stringFirst < 11 Then
                returnString = returnString & (stringFirst - 1).ToString.Trim
            Else
                returnString = returnString & Chr(CInt(stringFirst) + 54)
            End If

        Catch ex As Exception
        End Try
        Return returnString
    End Function

    ''' <summary>
    ''' Reads one character as a base-36 digit: codes below 60 are treated as '0'-'9' (code minus
    ''' 48) and others as 'A'-'Z' (code minus 55). The character is trimmed first, so a space or
    ''' empty string makes Asc throw and yields 0. Lowercase letters are not folded and give values
    ''' above 35, for example 'a' gives 42.
    ''' </summary>
    Private Function ConvertInTo036(ByRef chChar As String) As Integer
        Dim ch As Integer
        Try
            ch = Asc(chChar.Trim)
            If ch < 60 Then
                Return (ch - 48)
            Else
                Return (ch - 55)
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Inverse of ConvertInTo036 for 0 to 35: values below 10 become digits and the rest become
    ''' A-Z.
    ''' </summary>
    Private Function ConvertFrom036(ByRef intChar As Integer) As String
        Dim returnString As String = String.Empty
        Try
            If intChar < 10 Then
                returnString = Chr(intChar + 48)
            Else
                returnString = Chr(intChar + 55)
            End If
        Catch ex As Exception
        End Try
        Return returnString
    End Function
#End Region

#Region " Unconvert Routines - Internal "
    ''' <summary>
    ''' Reverses ConvertChars for the serial payload. The keys for positions 1 to length are
    ''' selection-sorted along with their original positions, and the i-th input character goes to
    ''' the position holding the i-th smallest key. Each placed character is then shifted down by
    ''' its position's key modulo intNo. With keys 5, 2, 9 the input "ABC" becomes "BAC" (2 is
    ''' smallest, at position 2); then B 11-5 = 6, A 10-2 = 8 and C 12-9 = 3 give "683".
    ''' intUCTransform is scratch space from the caller, at least length by 2.
    ''' </summary>
    Private Function UnconvertChars(ByRef ustring As String, ByRef convertChar() As String, ByRef convertInteger() As Integer _
                                    , ByRef intNo As Integer, ByRef intUCTransform(,) As Integer) As String
        Dim unconvertInt(100) As String
        Dim unconvString As String = String.Empty
        Dim newString As String = String.Empty

        Try
            Dim stringMax As Integer = ustring.Length
            ' Longer input is rejected with a message box and an empty result.
            If stringMax > intNo + 1 Then
                MsgBox("Unconvert string is too long : " & stringMax.ToString.Trim, MsgBoxStyle.Exclamation, "lorroRen Software Registration")
                Return String.Empty
            End If
            ' initialise
            For i = 1 To intNo
                convertChar(i) = String.Empty
                unconvertInt(i) = String.Empty
            Next i

            unconvString = String.Empty
            ' define serial number code transform & temporary converted string
            For i = 1 To stringMax
                intUCTransform(i, 1) = convertInteger(i)
                intUCTransform(i, 2) = i
            Next i
            ' sort transform
            Dim j, minValue, k As Integer
            ' Selection sort on column 1 that swaps both columns, so each key keeps its original
            ' position; only the first stringMax keys take part.
            For i = 1 To stringMax
                minValue = intUCTransform(i, 1)
                j = i
                For k = i To stringMax
                    If intUCTransform(k, 1) < minValue Then
                        j = k
                        minValue = intUCTransform(k, 1)
                    End If
                Next k
                k = intUCTransform(i, 1)
                intUCTransform(i, 1) = intUCTransform(j, 1)
                intUCTransform(j, 1) = k
                k = intUCTransform(i, 2)
                intUCTransform(i, 2) = intUCTransform(j, 2)
                intUCTransform(j, 2) = k
            Next i
            ' convert string
            For i = 1 To stringMax
                unconvertInt(intUCTransform(i, 2)) = ustring.Substring(i - 1, 1)
            Next i
            ' transform string
            For i = 1 To intNo
                ' Slots past the input length stay empty and add nothing, so the rebuilt string
                ' has the input's length.
                newString = newString & unconvertInt(i).Trim
            Next i

            For i = 1 To stringMax
                Dim conv As Integer = ConvertInTo036(newString.Substring(i - 1, 1)) - convertInteger(i)
                ' Wraps negative differences back into 0..intNo-1.
                If conv < 0 Then conv = conv + intNo
                If conv < 10 Then
                    convertChar(i) = conv.ToString.Trim
                Else
                    convertChar(i) = Chr(conv + 55)
                End If
            Next i

            For i = 1 To intNo
                If convertChar(i) <> String.Empty Then
                    unconvString = unconvString & convertChar(i)
                End If
            Next i
        Catch ex As Exception
        Finally
            Erase unconvertInt
        End Try
        Return unconvString
    End Function
#End Region

#Region " System Configuration - Internal "

    ''' <summary>
    ''' Finds the one-character ID whose row-2 name matches the description, ignoring case and
    ''' surrounding spaces; no match or any exception gives an empty string.
    ''' </summary>
    Private Function GetSystemIdFromDescription(ByRef systemDescription As String) As String
        Dim i As Short

        Try
            If _systemName(1, 1).ToUpper <> "A" Then LoadProductNames()

            For i = 1 To 36
                If systemDescription.Trim.ToUpper = _systemName(2, i).Trim.ToUpper Then
                    Return _systemName(1, i)
                End If
            Next i
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps an ID to a table column by character code: letters use code minus 64 (A=1, Z=26) and
    ''' digits use code minus 21 ('0'=27, '9'=36). An empty ID makes Asc throw and returns empty.
    ''' </summary>
    Private Function GetSystemNameFromID(ByRef systemID As String) As String

        Try
            If _systemName(1, 1).ToUpper <> "A" Then LoadProductNames()
            If Asc(systemID) > 64 Then
                Return _systemName(2, (Asc(systemID) - 64))
            Else
                Return _systemName(2, (Asc(systemID) - 21))
            End If
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

#End Region
#Region " Common functions "
    ''' <summary>
    ''' Sums the base-36 values of characters nStart through nFinish (1-based, inclusive) and
    ''' returns the sum mod 36 as one base-36 character. For "12A" over positions 1-3 the sum is
    ''' 1+2+10 = 13, giving "D". A range past the string's end throws inside Substring and returns
    ''' an empty string.
    ''' </summary>
    Public Function GetCheckLetter(ByRef nStart As Integer, ByRef nFinish As Integer, ByRef strString As String) As String
        Dim x As Integer = 0
        Dim n As Integer = 0

        Try
            For x = nStart To nFinish
                n = n + ConvertInTo036(strString.Substring(x - 1, 1))
            Next x

            n = n Mod 36
            Return ConvertFrom036(n)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads three base-36 digits as d0*1296 + d1*36 + d2 + 1 and left-pads the result with zeros
    ''' to five digits. "012" gives 0+36+2+1 = 39, shown as "00039", and "ZZZ" gives the maximum,
    ''' 46656. Fewer than three characters make Substring throw and return an empty string.
    ''' </summary>
    Private Function UnConvertLicenceNo(ByRef licNo As String) As String
        Dim licenceText As String = String.Empty
        Try
            Dim numberNum As Integer = (ConvertInTo036(licNo.Substring(0, 1)) * 1296) + (ConvertInTo036(licNo.Substring(1, 1)) * 36) + (ConvertInTo036(licNo.Substring(2, 1)) + 1)

            If numberNum < 10 Then
                licenceText = "0000" & numberNum.ToString.Trim
            ElseIf numberNum < 100 Then
                licenceText = "000" & numberNum.ToString.Trim
            ElseIf numberNum < 1000 Then
                licenceText = "00" & numberNum.ToString.Trim
            ElseIf numberNum < 10000 Then
                licenceText = "0" & numberNum.ToString.Trim
            Else
                licenceText = numberNum.ToString.Trim
            End If
        Catch ex As Exception
        End Try

        Return licenceText
    End Function

    ''' <summary>
    ''' Builds up to twelve option lists for the named product, each of the form
    ''' "&lt;code&gt;label&lt;code&gt;label"; slots a product does not define stay "NOT DEFINED" and
    ''' never match a flag. With opt 0 the flag string is expanded into the selected labels;
    ''' otherwise the raw list for slot opt is returned, which GetExtentionName parses. An unknown
    ''' product leaves every slot undefined, and an out-of-range opt or any other exception returns
    ''' "NOT DEFINED".
    ''' </summary>
    Public Function ExtentionStatus(ByRef sysName As String, ByRef flagsString As String, Optional ByRef opt As Integer = 0) As String
        Dim param(12) As String
        Dim res As String = "NOT DEFINED"

        Try
            For i As Short = 1 To intNoParameters
                param(i) = "NOT DEFINED"
            Next i

            Select Case sysName.Trim.ToUpper
                Case "CAMSV5"
                    param(1) = "<1>YES<2>NO"
                Case "PHOTO LIBRARY"
                    param(1) = "<1>FULL<2>VIEWER"
                Case "LIBRARYLINK"
                    param(1) = "<1>FULL<2>VIEWER"
                Case "SMS"
                    param(1) = "<1>SITE"
                    param(2) = "<1>MAINT<2>SURVEY<3>MAINT;SURVEY"
                    param(3) = "<1>CONS<2>APP<3>CONS;APP"
                    param(4) = "<1>GRANT<2>STOCK<3>BUDGET<4>BUDGET;STOCK<5>BUDGET;STOCK;GRANT"
                    param(5) = "<1>JOB<2>CONTRACTOR<3>JOB;CONTRACTOR"
                    param(11) = "<1>GIS"
                Case "ARCSQUIRREL"
                    ' Lists codes 1 to 999, each labelled with itself, after the initial "NOT
                    ' DEFINED" text; a one-character flag can select only codes 1 to 9.
                    For i = 1 To 999
                        param(1) = param(1) & "<" & i.ToString & ">" & i.ToString
                    Next i
                Case "CMSI"
                    param(1) = "<1>CMSi<2>AMS<3>CMSi;AMS"
                    param(2) = "<1>Yes<2>No"
                    param(3) = "<1>Yes<2>No"
                    param(4) = "<1>Yes<2>No"
                    param(5) = "<1>Yes<2>No"
                    param(6) = "<1>Yes<2>No"
                    param(7) = "<1>Yes<2>No"
                    param(8) = "<1>Yes<2>No"
                    param(9) = "<1>Yes<2>No"
                    param(10) = "<1>Yes<2>No"
                    param(11) = "<1>Yes<2>No"
            End Select

            If opt = 0 Then
                Return ExpandFlags(param, flagsString)
            Else
                Return param(opt)
            End If
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' For each slot i from 1 to 12, flag character i selects the label that follows "&lt;ch&gt;"
    ''' in para(i), up to the next "&lt;" or the end. The labels are joined as ";label;label;". With
    ''' para(1) = "&lt;1&gt;FULL&lt;2&gt;VIEWER" and flag "2", "&lt;2&gt;" is at index 7 and the
    ''' label starts at 10 and runs to the end, giving ";VIEWER;". Codes with no match are skipped.
    ''' </summary>
    Protected Function ExpandFlags(ByRef para() As String, ByRef flags As String) As String
        Dim nPos, xPos As Integer
        Dim retStr As String = String.Empty
        Try
            retStr = ";"
            For i = 1 To intNoParameters
                Dim ch As String = flags.Substring(i - 1, 1)
                nPos = para(i).IndexOf("<" & Trim(ch) & ">", 0)

                If nPos >= 0 Then
                    xPos = para(i).IndexOf("<", nPos + 1)
                    nPos = nPos + (ch.Trim.Length + 2)
                    If xPos > 0 Then
                        retStr = retStr & para(i).Substring(nPos, xPos - nPos) & ";"
                    Else
                        retStr = retStr & para(i).Substring(nPos, para(i).ToString.Length - nPos) & ";"
                    End If
                End If

            Next i
            ' When all twelve slots are read and none matched, the lone ";" is replaced by an
            ' empty string.
            If Trim(retStr) = ";" Then retStr = String.Empty
        Catch e As Exception
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' Looks for ";MODULE;" in _status, relying on the semicolon-wrapped form ExpandFlags produces.
    ''' The module name is upper-cased but _status is not, so labels must already be upper-case to
    ''' match. A null _status throws and gives False.
    ''' </summary>
    Private Function IsLicensed(ByRef moduleName As String) As Boolean
        Try
            Return (_status.IndexOf(";" & moduleName.ToUpper.Trim & ";", 0) >= 0)
        Catch e As Exception
            Return False
        End Try
    End Function
#End Region

#Region " Registry Functions - Internal "
    ''' <summary>
    ''' Builds the key name used under RegLocation2 by formatting substrings of a product pattern;
    ''' any exception, including one from an empty pattern for an unknown product, returns an empty
    ''' string.
    ''' </summary>
    Private Function GetRegistryPath(ByRef strPattern As String) As String
        Dim zSTR, pic, picide As String

        Try
            zSTR = "00000".Substring(0, 5)
            pic = "{{0}{1}-{2}{3}-{4}{5}-{6}{7}-{8}{9}}"
            picide = String.Format(pic, _
            strPattern.Substring(5, 8), zSTR.Substring(2, 1), strPattern.Substring(15, 4), zSTR.Substring(3, 1), strPattern.Substring(13, 4) _
            , zSTR.Substring(1, 1), strPattern.Substring(9, 4), zSTR.Substring(4, 1), strPattern.Substring(8, 12), zSTR.Substring(0, 1))

            Return picide
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Checks the registry for a valid registration of productName. The install date under
    ''' RegLocation1\product must equal the "ID" value under RegLocation2\identifier, and the serial
    ''' stored under RegLocation1 must equal the "XGSN" value under RegLocation2, each either
    ''' directly or reversed. The serial must then decode and its product ID must name the same
    ''' product, and GetRegistrationDetails, which fills the user and date fields, gives the final
    ''' answer. Any mismatch or exception gives False.
    ''' </summary>
    Private Function CheckRegistration(ByRef productName As String) As Boolean
        Dim serialNo As String = String.Empty
        Dim regUserName As String = String.Empty
        Dim regUserCompany As String = String.Empty
        Try

            Dim productFolder, strIdentifier As String
            Dim productID As Integer
            Dim tmpDate As String
            productFolder = productName.Trim

            strIdentifier = GetRegistryPath(GetPattern(GetSystemIdFromDescription(productName)))
            ' get registry strings
            Dim strTmp, strTmpID As String
            strTmpID = GetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier, "ID").Trim
            tmpDate = GetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder, "Install Date").Trim

            ' A fixed sentinel install date triggers a reset: the stored serial and user name are
            ' read, then all five registry values are rewritten as empty strings, and the install
            ' date and ID are read back for the comparison below.
            If tmpDate = "01-01-2001 00:00:00" Then
                serialNo = GetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder, "Serial Number").Trim
                tmpDate = GetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder, "User Name").Trim
                ' The user name value holds name and company separated by '#'; productID is reused
                ' here as the position of that separator.
                productID = tmpDate.IndexOf("#", 0)
                If productID >= 0 Then
                    regUserName = tmpDate.Substring(0, productID)
                    If productID > tmpDate.Length + 1 Then
                        regUserCompany = String.Empty
                    Else
                        regUserCompany = tmpDate.Substring(productID, tmpDate.Length - productID)
                    End If
                End If

                SetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder & "\", String.Empty, "Install Date")
                SetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder & "\", String.Empty, "Serial Number")
                SetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder & "\", String.Empty, "User Name")
                SetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier & "\", String.Empty, "ID")
                SetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier & "\", String.Empty, "XGSN")
                tmpDate = GetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder, "Install Date").Trim
                strTmpID = GetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier, "ID").Trim
            End If

            ' The values may be stored reversed, so a mismatch is retried against the reversed ID
            ' before failing.
            If tmpDate <> strTmpID Then
                strTmpID = ReverseString(strTmpID).Trim
                If tmpDate <> strTmpID Then Return False
            End If

            strTmp = GetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier, "XGSN").Trim
            strTmpID = GetRegStr("SOFTWARE\" & _regLocation1 & "\" & productFolder, "Serial Number").Trim

            If strTmpID <> strTmp Then
                strTmp = ReverseString(strTmp).Trim
                If strTmpID <> strTmp Then Return False
            End If

            strTmp = DecodeSerialNumber(strTmpID, productName).Trim

            If strTmp = String.Empty Then Return False

            ' The decoded product ID must name the product the caller asked about, compared
            ' case-insensitively.
            If productName.Trim.ToUpper <> _xgProduct.Trim.ToUpper Then
                Return False
            Else
                Return GetRegistrationDetails(strTmp, productName)
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reverses the character order and trims, so "ab " becomes "ba". Empty input gives an empty
    ''' string, and so does null input, through the caught exception.
    ''' </summary>
    Private Function ReverseString(ByRef fString As String) As String
        Dim i As Integer
        Dim z As Integer
        Dim retString As String = String.Empty
        Try
            z = fString.Length
            If z > 0 Then
                For i = z To 1 Step -1
                    retString = retString & fString.Substring(i - 1, 1)
                Next i
            Else
                retString = String.Empty
            End If
            Return retString.Trim
        Catch e As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Given a non-empty decoded serial, reads the company (stored reversed), the user name and the
    ''' install date (the reversed ID value). It then computes ExpiryDate and DaysLeft from the
    ''' trial digit that DecodeSerialNumber left in _daysLeft, so it must follow a successful
    ''' decode. The result is True unless the trial has expired or a read or date parse throws, and
    ''' each trial case shows a message box.
    ''' </summary>
    Public Function GetRegistrationDetails(ByRef strTmp As String, ByRef productName As String) As Boolean
        Dim strIdentifier As String
        Dim namer As String

        Try
            namer = productName.Trim
            strIdentifier = GetRegistryPath(GetPattern(GetSystemIdFromDescription(productName)))

            ' GetRegistrationdetails here
            If strTmp.Trim <> String.Empty Then
                GetRegistrationDetails = True

                _userCompany = ReverseString(Trim(GetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier, "UC").Trim))
                _userName = Trim(GetRegStr("SOFTWARE\" & _regLocation1 & "\" & namer, "UserName").Trim)
                ' The ID value holds the install date reversed; CDate parses it per the current
                ' culture, and text it cannot parse throws, which returns False.
                _installDate = CDate(ReverseString(Trim(GetRegStr("SOFTWARE\" & _regLocation2 & "\" & strIdentifier, "ID").Trim)))
                ' Trial digit 0 means no trial: expiry is set 100 years after construction and no
                ' message appears.
                If _daysLeft = 0 Then
                    _expiryDate = DateAdd(DateInterval.Year, CDbl(100), _date)
                Else
                    ' Digits above 30 count months beyond 30, so 33 adds 3 months to the install
                    ' date and 35 adds at most 5; digits 1 to 30 add that many days, so 20 adds 20
                    ' days.
                    If _daysLeft > 30 Then
                        _expiryDate = DateAdd(DateInterval.Month, CDbl(_daysLeft - 30), _installDate) ' assume 30 days in month
                    Else
                        _expiryDate = DateAdd(DateInterval.Day, CDbl(_daysLeft), _installDate)
                    End If
                    ' _daysLeft is reused for the days from construction to expiry: negative means
                    ' the trial has expired and 0 means it expires today.
                    _daysLeft = DateDiff(DateInterval.Day, _date, _expiryDate)

                    If _daysLeft < 0 Then
                        MsgBox("Your " & productName & " trial period has expired.", MsgBoxStyle.Information, "lorroRen Software Registration")
                        GetRegistrationDetails = False
                    ElseIf _daysLeft = 0 Then
                        MsgBox("Your " & productName & " trial period expires today ," & _expiryDate, MsgBoxStyle.Information, "lorroRen Software Registration")
                    Else
                        MsgBox("Your " & productName & " trial period expires in  " & _daysLeft & " days time on " & _expiryDate, MsgBoxStyle.Information, "lorroRen Software Registration")

                    End If
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

        ' Exit Function returns the value already assigned to GetRegistrationDetails above.
        Exit Function
    End Function

    ''' <summary>
    ''' Reads a string value from HKLM\sKey into a 255-character buffer and returns the reported
    ''' length minus one, which drops the terminating null. A key that will not open gives an empty
    ''' string, and so does a reported length of 0, because Substring then throws. The handle is
    ''' closed in Finally whenever one was obtained; callers trim the result.
    ''' </summary>
    Private Function GetRegStr(ByRef sKey As String, ByRef sItem As String) As String
        Dim hKey, lType As Integer
        Dim sValue As String = Space(255)
        Dim lTypeLength As Integer = 255
        Dim lValue As Boolean
        Dim blnAssignOK As Boolean
        Try
            lValue = (RegOpenKeyEx(HKEY_LOCAL_MACHINE, sKey, 0, KEY_READ, hKey) = ERROR_SUCCESS)
            If lValue Then
                RegQueryValueExStr(hKey, sItem, 0, lType, sValue, lTypeLength)
                Return sValue.Substring(0, lTypeLength - 1)
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            Return String.Empty
        Finally
            blnAssignOK = hKey <> 0
            If blnAssignOK Then RegCloseKey(hKey)
        End Try
    End Function
    ''' <summary>
    ''' Returns the label at 1-based position paramValue in slot paramID's option list for the
    ''' product, counting only entries whose code is not "0". For "&lt;1&gt;FULL&lt;2&gt;VIEWER",
    ''' paramValue 2 gives "VIEWER". The flag string passed is ignored because opt is nonzero. A
    ''' paramValue of 0 or less gives "NOT DEFINED", and a position past the list throws from
    ''' ArrayList.
    ''' </summary>
    Private Function GetExtentionName(ByVal productName As String, ByVal paramID As Integer, ByVal paramValue As Integer) As String
        Dim statusText As String
        Dim arr As New ArrayList
        statusText = ExtentionStatus(productName, "00000", paramID)
        Dim i As Integer
        Dim ch As String
        If paramValue > 0 Then
            If statusText.IndexOf("<") >= 0 Then
                For i = 0 To statusText.Length - 1
                    ' Skips to the next "<"; running off the end ends the outer loop, and any text
                    ' before the first "<" is passed over.
                    Do While statusText.Substring(i, 1).IndexOf("<") < 0
                        i = i + 1
                        If i > statusText.Length - 1 Then Exit For
                    Loop
                    i = i + 1
                    ch = String.Empty
                    ' Collects the code between "<" and ">".
                    Do While statusText.Substring(i, 1).IndexOf(">") < 0
                        ch = ch & statusText.Substring(i, 1)
                        i = i + 1
                        If i > statusText.Length - 1 Then Exit Do
                    Loop
                    Dim xx As String
                    If i < statusText.Length Then
                        i = i + 1
                        xx = String.Empty
                        ' Collects the label up to the next "<" or the end of the text.
                        Do While statusText.Substring(i, 1).IndexOf("<") < 0
                            xx = xx & statusText.Substring(i, 1)
                            i = i + 1
                            If i > statusText.Length - 1 Then Exit Do
                        Loop
                        If ch <> "0" Then
                            arr.Add(xx)
                        End If
                        ' Steps back so that the For loop's increment lands on the next "<".
                        i = i - 1
                    End If
                Next i
            End If
            Return arr.Item(paramValue - 1).ToString
        Else
            Return "NOT DEFINED"
        End If
    End Function

    ''' <summary>
    ''' Creates or opens HKLM\sKey and writes sItem as a REG_SZ value named keyValue, so the
    ''' argument order is key, data, name. The byte count is length plus one, which includes the
    ''' terminating null of the ANSI string. If the key cannot be opened nothing is written, and the
    ''' handle is closed in Finally whenever one was obtained.
    ''' </summary>
    Private Sub SetRegStr(ByRef sKey As String, ByRef sItem As String, ByRef keyValue As String)
        Dim lRetVal As Boolean
        Dim NewKey As Integer
        Dim secAttributes As SecurityAttributes
        Dim disposition As Integer
        Dim blnAssignOK As Boolean
        Try
            lRetVal = (RegCreateKeyEx(HKEY_LOCAL_MACHINE, sKey, 0, vbNull.ToString, 0, KEY_ALL_ACCESS, secAttributes, NewKey, disposition) = ERROR_SUCCESS)
            If lRetVal Then
                RegSetValueExstr(NewKey, keyValue, 0, REG_SZ, sItem, sItem.Length + 1)
            Else
                Dim errMsg As String = New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error()).Message
            End If

        Catch ex As Exception
        Finally
            blnAssignOK = NewKey <> 0
            If blnAssignOK Then RegCloseKey(NewKey)
        End Try
    End Sub

#End Region


#Region " Array Info "
    ''' <summary>
    ''' Fills the product table. Row 1 gets IDs "A"-"Z" in columns 1-26 and "0"-"9" in columns
    ''' 27-36, and row 2 gets the product names. Empty names mark IDs with no product, which match
    ''' no description except an empty one.
    ''' </summary>
    Private Sub LoadProductNames()
        Try
            For i = 1 To 26
                _systemName(1, i) = Chr(i + 64)
            Next i
            For i As Integer = 0 To 9
                _systemName(1, i + 27) = Chr(i + 48)
            Next i

            _systemName(2, 1) = "COMBINED"
            _systemName(2, 2) = "ADDRESS FINDER"
            _systemName(2, 3) = "HBSMR"
            _systemName(2, 4) = "PHOTO LIBRARY"
            _systemName(2, 5) = "CAMS"
            _systemName(2, 6) = "SMS"
            _systemName(2, 7) = "LIBRARYLINK"
            _systemName(2, 8) = "CAMSV5"
            _systemName(2, 9) = "ARCSQUIRREL"
            _systemName(2, 10) = String.Empty
            _systemName(2, 11) = String.Empty
            _systemName(2, 12) = "CMSI"
            _systemName(2, 13) = "CONSTRAINT CHECKER"
            _systemName(2, 14) = "LICENCE BUILDER"
            _systemName(2, 15) = String.Empty
            _systemName(2, 16) = String.Empty
            _systemName(2, 17) = String.Empty
            _systemName(2, 18) = String.Empty
            _systemName(2, 19) = String.Empty
            _systemName(2, 20) = String.Empty
            _systemName(2, 21) = String.Empty
            _systemName(2, 22) = String.Empty
            _systemName(2, 23) = String.Empty
            _systemName(2, 24) = String.Empty
            _systemName(2, 25) = String.Empty
            _systemName(2, 26) = String.Empty
            _systemName(2, 27) = String.Empty
            _systemName(2, 28) = String.Empty
            _systemName(2, 29) = String.Empty
            _systemName(2, 30) = String.Empty
            _systemName(2, 31) = String.Empty
            _systemName(2, 32) = String.Empty
            _systemName(2, 33) = String.Empty
            _systemName(2, 34) = String.Empty
            _systemName(2, 35) = String.Empty
            _systemName(2, 36) = String.Empty

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns a pattern into keys: every entry from 1 to intNo is first set to -1, then entry i gets
    ''' the base-36 value of pattern character i. An empty pattern, from an unrecognised key
    ''' character, leaves all keys at -1. A pattern longer than intNo+1 shows a message and leaves
    ''' the array untouched.
    ''' </summary>
    Private Sub GetConvertInteger(ByRef pString As String, ByRef convertInteger() As Integer, ByRef intNo As Integer)
        Dim stringMax As Integer
        Dim convertStr As String
        Dim i As Integer

        Try
            convertStr = pString.Trim
            stringMax = convertStr.Length
            If stringMax > intNo + 1 Then
                MsgBox("Convert algorithm is too long : " & stringMax.ToString, MsgBoxStyle.Exclamation, "lorroRen Software Registration")
                Exit Sub
            End If
            ' initialise
            For i = 1 To intNo
                convertInteger(i) = -1
            Next i
            ' convert string - sort of
            For i = 1 To stringMax
                convertInteger(i) = ConvertInTo036(convertStr.Substring(i - 1, 1))
            Next i
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
