Imports XGLicense
Imports SELDANIX.Cryptography
Imports XGLicensing.Exceptions

''' <summary>
''' Provides methods to read single, or multi-user licence XML files.
''' </summary>

Public Module XGValidationXML

    ''' <summary>
    ''' Nlog logger.
    ''' </summary>
    Private ReadOnly _logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()


#Region "Constants and enumerations"

    Public Enum LicenceState
        None
        Licensed
        MaxLicensesExceeded
        CheckFailed
    End Enum

    Private Const StrFilePathIsNothingOrEmpty As String = "filePath is nothing or empty."
    Private Const StrSuppliedXMLDoesNotContainASingleLicence As String = "Supplied XML does not contain a single licence"
    Private Const StrFailedToDecodeSerialNo As String = "Failed to decode serialNo"
    Private Const StrDecodedCompanyDoesNotMatchXmlCompany As String = "Decoded company does not match xml company"
    Private Const StrDecodedProductDoesNotMatchXmlProduct As String = "Decoded product does not match xml product"
    Private Const STR_MacCodeIsNothingOrEmpty As String = "macCode is nothing or empty."

#End Region

#Region "Create XML licence"

    ''' <summary>
    ''' Encrypts and save provided XDocument object to the specified filePath.
    ''' </summary>
    ''' <param name="filePath">Filepath to save XDocument as an encrypted file.</param>
    ''' <param name="xml">XDocument object to encrypt and save to file.</param>
    ''' <exception cref="System.ArgumentException">filePath is nothing or empty.</exception>
    ''' <exception cref="System.ArgumentNullException">xml is nothing.</exception>
    ''' <exception cref="System.IO.DirectoryNotFoundException">Directory does not exist.</exception>
    Public Sub EncryptXMLFile(ByVal filePath As String, ByVal xml As XDocument)
        _logger.Trace("XGValidationXML.EncryptXMLFile")

        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException(StrFilePathIsNothingOrEmpty, "filePath")
        End If

        If xml Is Nothing Then
            Throw New ArgumentNullException("xml", "xml is nothing.")
        End If

        ' A bare file name has an empty directory part, and Directory.Exists returns False for
        ' that, so such a path is rejected here.
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(filePath)) Then
            Throw New IO.DirectoryNotFoundException(IO.Path.GetDirectoryName(filePath))
        End If

        Try
            ' XDocument.ToString leaves out the XML declaration, so the encrypted text starts at
            ' the licence element.
            Dim encryptedXml As String = Cryptography.Encrypt(xml.ToString)
            ' False overwrites any existing file rather than appending to it.
            My.Computer.FileSystem.WriteAllText(filePath, encryptedXml, False)
        Catch ex As Exception
            _logger.FatalException("EncryptXMLFile: Failed", ex)
            Throw
        End Try

        _logger.Trace("XGValidationXML.EncryptXMLFile:Exit()")
    End Sub

    ''' <summary>
    ''' Decrypts the specifed file and returns an XDocument object.
    ''' </summary>
    ''' <param name="filePath">Filepath to an encrypted XML file.</param>
    ''' <returns>Returns an XDocument object associated with the supplied file.</returns>
    ''' <exception cref="System.ArgumentException">filePath is nothing or empty.</exception>
    ''' <exception cref="System.IO.FileNotFoundException">file not found.</exception>
    Public Function DecryptXMLFile(ByVal filePath As String) As XDocument
        _logger.Trace("XGValidationXML.DecryptXMLFile")

        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException(StrFilePathIsNothingOrEmpty, "filePath")
        End If

        If IO.File.Exists(filePath) = False Then
            Throw New IO.FileNotFoundException(filePath)
        End If

        Dim result As XDocument
        Try
            Dim encryptedXml As String = My.Computer.FileSystem.ReadAllText(filePath)
            Dim xml As String = Cryptography.Decrypt(encryptedXml)
            result = XDocument.Parse(xml)
        Catch ex As Exception
            _logger.FatalException("DecryptXMLFile: Failed", ex)
            Throw
        End Try

        _logger.Trace("XGValidationXML.DecryptXMLFile:Exit()")
        Return result
    End Function

    ''' <summary>
    ''' Creates an XDocument object setting values for unlockKey, company and serialNo.
    ''' </summary>
    ''' <param name="productName">product name e.g. ExcelGate</param>
    ''' <param name="company">Company name</param>
    ''' <param name="serialNo">Serial number entered by user</param>
    ''' <returns>Returns an XDocument object.</returns>
    Public Function SetXMLValues(productName As String, company As String, serialNo As String) As XDocument
        _logger.Trace("XGValidationXML.SetXMLValues")

        Dim xmlDoc As New XDocument(New XDeclaration("1.0", "utf-8", "yes"))
        Dim licenceData As New XGLicenceData
        licenceData.SerialNo = serialNo
        licenceData.Company = company
        licenceData.Product = productName

        CustomActions.DecodeSerialNumber(licenceData)
        ' An empty Status, or one that is just ";", means the serial number decoded. Any other
        ' text is treated as failure.
        If Not String.IsNullOrEmpty(licenceData.Status) AndAlso licenceData.Status <> ";" Then
            Throw New XGException(StrFailedToDecodeSerialNo)
        End If

        ' The company is checked by length only, against the length encoded in the serial number.
        If Not company.Length = licenceData.CompanyNameLengthCheck Then
            Throw New XGException("Decoded company does not match supplied company")
        End If

        ' nolicences comes from the decoded serial number, not from caller input. installdate uses
        ' the local date in yyyy-MM-dd form.
        Dim xmlLicence As XElement = New XElement(XName.Get("licence"), _
                                                  New XElement(XName.Get("product"), productName), _
                                                  New XElement(XName.Get("company"), licenceData.Company), _
                                                  New XElement(XName.Get("serialno"), serialNo), _
                                                  New XElement(XName.Get("nolicences"), CInt(licenceData.LicenceNo)), _
                                                  New XElement(XName.Get("installdate"), Date.Now.ToString("yyyy-MM-dd")))
        xmlDoc.Add(xmlLicence)

        _logger.Trace("XGValidationXML.SetXMLValues:Exit()")
        Return xmlDoc
    End Function
#End Region

#Region "Check single user licence is valid"

    ''' <summary>
    ''' Returns an XGLicenceData object filled with XML values.
    ''' </summary>
    ''' <param name="xml">XDocument object containing licence values.</param>
    ''' <returns>Returns an XGLicenceData object filled with XML values.</returns>
    Public Function ReadXMLValues(ByVal xml As XDocument) As XGLicenceData
        _logger.Trace("XGValidationXML.ReadXMLValues")

        Dim licenceData As New XGLicenceData
        ReadXMLValuesExtracted(xml, licenceData)

        _logger.Trace("XGValidationXML.ReadXMLValues: Exit", licenceData)

        Return licenceData
    End Function

    ''' <summary>
    ''' Returns the licence element so MachineLicensed can read nolicences and the licensedto
    ''' entries after the same checks.
    ''' </summary>
    Private Function ReadXMLValuesExtracted(xml As XDocument, licenceData As XGLicenceData) As XElement

        Dim xmlLicences = xml.Elements("licence")
        ' Elements on the document only sees the root element, so the count is 0 or 1. It is 0
        ' when the root is not named licence.
        If xmlLicences.Count <> 1 Then
            Throw New XGException(StrSuppliedXMLDoesNotContainASingleLicence)
        End If

        Dim licence As XElement = xmlLicences.First
        ' A missing product, company or serialno element throws NullReferenceException rather than
        ' XGException. CheckXMLRegistration does not catch that exception.
        Dim product As String = licence.Element("product").Value
        Dim company As String = licence.Element("company").Value
        Dim serialNo As String = licence.Element("serialno").Value

        licenceData.SerialNo = serialNo
        licenceData.Company = company
        licenceData.Product = product

        CustomActions.DecodeSerialNumber(licenceData)

        If Not String.IsNullOrEmpty(licenceData.Status) AndAlso licenceData.Status <> ";" Then
            Throw New XGException(StrFailedToDecodeSerialNo)
        End If

        ' Only the length of the company name is checked against the decoded value, not its
        ' characters.
        If company.Length <> licenceData.CompanyNameLengthCheck Then
            Throw New XGException(StrDecodedCompanyDoesNotMatchXmlCompany)
        End If

        Return licence
    End Function

    ''' <summary>
    ''' Checks register single user licence.
    ''' </summary>
    ''' <param name="filePath">filepath to xml licence file.</param>
    ''' <param name="licenceData">XGLicenceData object, filled by method if licence is valid.</param>
    ''' <returns>Returns LicenceState.Licensed if licence is valid.</returns>
    ''' <exception cref="System.ArgumentException">filePath is nothing or empty.</exception>
    Public Function CheckXMLRegistration(ByVal filePath As String, _
                                         ByRef licenceData As XGLicenceData) As LicenceState

        _logger.Trace("XGValidationXML.CheckXMLRegistration:Exit")

        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException(StrFilePathIsNothingOrEmpty, "filePath")
        End If

        Dim result As LicenceState = LicenceState.None

        Dim xml As XDocument = DecryptXMLFile(filePath)
        If xml IsNot Nothing Then
            Try
                licenceData = ReadXMLValues(xml)
                result = LicenceState.Licensed
            Catch ex As XGException
                result = LicenceState.CheckFailed
            End Try
        End If

        _logger.Trace("XGValidationXML.CheckXMLRegistration:Exit({0})", result)
        Return result
    End Function

#End Region

#Region "Create and check single user licence"

    Public Function NewXMLRegistration(ByVal filePath As String, _
                                       ByVal productName As String, _
                                       ByVal company As String, _
                                       ByVal serialNo As String) As LicenceState

        _logger.Trace("XGValidationXML.NewXMLRegistration:Exit")

        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException(StrFilePathIsNothingOrEmpty, "filePath")
        End If

        Dim result As LicenceState

        Try
            Dim xml As XDocument
            xml = SetXMLValues(productName, company, serialNo)
            EncryptXMLFile(filePath, xml)
            result = LicenceState.Licensed
        Catch ex As Exception
            result = LicenceState.CheckFailed
        End Try

        _logger.Trace("XGValidationXML.NewXMLRegistration:Exit({0})", result)
        Return result

    End Function


#End Region

#Region "Creates and checks multi user licence"

    ''' <summary>
    ''' Checks if multiuser machine is licensed.
    ''' </summary>
    ''' <param name="filePath">filepath to xml licence file.</param>
    ''' <param name="macCode">mac address.</param>
    ''' <param name="machineId">machine id.</param>
    ''' <param name="userName">username is not used to validate a machie</param>
    ''' <returns>Returns LicenceState.Licensed if licence is valid.</returns>
    ''' <remarks>Machine is validated on mac address or machine id. Username is saved to xml but is not used to verify a machine.</remarks>
    ''' <exception cref="System.ArgumentException">filePath is nothing or empty.</exception>
    ''' <exception cref="System.ArgumentException">macCode is nothing or empty.</exception>
    Public Function MachineLicensed(ByVal filePath As String, _
                                    ByVal macCode As String, _
                                    ByVal machineId As String, _
                                    ByVal userName As String) As LicenceState

        _logger.Trace("XGValidationXML.MachineLicensed")

        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException(StrFilePathIsNothingOrEmpty, "filePath")
        End If

        If String.IsNullOrEmpty(macCode) Then
            Throw New ArgumentException(STR_MacCodeIsNothingOrEmpty, "macCode")
        End If

        Dim result As LicenceState = LicenceState.None

        ' This is outside the Try, so a missing file, a decryption failure or unparsable XML
        ' throws to the caller instead of returning CheckFailed.
        Dim xml As XDocument = DecryptXMLFile(filePath)
        Dim licenceData As New XGLicenceData

        Try

            Dim licenced As Boolean = False

            ' Throws XGException if the serial number does not decode or the company length does
            ' not match. The Catch turns that into CheckFailed.
            Dim licence As XElement = ReadXMLValuesExtracted(xml, licenceData)

            ' A missing or non-numeric nolicences value throws, which gives CheckFailed.
            Dim noLicences As Integer = CInt(licence.Element("nolicences").Value)

            ' With no licensedto entries count stays 0. The first machine is then added unless
            ' nolicences is 0 or less.
            Dim licensedTo As IEnumerable(Of XElement) = licence.Elements("licensedto")

            Dim count As Integer = 0
            ' The loop does not stop at a match, so count always ends up as the total number of
            ' registered machines.
            For Each c As XElement In licensedTo
                count += 1
                ' A machine matches on either its MAC code or its machine id. An entry missing
                ' either child element throws NullReferenceException, which the Catch below turns
                ' into CheckFailed.
                If c.Element("maccode").Value = macCode OrElse _
                    c.Element("machineid").Value = machineId Then
                    licenced = True
                End If
            Next

            If Not licenced Then
                ' Up to 25% more machines than purchased licences are accepted. With nolicences =
                ' 4 the limit is 5.0, so a sixth machine is refused once five are registered; with
                ' 3 the limit is 3.75, so four machines are accepted.
                If (noLicences * 1.25) <= count Then
                    result = LicenceState.MaxLicensesExceeded
                Else
                    ' The new machine is added to the only licence element, and the whole document
                    ' is re-encrypted over the same file. A write failure gives CheckFailed.
                    Dim newLicence As IEnumerable(Of XElement) = xml.Elements(XName.Get("licence"))
                    newLicence.First.Add(LicenceMachine(macCode, machineId, userName))
                    EncryptXMLFile(filePath, xml)
                    result = LicenceState.Licensed
                End If
            Else
                result = LicenceState.Licensed
            End If

        Catch ex As Exception
            result = LicenceState.CheckFailed
        End Try

        _logger.Trace("XGValidationXML.MachineLicensed:Exit({0})", result)
        Return result

    End Function

    ''' <summary>
    ''' Returns licensedto XElement for a multi-user machine.
    ''' </summary>
    ''' <param name="macCode">Mac address</param>
    ''' <param name="machineId">Unique machine identifier</param>
    ''' <param name="userName">Username</param>
    ''' <returns>Returns licensedto XElement for a multi-user machine.</returns>
    ''' <exception cref="System.ArgumentException">macCode is nothing or empty.</exception>
    Public Function LicenceMachine(ByVal macCode As String, _
                                   ByVal machineId As String, _
                                   ByVal userName As String) _
                                   As XElement

        _logger.Trace("XGValidationXML.LicenceMachine")
        If String.IsNullOrEmpty(macCode) Then
            Throw New ArgumentException(STR_MacCodeIsNothingOrEmpty, "macCode")
        End If

        Dim licenced As XElement = New XElement(XName.Get("licensedto"), _
                                                New XElement(XName.Get("maccode"), macCode), _
                                                New XElement(XName.Get("machineid"), machineId), _
                                                New XElement(XName.Get("username"), userName))
        Return licenced
    End Function

#End Region

End Module
