Imports XGLicense
Imports Microsoft.Deployment.WindowsInstaller
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports XGCore.Enums

''' <summary>
''' Various custom actions used in MSI installation
''' </summary>
''' <remarks></remarks>
Public Class CustomActions
#Region "Constants"
    ''' <summary>
    ''' Registry folder details
    ''' </summary>
    ''' <remarks></remarks>
    Private Const XGREG_ESDM_KEY As String = "lorroRen BRAVANIA Ltd."
    ''' <summary>
    ''' Value names stored under the product's registry key.
    ''' </summary>
    Private Const XGREG_INSTALLDATE As String = "InstallDate"
    Private Const XGREG_SERIALNUMBER As String = "ProductKey"
    Private Const XGREG_HASHKEY As String = "HashKey"
    Private Const XGREG_COMPANYNAME As String = "CompanyName"
    Private Const XGREG_APPDIR As String = "AppFolder"
    Private Const XGREG_LOCALAPPDIR As String = "LocalAppFolder"

    ' Constants for serial action 
    ' Max length of each serial number block 
    Private Const intSNLength As Short = 5
    ''' <summary>
    ''' Keys are five blocks of five characters, either run together or separated by hyphens.
    ''' </summary>
    Private Const intSNBlocks As Short = 5
    'Number of parameters in strNumber
    Private Const intNoParameters As Short = 12

    ''' <summary>
    ''' Predefined handle for HKEY_LOCAL_MACHINE, passed to the ANSI registry calls.
    ''' </summary>
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002

    '  Reg Security and Access Rights
    Private Const ERROR_SUCCESS As Short = 0
    Private Const STANDARD_RIGHTS_ALL As Integer = &H1F0000
    Private Const READ_CONTROL As Integer = &H20000
    Private Const STANDARD_RIGHTS_READ As Integer = (READ_CONTROL)
    Private Const REG_SZ As Short = 1 ' Unicode nul terminated string
    Private Const KEY_QUERY_VALUE As Short = &H1
    Private Const KEY_SET_VALUE As Short = &H2
    Private Const KEY_CREATE_LINK As Short = &H20
    Private Const KEY_CREATE_SUB_KEY As Short = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8
    Private Const KEY_NOTIFY As Short = &H10
    Private Const SYNCHRONIZE As Integer = &H100000
    Private Const REG_OPTION_NON_VOLATILE As Short = 0


    ''' <summary>
    ''' KEY_ALL_ACCESS is the required standard rights (&amp;HF0000) plus all six key rights
    ''' (&amp;H3F).
    ''' </summary>
    Private Const KEY_ALL_ACCESS As Integer = &HF003F
    ''' <summary>
    ''' KEY_READ is STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY:
    ''' &amp;H20000 + 1 + 8 + &amp;H10 = &amp;H20019.
    ''' </summary>
    Private Const KEY_READ As Integer = &H20019

#End Region

#Region "Structures"
    ''' <summary>
    ''' Pointer-sized fields are declared as Integer, which matches a 32-bit process.
    ''' </summary>
    Private Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecuritytDescriptor As Integer
        Public bInheritHandle As Integer
    End Structure

#End Region

#Region "Declarations"
    Private Declare Function RegCreateKeyEx Lib "advapi32.dll" _
                Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, _
                                         ByVal reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, _
                                         ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer

    Private Declare Function RegSetValueExstr Lib "advapi32.dll" _
                Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal reserved As Integer, ByVal dwType As Integer, _
                                        ByVal lpData As String, ByVal cbData As Integer) As Integer

    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" _
                Alias "RegOpenKeyExA" _
                (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, _
                 ByVal samDeired As Integer, ByRef phkResult As Integer) As Integer

    Private Declare Function RegQueryValueExStr Lib "advapi32.dll" _
        Alias "RegQueryValueExA" _
        (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, _
         ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal nKey As Integer, ByVal lpSubKey As String) As Integer
#End Region

    ''' <summary>
    ''' Shared by every custom action in this process. The string overload of CheckInstallerValues
    ''' overwrites its product, company and key, and XGRegister then registers from these same
    ''' fields.
    ''' </summary>
    Private Shared _licenceData As New XGLicense.XGLicenceData

#Region "Custom Action Subs"


    ''' <summary>
    ''' Log registration information into the registry
    ''' </summary>
    ''' <param name="session"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <CustomAction()> _
    Public Shared Function XGRegister(ByVal session As Session) As ActionResult
        ' A shared network install returns Success at once, without checking the key.
        session.Log("Begin XGRegister")

        ' Ignore if the software is being validated for a shared network execution
        If (session.Item("INSTALLATION_TYPE").ToString.ToUpperInvariant = "SHARED" AndAlso _
        session.Item("INSTALLATION_SHARED_TARGET").ToString.ToUpperInvariant = "NETWORK") Then
            Return ActionResult.Success
        End If

        ' Values are upper-cased and written back, so later actions and the registry see the same
        ' spelling that passed the check letter test.
        Dim cn As String = session.Item("XG_COMPANY_NAME").ToUpperInvariant
        session.Item("XG_COMPANY_NAME") = cn
        Dim pn As String = session.Item("XG_PRODUCT_NAME").ToUpperInvariant
        session.Item("XG_PRODUCT_NAME") = pn
        Dim pk As String = session.Item("XG_PRODUCT_KEY").ToUpperInvariant
        session.Item("XG_PRODUCT_KEY") = pk

        Dim status As Boolean
        ' An exception returns Failure before any folder or registration data is recorded.
        Try
            status = CheckInstallerValues(pn, cn, pk)
        Catch ex As Exception
            Return ActionResult.Failure
        End Try

        Dim installType As String = session.Item("INSTALLATION_TYPE").ToUpperInvariant
        Dim shareDescription As String = "SHARED"

        ' An empty INSTALLATION_TYPE takes the shared branch. Standalone and shared-network
        ' installs use INSTALLLOCATION for both folders.
        If Not String.IsNullOrEmpty(installType) AndAlso installType <> "SHARED" Then
            shareDescription = "STANDALONE"

            _licenceData.AppDir = session.Item("INSTALLLOCATION")
            _licenceData.LocalAppDir = _licenceData.AppDir
        Else
            installType = session.Item("INSTALLATION_SHARED_TARGET").ToUpperInvariant
            If installType = "NETWORK" Then
                _licenceData.AppDir = session.Item("INSTALLLOCATION")
                _licenceData.LocalAppDir = _licenceData.AppDir
            Else
                ' A shared client runs locally from INSTALLLOCATION, but its application folder is
                ' the network folder the user picked.
                _licenceData.LocalAppDir = session.Item("INSTALLLOCATION")
                _licenceData.AppDir = session.Item("NWINSTALLDIR")
            End If
        End If
        ' If only one folder is known, the other copies it, so both are empty or both are set.
        If String.IsNullOrEmpty(_licenceData.AppDir) AndAlso _
            Not String.IsNullOrEmpty(_licenceData.LocalAppDir) Then
            _licenceData.AppDir = _licenceData.LocalAppDir
        End If
        If String.IsNullOrEmpty(_licenceData.LocalAppDir) AndAlso _
            Not String.IsNullOrEmpty(_licenceData.AppDir) Then
            _licenceData.LocalAppDir = _licenceData.AppDir
        End If

        session.Item("AppDir") = _licenceData.AppDir
        session.Item("LocalAppDir") = _licenceData.LocalAppDir

        ' Runs whether or not the key was valid. Only the session properties below depend on the
        ' result.
        RegisterProduct(_licenceData)

        session.Log("End XGRegister")

        If status Then
            session.Item("XGREG_INSTALLDATE") = _licenceData.InstallDateText
            session.Item("XGREG_SERIALNUMBER") = _licenceData.SerialNo
            session.Item("XGREG_HASHKEY") = _licenceData.HashKey
            session.Item("XGREG_COMPANYNAME") = _licenceData.Company
            Return ActionResult.Success
        Else
            Return ActionResult.Failure
        End If
    End Function

    ''' <summary>
    ''' Always returns Success unless an exception occurs, so the dialog can show XG_ERROR_MESSAGE.
    ''' VALIDATEKEY is "0" for a valid key and "1" otherwise. The upper-cased values are not written
    ''' back here.
    ''' </summary>
    <CustomAction()> _
    Public Shared Function XGValidateMsiKey(ByVal session As Session) As ActionResult
        session.Log("Begin XGValidate")
        Dim cn As String = session.Item("XG_COMPANY_NAME").ToUpperInvariant
        Dim pn As String = session.Item("XG_PRODUCT_NAME").ToUpperInvariant
        Dim pk As String = session.Item("XG_PRODUCT_KEY").ToUpperInvariant

        Dim status As Boolean
        Try
            status = CheckInstallerValues(pn, cn, pk)
        Catch ex As Exception
            session.Item("XG_ERROR_MESSAGE") = "Unhandled error encountered in Custom Action XGValidateMsiKey - Please contact lorroRen support."
            session.Item("VALIDATEKEY") = "1"
            Return ActionResult.Failure
        End Try

        session.Log("End XGValidate")
        If status Then
            session.Item("XG_ERROR_MESSAGE") = "Valid licence key"
            session.Item("VALIDATEKEY") = "0"
        Else
            session.Item("XG_ERROR_MESSAGE") = _licenceData.ErrorTypeDescription
            session.Item("VALIDATEKEY") = "1"
        End If

        Return ActionResult.Success
    End Function

    <CustomAction()> _
    Public Shared Function OpenFileChooser(ByVal session As Session) As ActionResult
        session.Log("Begin OpenFileChooser Custom Action")

        Dim thrFileChooser As System.Threading.Thread = New Threading.Thread(Sub() GetFile(session))

        ' The Windows Forms dialogs need a single-threaded apartment. Join blocks the action until
        ' the dialog closes, so the session is updated before the action returns.
        thrFileChooser.SetApartmentState(System.Threading.ApartmentState.STA)
        thrFileChooser.Start()
        thrFileChooser.Join()

        session.Log("End OpenFileChooser Custom Action")

        Return ActionResult.Success
    End Function


    Private Shared Sub GetFile(ByVal session As Session)
        Dim f As New OpenFileDialog
        If f.ShowDialog() = DialogResult.OK Then
            session.Item("FILEPATH") = f.FileName
        End If

    End Sub

    <CustomAction()> _
    Public Shared Function OpenDirectoryChooser(ByVal session As Session) As ActionResult
        session.Log("Begin OpenDirectoryChooser Custom Action")

        Dim thrDirectoryChooser As System.Threading.Thread = New Threading.Thread(Sub() GetDirectory(session))

        ' Same STA thread and Join as OpenFileChooser. If the user cancels, NWINSTALLDIR is left
        ' unchanged.
        thrDirectoryChooser.SetApartmentState(System.Threading.ApartmentState.STA)
        thrDirectoryChooser.Start()
        thrDirectoryChooser.Join()

        session.Log("End OpenDirectoryChooser Custom Action")

        Return ActionResult.Success
    End Function


    Private Shared Sub GetDirectory(ByVal session As Session)
        Dim f As New FolderBrowserDialog
        ' Opens at the folder already chosen, if there is one.
        If Not String.IsNullOrEmpty(session.Item("NWINSTALLDIR")) Then
            f.SelectedPath = session.Item("NWINSTALLDIR")
        End If
        If f.ShowDialog() = DialogResult.OK Then
            session.Item("NWINSTALLDIR") = f.SelectedPath
        End If

    End Sub

    ''' <summary>
    '''  Check the registration details provided by the installer
    ''' </summary>
    ''' <param name="productName">The product name</param>
    ''' <param name="companyName">The company name</param>
    ''' <param name="productKey">The product key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckInstallerValues(ByVal productName As String, ByVal companyName As String, ByVal productKey As String) As Boolean
        _licenceData.Product = productName
        _licenceData.Company = companyName
        _licenceData.SerialNo = productKey
        Return CheckInstallerValues(_licenceData)
    End Function

    ''' <summary>
    '''  Check the registration details provided by the installer
    ''' </summary>
    ''' <param name="licenceData">The licence data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckInstallerValues(ByVal licenceData As XGLicenceData) As Boolean


        'Unpack the serial number
        Dim status As Boolean = Not String.IsNullOrEmpty(DecodeSerialNumber(licenceData).Trim)
        ' DecodeSerialNumber must run first because it sets CompanyNameLengthCheck and
        ' CompanyNameCharacterCheck. The length test must come before the check letter so that
        ' positions 1..length exist in the name.
        If status Then
            'Does the number of characters in the Company name equal the hidden value?
            If licenceData.Company.Length <> licenceData.CompanyNameLengthCheck Then
                licenceData.ErrorType = CInt(ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber)
                Return False
            End If

            'Construct the check character for the company name without spaces.
            'Cannot use replace company.replace(oldchar, newchar) because the system crashes if newchar is not given
            'It does not default to empty. So I have to replace space with char # and afterwards it will unsed.
            If GetCheckLetter(1, licenceData.CompanyNameLengthCheck, licenceData.Company.Replace(" ", "#")) <> licenceData.CompanyNameCharacterCheck Then
                ' A space is replaced by "#", whose code (35) is below 60, so ConvertInTo036 gives
                ' it 35-48 = -13. Example: "AB C" sums 10+11-13+12 = 20, so the check letter is
                ' "K". Lowercase letters would give different values, which is why callers
                ' upper-case the name first.
                licenceData.ErrorType = CInt(ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber)
                Return False
            End If

            If licenceData.ExpiryDate > Date.Now Then
                licenceData.ErrorType = CInt(ErrorTypes.SerialNumberHasExpired)
                Return False
            End If
        Else
            licenceData.ErrorType = CInt(ErrorTypes.InvalidSerialNumber)
        End If

        Return status
    End Function

    ''' <summary>
    ''' Get licence details from the registry
    ''' </summary>
    ''' <param name="product">Name of the program</param>
    ''' <returns> Success or failure</returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistrationDetails(ByVal product As String) As XGLicense.XGLicenceData
        Dim lData As New XGLicense.XGLicenceData

        lData.Product = product.ToUpperInvariant()
        lData.Company = GetFromRegistry(product, XGREG_COMPANYNAME)
        lData.SerialNo = GetFromRegistry(product, XGREG_SERIALNUMBER)
        lData.AppDir = GetFromRegistry(product, XGREG_APPDIR)
        lData.LocalAppDir = GetFromRegistry(product, XGREG_LOCALAPPDIR)

        ' Without a stored company and key nothing can be checked, so the hash and install date
        ' are not read.
        If String.IsNullOrEmpty(lData.Company) OrElse String.IsNullOrEmpty(lData.SerialNo) Then
            lData.ErrorType = CInt(ErrorTypes.ProductIsNotInstalled)
            Return lData
        End If

        If Not CheckInstallerValues(lData) Then
            Return lData
        End If

        lData.HashKey = GetFromRegistry(product, XGREG_HASHKEY)

        'Check the install date data is valid
        lData.InstallDate = GetFromRegistryAsDateTime(product, XGREG_INSTALLDATE)
        ' A missing or unparseable install date is reported as an expired licence, and so is a
        ' date in the future.
        If Not lData.InstallDate.HasValue Then
            lData.ErrorType = CInt(ErrorTypes.SerialNumberHasExpired)
            Return lData
        End If
        If lData.InstallDate.Value > Date.Now() Then
            lData.ErrorType = CInt(ErrorTypes.SerialNumberHasExpired)
            Return lData
        End If

        ' Must follow the install date checks, because CheckExpiryDate reads InstallDate.Value.
        If Not CheckExpiryDate(lData) Then
            Return lData
        End If
        Return lData
    End Function

    ''' <summary>
    ''' Decode the serial number
    ''' </summary>
    ''' <param name="licenceData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function DecodeSerialNumber(ByVal licenceData As XGLicenceData) As String
        ' Arrays are indexed 1 to 36, and slot 0 is unused. intUCTransform column 1 holds pattern
        ' values and column 2 original positions.
        Dim intTransform(36) As Integer
        Dim charTransform(36) As String
        Dim intUCTransform(36, 2) As Integer
        Dim sReturn As String = String.Empty

        ' The key is five blocks of five characters. The first character of block 1 chooses the
        ' pattern. The fifth characters of blocks 2, 4 and 5 are check letters. The remaining 21
        ' characters are the scrambled payload.
        Try

            ' A blank key, product or company name returns an empty string, which
            ' CheckInstallerValues reports as an incorrect product key.
            ' The Status tells the licence file functions that nothing was decoded.
            If Trim(licenceData.SerialNo) = String.Empty Or Trim(licenceData.Product) = String.Empty Or Trim(licenceData.Company) = String.Empty Then
                licenceData.Status = "INCORRECT"
                Return sReturn
            End If

            'intNumber(0) is not used. It will contain the number of parameters.
            Dim strNumber(SerialNumberBlocks) As String
            'Unpack the serial number and place parameters in the list
            UnpackSerialNumber(licenceData.SerialNo, strNumber)

            'Construct the pattern which was used to encrypt 
            'the flag characters to create the transform array.
            Dim pattern As String = GetPattern(strNumber(1).Substring(0, 1).Trim)
            'Get the list of convert integers
            GetConvertInteger(pattern, intTransform, 36)

            'Unconvert the unencrypted data in chars book blocks 1 , 2, 3, 4, & 5 chars 4,5.  4th char in block 2
            Dim stringToConvert As String = strNumber(1).Substring(1, 4).Trim()
            ' The payload is block 1 characters 2-5, blocks 2, 4 and 5 characters 1-4, and all of
            ' block 3: 4+4+5+4+4 = 21 characters. The check letters below index this string with
            ' the flag character in front, so positions 1-22 must stay in this order.
            stringToConvert &= strNumber(2).Substring(0, 4).Trim()
            stringToConvert &= strNumber(3).Substring(0, 5).Trim()
            stringToConvert &= strNumber(4).Substring(0, 4).Trim()
            stringToConvert &= strNumber(5).Substring(0, 4).Trim()

            '(option 1)  do the check character method using block#1 4th char block2, the productname and the companyname
            Dim checkChar As String = GetCheckLetter(1, 9, strNumber(1).Substring(0, 1).Trim & stringToConvert.Trim)
            ' Check letters cover the flag character plus payload positions 1-9, 10-18 and 19-22,
            ' in that order. Each one must equal the fifth character of block 2, 4 or 5. Returning
            ' an empty string here makes CheckInstallerValues report an incorrect product key.
            If Not Trim(checkChar) = strNumber(2).Substring(4, 1).Trim() Then
                licenceData.Status = "INCORRECT 1"
                Return String.Empty
            End If

            'Try and do the check character method using block#1, 4th char block2, the licence number
            Dim checkChar1 As String = GetCheckLetter(10, 18, strNumber(1).Substring(0, 1).Trim & stringToConvert.Trim)
            If Not checkChar1.Trim = strNumber(4).Substring(4, 1).Trim Then
                licenceData.Status = "INCORRECT 2"
                Return String.Empty
            End If

            'Try and do the check character method using block1, the last char of block2, the productname and the licence number.
            Dim checkChar2 As String = GetCheckLetter(19, 22, strNumber(1).Substring(0, 1).Trim & stringToConvert.Trim)
            If Not checkChar2.Trim = strNumber(5).Substring(4, 1).Trim Then
                licenceData.Status = "INCORRECT 3"
                Return String.Empty
            End If

            ' After unscrambling, character 0-10 are the 11 flags. 11 is the company name length
            ' and 12 its check letter. 13 and 19-20 are the licence number. 14 and 15 are the
            ' install-by parts. 16 is the day/month code, 17 the product id and 18 the year
            ' offset.
            Dim convertedString = UnconvertChars(stringToConvert.Trim, charTransform, intTransform, 36, intUCTransform)

            ' CheckInstallerValues only tests whether this string is empty. The values it uses
            ' later are the ones stored on licenceData below.
            sReturn = convertedString.Substring(0, 11)
            sReturn = sReturn & "#" & ConvertInTo036(convertedString.Substring(11, 1)) & ":" & ConvertInTo036(convertedString.Substring(12, 1))
            sReturn = sReturn & "#" & ConvertInTo036(convertedString.Substring(14, 1)) & "/" & ConvertInTo036(convertedString.Substring(15, 1))
            sReturn = sReturn & "#" & ConvertInTo036(convertedString.Substring(16, 1))
            sReturn = sReturn & "#" & GetSystemNameFromID(convertedString.Substring(17, 1), licenceData)
            ' The year is a base-36 offset from 2000: "K" (20) gives 2020.
            sReturn = sReturn & "#" & (ConvertInTo036(convertedString.Substring(18, 1)) + 2000).ToString
            sReturn = sReturn & "#" & UnConvertLicenceNo(convertedString.Substring(13, 1) & convertedString.Substring(19, 2))

            'Extract the data from the DCAT parameters.
            licenceData.Flags = convertedString.Substring(0, 11)
            licenceData.Product = GetSystemNameFromID(convertedString.Substring(17, 1), licenceData)
            licenceData.Year = (ConvertInTo036(convertedString.Substring(18, 1)) + 2000).ToString
            licenceData.LicenceNo = UnConvertLicenceNo(convertedString.Substring(13, 1) & convertedString.Substring(19, 2))
            licenceData.SerialNo = licenceData.SerialNo.Trim()

            licenceData.Status = ExtentionStatus(licenceData.Product, licenceData.Flags, 0)
            ' DaysLeft is one base-36 character, so 0-35. CheckExpiryDate reads 0 as unlimited,
            ' 1-30 as days and 31-35 as 1-5 months.
            licenceData.DaysLeft = ConvertInTo036(convertedString.Substring(16, 1))

            'Set install by date
            Dim days As Integer = ConvertInTo036(convertedString.Substring(14, 1))
            If Not days.ToString.Trim = "0" Then
                licenceData.InstallByDate = CDate(ConvertInTo036(convertedString.Substring(14, 1)).ToString.Trim & "/" & ConvertInTo036(convertedString.Substring(15, 1)).ToString.Trim & "/" & _licenceData.Year)
                licenceData.InstallByDate = DateAdd(DateInterval.Year, 100, Date.Now)
            End If

            ' A single base-36 character, so the company name length this key can encode is 0 to
            ' 35. The check letter at 431 is compared as a character, not converted.
            licenceData.CompanyNameLengthCheck = ConvertInTo036(convertedString.Substring(11, 1))
            licenceData.CompanyNameCharacterCheck = convertedString.Substring(12, 1)


        Catch ex As Exception
        End Try

        Return sReturn
    End Function

    Public Shared ReadOnly Property SerialNumberBlocks
        Get
            Return (intSNBlocks)
        End Get
    End Property
    Public Shared ReadOnly Property SerialNumberBlockLength
        Get
            Return (intSNLength)
        End Get
    End Property

    Private Shared Sub UnpackSerialNumber(ByRef serialNumber As String, ByVal serialNo() As String)
        Dim len As Integer = serialNumber.Length
        ' An unseparated key of 25 characters is cut every five: block 3 is Substring(10, 5), i.e.
        ' characters 11-15.
        If len = SerialNumberBlocks * SerialNumberBlockLength Then
            'Serial number is unseparated into five blocks
            For strInc As Integer = 1 To SerialNumberBlocks
                serialNo(strInc) = serialNumber.Substring((strInc - 1) * SerialNumberBlocks, SerialNumberBlockLength)
            Next
            Exit Sub
        End If

        ' A hyphenated key is 25 + 4 = 29 characters. Any other length leaves the blocks as
        ' Nothing. The first Substring in DecodeSerialNumber then throws, and its catch returns an
        ' empty string.
        If len = SerialNumberBlocks * SerialNumberBlockLength + SerialNumberBlocks - 1 Then
            'serial number is separated by -
            'ignoring white space at the start
            Dim hyphenAt() As String = serialNumber.Split(CChar("-"))
            For strInc As Integer = 1 To SerialNumberBlocks
                serialNo(strInc) = hyphenAt(strInc - 1)
            Next

        End If
    End Sub


    ''' <summary>
    ''' Determine the coded pattern to be used to encrypt the official software name
    ''' </summary>
    ''' <param name="id">virtual id of the software </param>
    ''' <returns>the coded pattern to be used to encrypt the official software name</returns>
    ''' <remarks></remarks>
    Private Shared Function GetPattern(ByRef id As String) As String

        ' Keyed on the upper-cased first character of the key. Each case returns a fixed
        ' 36-character pattern that must match the one used to create keys.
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
            ' Any character other than A-Z or 0-9 gives an empty pattern.
            Case Else
                Return String.Empty
        End Select
    End Function


    ''' <summary>
    ''' Convert a string into a series of integers.  The integers 
    ''' are from 0 to 36 and they are determined by the vale o f the
    ''' strChar.  Dim intPattern(36) ' The coded pattern to be used to encrypt the official software name.
    ''' </summary>
    ''' <param name="pString">Pattern to be converted</param>
    ''' <param name="convertInteger">List of integers to which the characters are to be converted.Coded Pattern of integers</param>
    ''' <param name="intNo">Number of non blank character in strChar passed BY REFERENCE(place holder)</param>
    ''' <returns>Success or Failure of the unconversion of string</returns>
    ''' <remarks></remarks>
    Private Shared Function GetConvertInteger(ByRef pString As String, ByRef convertInteger() As Integer, ByRef intNo As Integer) As Boolean
        Try
            Dim strLocalChar As String = pString.Trim
            ' A pattern may have at most intNo + 1 characters; a longer one leaves the array
            ' untouched and returns False.
            If strLocalChar.Length > (intNo + 1) Then
                Return False
            End If

            'Initialize
            For intInc As Integer = 1 To intNo
                ' Every slot is reset to -1 first, so an empty pattern (unknown flag character)
                ' leaves the whole transform at -1.
                convertInteger(intInc) = -1
            Next intInc

            'Update the array intConvertChar(36)
            For intInc As Integer = 1 To strLocalChar.Length
                convertInteger(intInc) = ConvertInTo036(strLocalChar.Substring(intInc - 1, 1))
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Convert a character to an integer.  The integers are from zero to thirty-six 
    ''' </summary>
    ''' <param name="chChar">Character to be converted</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ConvertInTo036(ByRef chChar As String) As Integer
        Try
            ' Maps "0"-"9" to 0-9 and "A"-"Z" to 10-35; for example "K" is 75-65+10 = 20. Any code
            ' below 60 is treated as a digit. Lowercase input gives values above 35. An empty or
            ' blank string makes Asc throw, so the result is 0.
            Dim i As Integer = Asc(chChar.Trim)
            If i < 60 Then 'Asc("0") = 48
                ConvertInTo036 = i - 48
            Else   'Asc("A") = 65
                ConvertInTo036 = i - 65 + 10
            End If
        Catch ex As Exception
            ConvertInTo036 = 0
        End Try
    End Function


    ''' <summary>
    ''' Calculate a check as follows:  Calculate the total number of all the numerical equivalents from 
    ''' caracter nStart to chacter nFinish in string  strString.  Convert the total remainder 36 of this 
    ''' total number to ascii and return this character.
    ''' </summary>
    ''' <param name="nStart">Start of the characters to be converted</param>
    ''' <param name="nFinish">End of the characters to be converted</param>
    ''' <param name="strString">The string to be used for the conversion</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetCheckLetter(ByRef nStart As Integer, ByRef nFinish As Integer, ByRef strString As String) As String
        Dim intSum As Integer = 0
        Try
            ' nStart and nFinish are 1-based and inclusive. If the string is too short, Substring
            ' throws and the check letter is an empty string.
            For intInc As Integer = nStart To nFinish
                intSum = intSum + ConvertInTo036(strString.Substring(intInc - 1, 1))
            Next
            ' Example: values summing to 100 give 100 Mod 36 = 28, which is "S".
            intSum = intSum Mod 36
            Return ConvertFrom036(intSum)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Convert an integer to a character (from 0 to 0 - > 0 to Z) 
    ''' </summary>
    ''' <param name="intChar">The integer to be converted</param>
    ''' <returns>Converted character</returns>
    ''' <remarks>from 0 to 36 -> 0 to Z</remarks>
    Private Shared Function ConvertFrom036(ByRef intChar As Integer) As String
        Dim sReturn As String = String.Empty
        Try
            ' Inverse of ConvertInTo036 for 0-35: 7 gives "7" and 20 gives "K".
            If intChar < 10 Then
                sReturn = Chr(intChar + 48)
            Else
                sReturn = Chr(intChar + 65 - 10)
            End If
        Catch ex As Exception
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Unconvert each character in the string string in any order using an integer pattern of conversions.  
    ''' Use the last intCheck characters in ustringToTransform to act as a check character.   First sort the
    ''' pattern of conversions in ascending order of integers and sort the characters to be unconverted
    ''' in line with the same pattern if the ascending order. Then get back the result of the characters 
    ''' to be unconverted by subtracting the pattern of conversions from the order of characters to be 
    ''' unconverted.  This is the way I preserved it though.  Use intUCTransform to reconstruct the original 
    ''' string AnUnconvertChar() from the ordered unconverted characters AuConvertChar() by converting the ordered individual 
    ''' characters into integers using AIntConvertInteger and sort them back into their transform order in
    ''' and unconvert them to their original ascii character value.
    ''' </summary>
    ''' <param name="ustring">String to be unconverted</param>
    ''' <param name="convertInteger">List of integers to which the characters are to be converted.Coded Pattern of integers</param>
    ''' <param name="intNo">Number of non blank character in ustring.  Passed BY REFERENCE(place holder)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function UnconvertChars(ByRef ustring As String, ByRef convertChar() As String, ByRef convertInteger() As Integer, ByRef intNo As Integer, ByRef intUCTransform(,) As Integer) As String
        Dim unconvertChar(100) As String
        Dim conStr As String = String.Empty
        Dim uConvertString As String = String.Empty
        Try
            ' intNo is 36 and the arrays are indexed 1 to 36, so at most 37 characters are
            ' accepted. The 21-character payload fits.
            Dim intString As Integer = ustring.Length
            If intString > intNo + 1 Then
                MsgBox("Unconvert string is too long : " & intString.ToString.Trim, MsgBoxStyle.Exclamation, "lorroRen Software Registration")
                Return String.Empty
            End If

            'Make sure that the first section of code initializes the array to blank space
            For intInc As Integer = 1 To intNo
                convertChar(intInc) = String.Empty
                unconvertChar(intInc) = String.Empty
            Next
            uConvertString = String.Empty

            For intInc As Integer = 1 To intString
                intUCTransform(intInc, 1) = convertInteger(intInc)
                intUCTransform(intInc, 2) = intInc
            Next
            'Now do a selection sort
            Dim intTemp As Integer
            Dim intDone As Integer
            ' Selection sort on the pattern values, carrying each value's original position in
            ' column 2. Equal values keep their order because only a strictly smaller value
            ' replaces the current minimum.
            For i As Integer = 1 To intString
                intTemp = intUCTransform(i, 1)
                Dim k As Integer = i
                For intDone = i To intString
                    If intUCTransform(intDone, 1) < intTemp Then
                        k = intDone
                        intTemp = intUCTransform(intDone, 1)
                    End If
                Next
                'K is the index of the smallest element
                intDone = intUCTransform(i, 1)
                intUCTransform(i, 1) = intUCTransform(k, 1)
                intUCTransform(k, 1) = intDone
                intDone = intUCTransform(i, 2)
                intUCTransform(i, 2) = intUCTransform(k, 2)
                intUCTransform(k, 2) = CInt(intDone)
            Next

            'Reconstruct the original string
            For i As Integer = 1 To intString
                ' The i-th character of the scrambled string goes back to the position that held
                ' the i-th smallest pattern value, which undoes the permutation.
                unconvertChar(intUCTransform(i, 2)) = ustring.Substring(i - 1, 1)
            Next

            ' Empty slots are skipped, so conStr holds only the positions that were filled, in
            ' position order.
            For i As Integer = 1 To intNo
                conStr = conStr & unconvertChar(i).Trim
            Next
            For i As Integer = 1 To intString
                ' Each character is shifted back by its pattern value, wrapping modulo intNo (36).
                ' Example: "C" (12) with pattern value 20 gives -8+36 = 28, which is "S".
                Dim intConv As Integer = ConvertInTo036(conStr.Substring(i - 1, 1)) - convertInteger(i)
                If intConv < 0 Then intConv = intConv + intNo
                If intConv < 10 Then
                    convertChar(i) = intConv.ToString.Trim
                Else
                    convertChar(i) = Chr(intConv + 65 - 10)
                End If
            Next
            For intInc As Integer = 1 To intNo
                If Not convertChar(intInc) = String.Empty Then uConvertString = uConvertString & convertChar(intInc)
            Next
        Catch ex As Exception
        Finally
        End Try
        Return uConvertString
    End Function


    ''' <summary>
    ''' Extract the product's name from the id number
    ''' </summary>
    ''' <param name="systemID">Id of the system</param>
    ''' <param name="licenceData">Licence data object that holds the product name</param>
    ''' <returns>The product's name</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSystemNameFromID(ByRef systemID As String, ByVal licenceData As XGLicenceData) As Boolean
        Try
            ' Letters map to 1-26 ("A" is 1) and digits to 27-36 ("0" is 48-21 = 27). The product
            ' name is written to licenceData as a side effect.
            If Asc(systemID) > 64 Then
                licenceData.Product = licenceData.ProductName(2, Asc(systemID) - 64)
            Else
                licenceData.Product = licenceData.ProductName(2, Asc(systemID) - 21)
            End If
            Return False
        Catch ex As Exception
            licenceData.ErrorType = 8
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Extract 4 digit string licence number from a strig of 3 characters.  The licence
    ''' number is adjusted by 1 since originally set at 0 to 0000 for historical purposes
    ''' </summary>
    ''' <param name="licNo">string of three hexidecimal number that is to be unconverted</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function UnConvertLicenceNo(ByRef licNo As String) As String
        Dim sReturn As String = String.Empty
        Try

            Dim intLicenceNo As Integer
            '13 Changed from 36 * 36 = 1296
            'Licence numbers will call up to a maximum of 46655 (ZZZ) and will add 1 to the total so that 
            'Licence number 1 is seen to start at 0000 (ZZZ == 46655)   46655 + 1 = 46656
            '36 * 36 * 36 = 46656
            intLicenceNo = ConvertInTo036(licNo.Substring(0, 1)) * 1296  '36 * 36 = 1296
            intLicenceNo = intLicenceNo + (ConvertInTo036(licNo.Substring(1, 1)) * 36)
            intLicenceNo = intLicenceNo + ConvertInTo036(licNo.Substring(2, 1)) + 1

            ' Zero-padded to five digits, so every value up to 46656 has the same width.
            If intLicenceNo < 10 Then
                sReturn = "0000" + intLicenceNo.ToString.Trim()
            Else
                If intLicenceNo < 100 Then
                    sReturn = "000" + intLicenceNo.ToString.Trim()
                Else
                    If intLicenceNo < 1000 Then
                        sReturn = "00" + intLicenceNo.ToString.Trim()
                    Else
                        If intLicenceNo < 10000 Then
                            sReturn = "0" + intLicenceNo.ToString.Trim()
                        Else
                            sReturn = intLicenceNo.ToString.Trim()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Return sReturn
    End Function


    ''' <summary>
    ''' Get the text associated with each of the parameters in the flag string
    ''' </summary>
    ''' <param name="sysName">The name of the software being checked</param>
    ''' <param name="flagsString">String of text coded parameters that may be encoded</param>
    ''' <param name="opt">Integer field which indicates whether the whole string must be 
    ''' expanded and read contained in the array (option = 0) or only a part of the array
    ''' 1 item only </param>
    ''' <returns>The text associated with each  integer and can be returned for a 
    ''' parameter or for the whole flags parameter.</returns>
    ''' <remarks></remarks>
    Private Shared Function ExtentionStatus(ByRef sysName As String, ByRef flagsString As String, ByRef opt As Integer) As String
        ' Each entry lists options as "<code>text" pairs for one flag position. Positions without
        ' a list stay "NOT DEFINED".
        Dim strPara(12) As String
        Dim strReturn As String = "NOT DEFINED"
        Try
            Dim i As Short
            For i = 1 To 12
                strPara(i) = "NOT DEFINED"
            Next

            Select Case sysName.Trim.ToUpper
                Case "CAMSV5"                                       '1
                    strPara(1) = "<1>YES<2>NO"
                Case "PHOTO LIBRARY"                                '2
                    strPara(1) = "<1>FULL<2>VIEWER"
                Case "LIBRARYLINK"                                  '3
                    strPara(1) = "<1>FULL<2>VIEWER"
                Case "SMS"                                          '4
                    strPara(1) = "<1>SITE"
                    strPara(2) = "<1>MAINT<2>SURVEY<3>MAINT;SURVEY"
                    strPara(3) = "<1>CONS<2>APP<3>CONS;APP"
                    strPara(4) = "<1>GRANT<2>STOCK<3>BUDGET<4>BUDGET;STOCK<5>BUDGET;STOCK;GRANT"
                    strPara(5) = "<1>JOB<2>CONTRACTOR<3>JOB;CONTRACTOR"
                    strPara(11) = "<1>GIS"
                Case "ARCSQUIRREL"                                  '5
                    For j As Integer = 1 To 999
                        strPara(1) = strPara(1) + "<" + j.ToString + ">" + j.ToString
                    Next
                Case "CMSI"                                         '6
                    strPara(1) = "<1>CMSi<2>AMS<3>CMSi;AMS"
                    strPara(2) = "<1>Yes<2>No"
                    strPara(3) = "<1>Yes<2>No"
                    strPara(4) = "<1>Yes<2>No"
                    strPara(5) = "<1>Yes<2>No"
                    strPara(6) = "<1>Yes<2>No"
                    strPara(7) = "<1>Yes<2>No"
                    strPara(8) = "<1>Yes<2>No"
                    strPara(9) = "<1>Yes<2>No"
                    strPara(10) = "<1>Yes<2>No"
                    strPara(11) = "<1>Yes<2>No"
            End Select
            ' opt 0 expands the whole flag string; any other value returns the raw option list for
            ' that position.
            If (opt = 0) Then
                strReturn = ExpandFlags(strPara, flagsString)
            Else
                strReturn = strPara(opt)
            End If
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Find the number of parameters in an encryption string and the text associated with each one or in some
    ''' cases for the one that is required.
    ''' </summary>
    ''' <param name="para">text representation of the flags</param>
    ''' <param name="flags">encoded flag string</param>
    ''' <returns>decoded version of the flag string</returns>
    ''' <remarks>in strPara() is placed the text associated with each  integer in flag and can be returned </remarks>
    Private Shared Function ExpandFlags(ByRef para() As String, ByRef flags As String) As String
        Dim retString As String = String.Empty
        Try
            ' Matched option texts are returned as ";text;text;". If nothing matched, the result
            ' is empty.
            retString = ";"
            For i As Integer = 1 To 12
                Dim sPara As String = flags.Substring(i - 1, 1)
                ' Looks up the flag character as "<c>" in that position's option list, and takes
                ' the text up to the next "<" or to the end.
                Dim intStart As Integer = para(i).IndexOf("<" + Trim(sPara) + ">", 0)
                If intStart > 0 Then
                    Dim intEnd As Integer = para(i).IndexOf("<", intStart)
                    intStart = intStart + sPara.Trim.Length + 2
                    If intEnd > 0 Then 'La prochaine option existe
                        retString = retString + para(i).Substring(intStart, intEnd - intStart) + ";"
                    Else    ' C'est la derniere option
                        retString = retString + para(i).Substring(intStart, para(i).ToString.Length - intStart + 1) + ";"
                    End If
                End If
            Next i
            If Trim(retString) = ";" Then retString = String.Empty
        Catch ex As Exception
        End Try
        Return retString
    End Function


    ''' <summary>
    ''' The key\item must be in the 
    ''' form Hkey_Lockal_Machine\ ...\..., 
    ''' but the \\ in the key can be single \.
    ''' </summary>
    ''' <param name="sKey">Key to be read</param>
    ''' <param name="sItem">item in the key</param>
    ''' <returns>value of key\item</returns>
    ''' <remarks></remarks>
    Private Shared Function GetRegStr(ByRef sKey As String, ByRef sItem As String) As String
        Dim hKey As Integer
        Dim strReturn As String = Space(255)
        Dim lenReturn As Integer = 255
        Dim nRet As Integer
        Dim nType As Integer

        Try
            ' Reads from HKEY_LOCAL_MACHINE with read-only access through the ANSI API, with a
            ' 255-character buffer.
            nRet = RegOpenKeyEx(HKEY_LOCAL_MACHINE, sKey, 0, KEY_READ, hKey)

            If nRet = ERROR_SUCCESS Then
                '       Modify by XG which allow Data to be removed and new data entered and overwrite the previous exist data.
                RegQueryValueExStr(hKey, sItem, 0, nType, strReturn, lenReturn)
                ' lenReturn comes back as the byte count including the terminating null, so one
                ' character is dropped. For "ABC" lenReturn is 4 and the result is "ABC".
                GetRegStr = strReturn.Substring(0, lenReturn - 1)
            Else
                GetRegStr = String.Empty
            End If
        Catch ex As Exception
            GetRegStr = String.Empty
        Finally
            ' The handle is closed only if RegOpenKeyEx set it.
            If (Not hKey = 0) Then RegCloseKey(hKey)
        End Try

    End Function

    ''' <summary>
    '''  The MAC address of the network card
    ''' </summary>
    ''' <returns>MAC address of the network card</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetMacAddress() As String
        GetMacAddress = String.Empty
        Dim ifaceArray() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim netCards As New List(Of String)
        For Each iface As NetworkInterface In ifaceArray
            ' Keeps interfaces whose type name starts with LOCAL, WIRE or ETHER (for example
            ' Ethernet and Wireless80211) and skips the rest.
            If (iface.NetworkInterfaceType.ToString.ToUpperInvariant.StartsWith("LOCAL") _
                  OrElse iface.NetworkInterfaceType.ToString.ToUpperInvariant.StartsWith("WIRE")) Then
            ElseIf (Not iface.NetworkInterfaceType.ToString.ToUpperInvariant.StartsWith("ETHER")) Then
                Continue For
            End If
            netCards.Add(iface.GetPhysicalAddress.ToString)
        Next iface

        'Sort the array to control the order of the operation
        netCards.Sort()
        ' The list is sorted first so the concatenation does not depend on adapter enumeration
        ' order. Addresses are joined with no separator. A machine with no matching adapter gives
        ' an empty string.
        For Each macAddress As String In netCards
            GetMacAddress = GetMacAddress & macAddress
        Next
        Return GetMacAddress
    End Function

#End Region

#Region "For Installer"
    'Install date                       XG     N/A         DateTime
    'Registration Date                  XG     N/A         DateTime
    'Registration code                  XG     N/A         64 bits
    'Licence Key                XG     N/A         40 bits
    'Company name                       XG Override N/A        < 18 bytes Alpha numeric
    Private Shared Function RegisterProduct(ByVal productName As String, ByVal companyName As String, ByVal productKey As String) As Boolean
        _licenceData.Product = productName
        _licenceData.Company = companyName
        _licenceData.SerialNo = productKey

        Return RegisterProduct(_licenceData)
    End Function

    ''' <summary>
    ''' Register the product
    ''' </summary>
    ''' <param name="licenceData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RegisterProduct(ByVal licenceData As XGLicenceData) As Boolean
        ' The hash is tied to this machine's adapter addresses.
        Dim macAddress As String = GetMacAddress()
        Dim tmpInstallDate As String = GetFromRegistry(licenceData.Product, XGREG_INSTALLDATE)
        ' An existing parseable install date is kept, so a reinstall does not restart the licence
        ' period. A missing value uses now. A value that does not parse leaves InstallDate as it
        ' was.
        If Not String.IsNullOrEmpty(tmpInstallDate) Then
            Dim tmpDatetime As DateTime
            If DateTime.TryParse(tmpInstallDate, tmpDatetime) Then
                licenceData.InstallDate = tmpDatetime
            End If
        Else

            licenceData.InstallDate = Date.Now()

        End If

        licenceData.HashKey = licenceData.GenerateHash(macAddress)
        Return True

    End Function

    ''' <summary>
    ''' Get data as DateTime from the registry
    ''' </summary>
    ''' <param name="regItem">Name of the sub folder in the registry</param>
    ''' <returns>Date time stored in registry</returns>
    ''' <remarks></remarks>
    Private Shared Function GetFromRegistryAsDateTime(ByVal product As String, ByVal regItem As String) As DateTime?
        Try
            ' Values live under SOFTWARE\<vendor>\<product> in HKEY_LOCAL_MACHINE. Registry key
            ' names are case-insensitive, so the product's case does not matter here.
            Dim regKey As String = "SOFTWARE\lorroRen BRAVANIA Ltd." & "\" & product
            Dim retVal As DateTime?
            Dim regData As String = GetRegStr(regKey, regItem)
            ' Returns Nothing for a missing, empty or unparseable value.
            If Not String.IsNullOrEmpty(regData) Then
                Dim tmpDtm As New DateTime

                If Not DateTime.TryParse(regData, tmpDtm) Then
                    retVal = Nothing
                Else
                    retVal = tmpDtm
                End If

            End If

            GetFromRegistryAsDateTime = retVal
        Catch ex As Exception
            GetFromRegistryAsDateTime = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Get data from the registry
    ''' </summary>
    ''' <param name="regItem">Name of the sub folder in the registry</param>
    ''' <returns>String stored in registry</returns>
    ''' <remarks></remarks>
    Private Shared Function GetFromRegistry(ByVal product As String, ByVal regItem As String) As String
        Try
            Dim regKey As String = "SOFTWARE\lorroRen BRAVANIA Ltd." & "\" & product
            GetFromRegistry = GetRegStr(regKey, regItem)
        Catch ex As Exception
            GetFromRegistry = String.Empty
        End Try
    End Function

    ''' <summary>
    '''  Check whether the present date is passed the expiry date
    ''' </summary>
    ''' <param name="licenceData">The licence data</param>
    ''' <returns>Expired or within time frame</returns>
    ''' <remarks></remarks>
    Private Shared Function CheckExpiryDate(ByVal licenceData As XGLicenceData) As Boolean
        'Check for date expired
        Dim presentDate As Date = Date.Now
        ' Zero means no expiry, so the date is set 100 years ahead and the remaining-days recount
        ' is skipped.
        If licenceData.DaysLeft = 0 Then
            licenceData.ExpiryDate = DateAdd(DateInterval.Year, 100, presentDate)
            Return True
        ElseIf licenceData.DaysLeft > 30 Then
            ' Values above 30 count months from the install date: DaysLeft 42 gives 12 months.
            ' InstallDate must have a value; GetRegistrationDetails checks that first.
            licenceData.ExpiryDate = DateAdd(DateInterval.Month, licenceData.DaysLeft - 30, licenceData.InstallDate.Value)
        Else
            licenceData.ExpiryDate = DateAdd(DateInterval.Day, licenceData.DaysLeft, licenceData.InstallDate.Value)
        End If
        ' DaysLeft is overwritten with the days remaining until expiry. A negative value marks the
        ' licence expired.
        licenceData.DaysLeft = DateDiff(DateInterval.Day, presentDate, licenceData.ExpiryDate)
        If licenceData.DaysLeft < 0 Then
            licenceData.ErrorType = CInt(ErrorTypes.SerialNumberHasExpired)
            Return False
        End If
        Return True
    End Function
#End Region

End Class
