Imports XGCore.Enums
Imports System.Security.Cryptography

''' <summary>
''' Holds the fields of one licence plus its parameter slots. Also builds and checks an MD5 hash
''' that ties together the install date, the given MAC address text, the serial number, the company
''' and the product. Setting Product rebuilds the parameter slots through the overridable
''' PopulateParameters, so subclasses can supply product-specific parameters.
''' </summary>
Public Class XGLicenceData

    Private _localAppDir As String
    Private _appDir As String


    Private _status As String
    Private _installByDate As Date

    ''' <summary>
    ''' Single value given to placeholder parameters built by CreateEmptyParameters and by the
    ''' parameterless XGLicenceParameter constructor.
    ''' </summary>
    Public Const NotDefinedText As String = "NOT DEFINED"
    ''' <summary>
    ''' Prefix for placeholder titles, followed by a space and the slot index, e.g. "Parameter 4".
    ''' </summary>
    Public Const DefaultParameterText As String = "Parameter"
    ''' <summary>
    ''' Comma-separated, so the CSV constructor of XGLicenceParameter turns it into the two values
    ''' Yes and No.
    ''' </summary>
    Public Const YesNoText As String = "Yes,No"

    Private _company As String
    Private _systemID As String
    Private _licenceNo As String
    Private _serialNo As String
    Private _product As String
    Private _year As String
    Private _createDate As Date
    Private _expiryDate As Date
    Private _restrictedUse As Integer
    Private _trialPeriod As Integer
    Private _errorType As ErrorTypes = ErrorTypes.None
    Private _installerType As InstallerTypes = InstallerTypes.Original
    Private _flags As String
    Private _userName As String
    Private _daysLeft As Long

    ''' <summary>
    ''' VB bounds are inclusive, so this is 3 by 37. LoadProductNames fills only rows 1 and 2,
    ''' columns 1 to 36. ReadOnly stops the array being reassigned but not its entries being
    ''' changed.
    ''' </summary>
    Private ReadOnly _productName(2, 36) As String
    Private _companyNameLengthCheck As Integer
    Private _companyNameCharacterCheck As String
    Private _issueYear As Integer
    Private _installDate As Nullable(Of Date)
    ''' <summary>
    ''' Starts empty rather than Nothing; VerifyHash treats either as no stored hash and returns
    ''' False.
    ''' </summary>
    Private _hashKey As String = String.Empty

    Protected ReadOnly Logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger
    ''' <summary>
    ''' Upper bound 12 gives 13 slots, 0 to 12. The default PopulateParameters fills only 1 to 12,
    ''' so slot 0 stays Nothing.
    ''' </summary>
    Protected Friend ParameterArray As XGLicenceParameter() = New XGLicenceParameter(12) {}

    ''' <summary>
    ''' Only fills the product-name table; the parameter slots stay Nothing until Product is set.
    ''' </summary>
    Public Sub New()

        LoadProductNames()

    End Sub

    Public Sub New(ByVal product As String)
        Me.New()
        ' Setting Product here runs PopulateParameters, which fills the default 13-slot array.
        Me.Product = product
    End Sub

    Public Sub New(ByVal product As String, ByVal parameterCount As Integer)
        Me.New()
        Me.Product = product
        ' Bounds are inclusive, so parameterCount = 5 gives slots 0 to 5. This replaces the array
        ' the Product setter filled on the line above, so every slot of the new array starts as
        ' Nothing.
        ParameterArray = New XGLicenceParameter(parameterCount) {}
    End Sub

    Public Property Company() As String
        Get
            Return _company
        End Get
        Set(ByVal value As String)
            _company = value
        End Set
    End Property

    Public Property SystemID() As String
        Get
            Return _systemID
        End Get
        Set(ByVal value As String)
            _systemID = value
        End Set
    End Property

    Public Property LicenceNo() As String
        Get
            Return _licenceNo
        End Get
        Set(ByVal value As String)
            ' Removes spaces, hyphens and the literal two-character text \t, since VB strings have
            ' no escape sequences; e.g. "AB-12 CD" is stored as "AB12CD". A Nothing value throws
            ' NullReferenceException here.
            _licenceNo = value.Replace(" ", "").Replace("\t", "").Replace("-", "")
        End Set
    End Property

    Public Property SerialNo() As String
        Get
            Return _serialNo
        End Get
        Set(ByVal value As String)
            _serialNo = value
        End Set
    End Property

    Public Property Product() As String
        Get
            Return _product
        End Get
        Set(ByVal value As String)
            _product = value
            ' Every change of Product discards the current slots and their selected values and
            ' resets InstallerType, via the overridable PopulateParameters.
            PopulateParameters()
        End Set
    End Property

    Public Property Year() As String
        Get
            Return _year
        End Get
        Set(ByVal value As String)
            _year = value
        End Set
    End Property

    Public Property Parameters() As XGLicenceParameter()
        Get
            Return ParameterArray
        End Get
        Protected Set(ByVal value As XGLicenceParameter())
            ParameterArray = value
        End Set
    End Property

    ''' <summary>
    ''' An index past the upper bound throws IndexOutOfRangeException. The title and value getters
    ''' below also throw NullReferenceException on an empty slot, such as slot 0 after default
    ''' population.
    ''' </summary>
    Public Function GetParameter(ByVal index As Integer) As XGLicenceParameter
        Return ParameterArray(index)
    End Function

    Public Function GetParameterTitle(ByVal index As Integer) As String
        Return ParameterArray(index).Title
    End Function

    Public Function GetParameterValue(ByVal index As Integer) As String
        Return ParameterArray(index).SelectedValue
    End Function

    Public Sub SetParameterValue(ByVal index As Integer, ByVal value As String)
        ' Goes through the Parameters property, which returns the same ParameterArray; a value not
        ' in the slot's list leaves its SelectedIndex at -1.
        Parameters(index).SetSelectedValue(value)
    End Sub

    ''' <summary>
    ''' The field order must match VerifyHash exactly. Nothing fields concatenate as empty text, and
    ''' an unset install date contributes "INVALID".
    ''' </summary>
    Public Function GenerateHash(ByVal macAddresses As String) As String
        'create data string
        'hash the data string
        Dim data As String = InstallDateText & macAddresses & SerialNo & Company & Product
        ' The result is 32 lowercase hex characters, two for each byte of the 16-byte MD5 digest.
        Using md5Hash As MD5 = MD5.Create
            Return GetMd5Hash(md5Hash, data)
        End Using

    End Function

    Public Function VerifyHash(ByVal macAddresses As String) As Boolean

        ' With no stored hash, verification fails without hashing anything.
        If String.IsNullOrEmpty(HashKey) Then
            Return False
        End If

        ' Uses the same concatenation as GenerateHash, so a hash verifies only while the install
        ' date text, MAC text, serial, company and product are all unchanged.
        Dim data As String = InstallDateText & macAddresses & SerialNo & Company & Product
        Using md5Hash As MD5 = MD5.Create
            Return VerifyMd5Hash(md5Hash, data, HashKey)
        End Using

    End Function

    Public Shared Function GetMd5Hash(ByVal md5Hash As MD5, ByVal input As String) As String

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New System.Text.StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        Dim i As Integer
        For i = 0 To data.Length - 1
            ' x2 pads each byte to two digits, so byte 10 becomes "0a" and the string length stays
            ' fixed at twice the digest size.
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string.
        Return sBuilder.ToString()

    End Function 'GetMd5Hash

    ' Verify a hash against a string.
    Public Shared Function VerifyMd5Hash(ByVal md5Hash As MD5, ByVal input As String, ByVal hash As String) As Boolean
        ' Hash the input.
        Dim hashOfInput As String = GetMd5Hash(md5Hash, input)

        ' Create a StringComparer an compare the hashes.
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

        ' Ignoring case lets an uppercase stored hash match the lowercase hex from GetMd5Hash.
        If 0 = comparer.Compare(hashOfInput, hash) Then
            Return True
        Else
            Return False
        End If
    End Function 'VerifyMd5Hash

    ''' <summary>
    ''' Stores the caller's array itself, not a copy, so later changes made through either reference
    ''' are shared.
    ''' </summary>
    Friend Sub SetParameters(ByVal paramsArray As XGLicenceParameter())
        ParameterArray = paramsArray
    End Sub

    ''' <summary>
    ''' Default layout: placeholder slots 1 to 12, titled "Parameter 1" to "Parameter 12", while
    ''' overrides can build product-specific slots instead. The array needs an upper bound of at
    ''' least 12, or CreateEmptyParameters throws IndexOutOfRangeException.
    ''' </summary>
    Protected Friend Overridable Sub PopulateParameters()
        ClearParameters()
        InstallerType = InstallerTypes.Original
        CreateEmptyParameters(1, 12)
    End Sub

    Protected Friend Sub ClearParameters()
        ' Uses the array's actual bounds, so it works for any size set by the constructor or by
        ' SetParameters.
        For index As Integer = ParameterArray.GetLowerBound(0) To ParameterArray.GetUpperBound(0)
            ParameterArray(index) = Nothing
        Next
    End Sub

    Protected Friend Function CreateUntitledParameter(ByVal index As Integer, ByVal values As String) As XGLicenceParameter
        ' E.g. index 3 with "Yes,No" gives the title "Parameter 3" and the values Yes and No.
        Return New XGLicenceParameter(String.Format("{0} {1}", DefaultParameterText, index), values)
    End Function

    Protected Friend Sub CreateEmptyParameters(ByVal lowerBound As Integer, ByVal upperBound As Integer)
        ' The range is inclusive. Each slot gets a fresh parameter whose only value is "NOT
        ' DEFINED", selected through the default index 0.
        For index = lowerBound To upperBound
            ParameterArray(index) = New XGLicenceParameter(String.Format("{0} {1}", DefaultParameterText, index), NotDefinedText)
        Next
    End Sub

    Private Sub LoadProductNames()

        Try
            ' Chr(index + 64) gives ASCII A to Z for columns 1 to 26.
            For index = 1 To 26
                _productName(1, index) = Chr(index + 64)
            Next

            ' Digits follow at columns 27 to 36 via Chr(index + 48), so column 27 holds "0" and
            ' column 36 holds "9".
            For index = 0 To 9
                _productName(1, 27 + index) = Chr(index + 48)
            Next

            ' Row 2 lines up with row 1 by column, giving a name for each column character; empty
            ' strings mark columns that have no name.
            _productName(2, 1) = "COMBINED"
            _productName(2, 2) = "ADDRESS FINDER"
            _productName(2, 3) = "HBSMR"
            _productName(2, 4) = "PHOTO LIBRARY"
            _productName(2, 5) = "CAMS"
            _productName(2, 6) = "SMS"
            _productName(2, 7) = "LIBRARYLINK"
            _productName(2, 8) = "CAMSV5"
            _productName(2, 9) = "ARCSQUIRREL"
            _productName(2, 10) = String.Empty
            _productName(2, 11) = String.Empty
            _productName(2, 12) = "CMSI"
            _productName(2, 13) = "CONSTRAINT CHECKER"
            _productName(2, 14) = "LICENCE BUILDER"
            _productName(2, 15) = String.Empty
            _productName(2, 16) = String.Empty
            _productName(2, 17) = String.Empty
            _productName(2, 18) = String.Empty
            _productName(2, 19) = String.Empty
            _productName(2, 20) = String.Empty
            _productName(2, 21) = String.Empty
            _productName(2, 22) = String.Empty
            _productName(2, 23) = String.Empty
            _productName(2, 24) = String.Empty
            _productName(2, 25) = String.Empty
            _productName(2, 26) = String.Empty
            _productName(2, 27) = String.Empty
            _productName(2, 28) = String.Empty
            _productName(2, 29) = String.Empty
            _productName(2, 30) = String.Empty
            _productName(2, 31) = String.Empty
            _productName(2, 32) = String.Empty
            _productName(2, 33) = String.Empty
            _productName(2, 34) = String.Empty
            _productName(2, 35) = String.Empty
            _productName(2, 36) = String.Empty
            
        Catch ex As Exception

        End Try


    End Sub

    Public Property ErrorType() As ErrorTypes
        Get
            Return _errorType
        End Get
        Set(ByVal value As ErrorTypes)
            _errorType = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the current ErrorType to user-facing text; enum values not listed fall through to the
    ''' generic message.
    ''' </summary>
    Private Function GetDescriptiveTextForCurrentError() As String
        Select Case _errorType
            Case ErrorTypes.None : Return "No errors detected."
            Case ErrorTypes.InvalidSerialNumber : Return "The entered product key is invalid."
            Case ErrorTypes.TrialPeriodHasExpired : Return "The trial period has expired."
            Case ErrorTypes.SerialNumberIsIncorrect : Return "The product key is incorrect."
            Case ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber : Return "The entered company name does not match the product key."
            Case ErrorTypes.SerialNumberIsIncorrectForSuppliedProduct : Return "The entered product key is not valid for thisproduct."
            Case ErrorTypes.SerialNumberHasExpired : Return "The entered product key has expired."
            Case ErrorTypes.ExpectedSystemNameIsBlank : Return "Installer configuration error - the specified product name is blank. "
            Case ErrorTypes.FailedToGetSystemNameFromId : Return "Installer configuration error - failed to retrieve product name from the product key."
            Case ErrorTypes.FailedToConvertLicenceNumber : Return "Installer configuration error - failed to convert profuvt key."
            Case ErrorTypes.ConvertAlgorithmIsTooLong : Return "Installer configuration error - convert algorithm is too long"
            Case Else : Return "Unknown error encountered"
        End Select
    End Function

    ''' <summary>
    ''' Recomputed on every read, so it follows later changes to ErrorType.
    ''' </summary>
    Public ReadOnly Property ErrorTypeDescription() As String
        Get
            Return GetDescriptiveTextForCurrentError()
        End Get
    End Property

    ''' <summary>
    ''' Only this class and its subclasses can set it; PopulateParameters resets it to Original.
    ''' </summary>
    Public Property InstallerType() As InstallerTypes
        Get
            Return _installerType
        End Get
        Protected Set(ByVal value As InstallerTypes)
            _installerType = value
        End Set
    End Property

    Public Property Flags() As String
        Get
            Return _flags
        End Get
        Set(ByVal value As String)
            _flags = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            _userName = value
        End Set
    End Property

    Public Property DaysLeft() As Long
        Get
            Return _daysLeft
        End Get
        Set(ByVal value As Long)
            _daysLeft = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the internal array itself, so callers can change its entries.
    ''' </summary>
    Public ReadOnly Property ProductName() As String(,)
        Get
            Return _productName
        End Get
    End Property

    Public Property CreateDate() As Date
        Get
            Return _createDate
        End Get
        Set(ByVal value As Date)
            _createDate = value
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            Return _expiryDate
        End Get
        Set(ByVal value As Date)
            _expiryDate = value
        End Set
    End Property

    Public Property InstallByDate() As Date
        Get
            Return _installByDate
        End Get
        Set(ByVal value As Date)
            _installByDate = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property


    Public Property RestrictedUse() As Integer
        Get
            Return _restrictedUse
        End Get
        Set(ByVal value As Integer)
            _restrictedUse = value
        End Set
    End Property

    Public Property TrialPeriod() As Integer
        Get
            Return _trialPeriod
        End Get
        Set(ByVal value As Integer)
            _trialPeriod = value
        End Set
    End Property

    Public Property CompanyNameLengthCheck() As Integer
        Get
            Return _companyNameLengthCheck
        End Get
        Set(ByVal value As Integer)
            _companyNameLengthCheck = value
        End Set
    End Property

    Public Property CompanyNameCharacterCheck() As String
        Get
            Return _companyNameCharacterCheck
        End Get
        Set(ByVal value As String)
            _companyNameCharacterCheck = value
        End Set
    End Property

    Public ReadOnly Property IssueYear() As Integer
        Get
            Return _issueYear
        End Get
    End Property

    Public Property InstallDate() As Nullable(Of Date)
        Get
            Return _installDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _installDate = value
        End Set
    End Property

    ''' <summary>
    ''' This text is part of the hashed data, so changing the format or InstallDate changes every
    ''' generated hash and stops stored hashes from verifying.
    ''' </summary>
    Public ReadOnly Property InstallDateText() As String
        Get
            If _installDate.HasValue Then
                Return _installDate.Value.ToString("yyyy-MM-dd hh:mm:ss")
            Else
                Return "INVALID"
            End If
        End Get
    End Property

    Public Property AppDir() As String
        Get
            Return _appDir
        End Get
        Set(ByVal value As String)
            _appDir = value
        End Set
    End Property

    Public Property LocalAppDir() As String
        Get
            Return _localAppDir
        End Get
        Set(ByVal value As String)
            _localAppDir = value
        End Set
    End Property

    Public Property HashKey() As String
        Get
            Return _hashKey
        End Get
        Set(ByVal value As String)
            _hashKey = value
        End Set
    End Property

    ''' <summary>
    ''' Arrays such as Parameters and ProductName are formatted by their own ToString, which gives
    ''' the type name rather than the contents. HashKey is included in the output.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("Company: {0}, SystemID: {1}, LicenceNo: {2}, SerialNo: {3}, Product: {4}, Year: {5}, Parameters: {6}, CreateDate: {7}, ExpiryDate: {8}, RestrictedUse: {9}, TrialPeriod: {10}, ErrorType: {11}, ErrorTypeDescription: {12}, InstallerType: {13}, Flags: {14}, UserName: {15}, DaysLeft: {16}, ProductName: {17}, InstallByDate: {18}, Status: {19}, IssueYear: {20}, InstallDateText: {21}, AppDir: {22}, LocalAppDir: {23}, HashKey: {24}", _
                             Company, _
                             SystemID, _
                             LicenceNo, _
                             SerialNo, _
                             Product, _
                             Year, _
                             Parameters, _
                             CreateDate, _
                             ExpiryDate, _
                             RestrictedUse, _
                             TrialPeriod, _
                             ErrorType, _
                             ErrorTypeDescription, _
                             InstallerType, _
                             Flags, _
                             UserName, _
                             DaysLeft, _
                             ProductName, _
                             InstallByDate, _
                             Status, _
                             IssueYear, _
                             InstallDateText, _
                             AppDir, _
                             LocalAppDir, _
                             HashKey)
    End Function


End Class
