Imports System.Xml.Serialization
Imports Microsoft.Deployment.WindowsInstaller
Imports XGCore
Imports XGLicense
Imports XGLicensing

''' <summary>
''' The licensing, core and INI libraries. No licence key is made: every serial here is
''' made up and is refused, which is what the tests check.
''' </summary>
Public Class LicenceFileTests

    ''' <summary>
    ''' The made-up serial is five dash-separated groups of five letters. It is well formed, so each
    ''' refusal below comes from the check itself and not from the shape of the string.
    ''' </summary>
    Private Const MadeUpSerial As String = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"

    ''' <summary>
    ''' Each call gives a new path in the temp folder, with a GUID in "N" form (32 hex digits, no
    ''' dashes) in its name, so no two tests share a file. The file itself is not created here.
    ''' </summary>
    Private Shared Function TempFile() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "lic_" & Guid.NewGuid().ToString("N") & ".lic")
    End Function

    ''' <summary>
    ''' The company is spliced into the XML text as it stands, so passing "" gives an empty company
    ''' element, which the no-company cases below rely on.
    ''' </summary>
    Private Shared Function LicenceXml(Optional ByVal company As String = "Some Company Ltd") As XDocument
        Return XDocument.Parse("<licence><product>ADDRESS FINDER</product><company>" & company & "</company><serialno>" & MadeUpSerial & "</serialno><nolicences>2</nolicences></licence>")
    End Function

    <Fact>
    Public Sub EncryptsAndDecryptsTheLicenceFile()
        Dim file As String = TempFile()

        ' The file is written first and then read back raw, so both the stored form and the round
        ' trip are checked from the same file.
        XGValidationXML.EncryptXMLFile(file, LicenceXml())

        ' The root element's name must not appear in the raw file text, which shows the document
        ' is not stored as readable XML.
        Assert.DoesNotContain("licence", IO.File.ReadAllText(file))
        ' Both sides go through ToString, so the round trip must give back the same elements and
        ' values, not merely equal parsed content.
        Assert.Equal(LicenceXml().ToString(), XGValidationXML.DecryptXMLFile(file).ToString())
    End Sub

    <Fact>
    Public Sub FileFunctionsRefuseBadArguments()
        ' Assert.Throws matches the exact exception type, so an empty path must raise
        ' ArgumentException itself and not a subclass.
        Assert.Throws(Of ArgumentException)(Sub() XGValidationXML.EncryptXMLFile("", LicenceXml()))
        Assert.Throws(Of ArgumentNullException)(Sub() XGValidationXML.EncryptXMLFile(TempFile(), Nothing))
        ' Combining a fresh temp path with a file name gives a file inside a folder that does not
        ' exist, so the failure comes from the file system while writing.
        Assert.Throws(Of IO.DirectoryNotFoundException)(Sub() XGValidationXML.EncryptXMLFile(IO.Path.Combine(TempFile(), "x.lic"), LicenceXml()))
        ' A Nothing path gives plain ArgumentException here, not ArgumentNullException as a
        ' Nothing document does for EncryptXMLFile.
        Assert.Throws(Of ArgumentException)(Sub() XGValidationXML.DecryptXMLFile(Nothing))
        ' The path from TempFile was never written, so reading it must report the file as missing.
        Assert.Throws(Of IO.FileNotFoundException)(Sub() XGValidationXML.DecryptXMLFile(TempFile()))
    End Sub

    <Fact>
    Public Sub ValuesOfASerialThatDoesNotDecodeAreRefused()
        Dim file As String = TempFile()

        ' SetXMLValues throws XGException for a serial that does not decode, whether or not a
        ' company name is given.
        Assert.Throws(Of Exceptions.XGException)(Sub() XGValidationXML.SetXMLValues("ADDRESS FINDER", "Some Company Ltd", MadeUpSerial))
        Assert.Throws(Of Exceptions.XGException)(Sub() XGValidationXML.SetXMLValues("ADDRESS FINDER", "", MadeUpSerial))
        ' ReadXMLValues throws in the same way for the document form, including one with an empty
        ' company and one whose root holds no values at all.
        Assert.Throws(Of Exceptions.XGException)(Sub() XGValidationXML.ReadXMLValues(LicenceXml()))
        Assert.Throws(Of Exceptions.XGException)(Sub() XGValidationXML.ReadXMLValues(LicenceXml("")))
        Assert.Throws(Of Exceptions.XGException)(Sub() XGValidationXML.ReadXMLValues(XDocument.Parse("<licences/>")))
        ' Unlike the calls above, NewXMLRegistration turns the refusal into CheckFailed instead of
        ' throwing.
        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, XGValidationXML.NewXMLRegistration(file, "ADDRESS FINDER", "", MadeUpSerial))
        ' A refused registration leaves no licence file behind.
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub ALicenceFileWithABadSerialFailsTheChecks()
        Dim file As String = TempFile()
        Dim noCompany As String = TempFile()
        ' Both files are written straight through EncryptXMLFile, so they exist even though the
        ' registration step would have refused their serial.
        XGValidationXML.EncryptXMLFile(file, LicenceXml())
        XGValidationXML.EncryptXMLFile(noCompany, LicenceXml(""))
        Dim data As XGLicenceData = Nothing

        ' The same data variable is passed to both checks. Only the returned state is asserted.
        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, XGValidationXML.CheckXMLRegistration(file, data))
        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, XGValidationXML.CheckXMLRegistration(noCompany, data))
        ' MachineLicensed gives CheckFailed for the file with an empty company and for the one
        ' with a company alike.
        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, XGValidationXML.MachineLicensed(noCompany, "00112233AABB", "PC1", "DOMAIN\user"))
        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, XGValidationXML.MachineLicensed(file, "00112233AABB", "PC1", "DOMAIN\user"))
        ' An empty MAC code is refused with ArgumentException, not turned into a licence state.
        Assert.Throws(Of ArgumentException)(Sub() XGValidationXML.MachineLicensed(file, "", "PC1", "DOMAIN\user"))
        ' After the failed machine checks, the decrypted file still holds no licensedto element,
        ' so a refused machine is never recorded in the licence.
        Assert.DoesNotContain("licensedto", XGValidationXML.DecryptXMLFile(file).ToString())
    End Sub

    <Fact>
    Public Sub LicenceMachineDescribesAMachine()
        ' The element holds maccode, machineid and username in that order. DisableFormatting gives
        ' the one-line text being compared.
        Assert.Equal("<licensedto><maccode>00112233AABB</maccode><machineid>PC1</machineid><username>DOMAIN\user</username></licensedto>",
                     XGValidationXML.LicenceMachine("00112233AABB", "PC1", "DOMAIN\user").ToString(SaveOptions.DisableFormatting))
        ' A Nothing MAC code is refused with ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() XGValidationXML.LicenceMachine(Nothing, "PC1", "user"))
    End Sub

End Class

''' <summary>The installer custom actions, called with the Session that Windows Installer would hand in.</summary>
Public Class CustomActionTests

    ''' <summary>
    ''' The company, product and key are given in lower case, so the tests can see which actions
    ''' upper-case them and which leave them as typed.
    ''' </summary>
    Private Shared Function Installing(ByVal key As String) As Session
        Dim s As New Session
        s("XG_COMPANY_NAME") = "some company"
        s("XG_PRODUCT_NAME") = "address finder"
        s("XG_PRODUCT_KEY") = key
        Return s
    End Function

    <Fact>
    Public Sub ValidatingABadKeyAsksAgainWithTheReason()
        Dim s As Session = Installing("abcde-fghij-klmno-pqrst-uvwxy")

        ' The action reports Success even for a bad key. The refusal travels back through session
        ' properties instead.
        Assert.Equal(ActionResult.Success, CustomActions.XGValidateMsiKey(s))

        ' VALIDATEKEY "1" together with the error text is what the test reads as the installer
        ' asking for the key again with the reason shown.
        Assert.Equal("1", s("VALIDATEKEY"))
        Assert.Equal("The entered product key is invalid.", s("XG_ERROR_MESSAGE"))
        ' Validation leaves the key exactly as entered, still in lower case.
        Assert.Equal("abcde-fghij-klmno-pqrst-uvwxy", s("XG_PRODUCT_KEY"))
    End Sub

    <Fact>
    Public Sub RegisteringSkipsASharedNetworkInstallAndRefusesABadKey()
        Dim network As Session = Installing("bad")
        network("INSTALLATION_TYPE") = "Shared"
        network("INSTALLATION_SHARED_TARGET") = "Network"
        ' A Shared install with a Network target returns Success at once.
        Assert.Equal(ActionResult.Success, CustomActions.XGRegister(network))
        ' The key stays "bad" and is not upper-cased, which shows XGRegister did no processing on
        ' a shared network install.
        Assert.Equal("bad", network("XG_PRODUCT_KEY"))

        Dim standalone As Session = Installing("abcde-fghij-klmno-pqrst-uvwxy")
        standalone("INSTALLATION_TYPE") = "Standalone"
        standalone("INSTALLLOCATION") = "C:\Program Files\AddFind"
        ' A standalone install with the made-up key fails registration and returns Failure.
        Assert.Equal(ActionResult.Failure, CustomActions.XGRegister(standalone))
        ' Before failing, XGRegister has upper-cased the company, product and key. It has set both
        ' AppDir and LocalAppDir from INSTALLLOCATION and left XGREG_SERIALNUMBER empty.
        Assert.Equal({"SOME COMPANY", "ADDRESS FINDER", "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY", "C:\Program Files\AddFind", "C:\Program Files\AddFind", ""},
                     {standalone("XG_COMPANY_NAME"), standalone("XG_PRODUCT_NAME"), standalone("XG_PRODUCT_KEY"), standalone("AppDir"), standalone("LocalAppDir"), standalone("XGREG_SERIALNUMBER")})

        Dim client As Session = Installing("abcde-fghij-klmno-pqrst-uvwxy")
        client("INSTALLATION_TYPE") = "Shared"
        client("INSTALLATION_SHARED_TARGET") = "Client"
        client("INSTALLLOCATION") = "C:\AddFind"
        client("NWINSTALLDIR") = "\\server\AddFind"
        Assert.Equal(ActionResult.Failure, CustomActions.XGRegister(client))
        ' For a shared client, AppDir comes from the network folder in NWINSTALLDIR and
        ' LocalAppDir from INSTALLLOCATION, even though registration still fails.
        Assert.Equal({"\\server\AddFind", "C:\AddFind"}, {client("AppDir"), client("LocalAppDir")})
    End Sub

    <Fact>
    Public Sub CheckingInstallerValuesRefusesABadKey()
        ' The three-string overload returns False for the made-up key.
        Assert.False(CustomActions.CheckInstallerValues("ADDRESS FINDER", "SOME COMPANY", "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"))
        Dim data As New XGLicenceData With {.Product = "ADDRESS FINDER", .Company = "SOME COMPANY", .SerialNo = ""}
        ' The overload taking an XGLicenceData records the reason on that same object, here
        ' InvalidSerialNumber for an empty serial.
        Assert.False(CustomActions.CheckInstallerValues(data))
        Assert.Equal(Enums.ErrorTypes.InvalidSerialNumber, data.ErrorType)
    End Sub

    <Fact>
    Public Sub RegistrationDetailsNeedTheWindowsRegistry()
        ' The details are read through advapi32, which this machine lacks: nothing is found, so the
        ' product counts as not installed.
        Dim data As XGLicenceData = CustomActions.GetRegistrationDetails("Address Finder")
        ' The product name comes back upper-cased even though nothing was found for it.
        Assert.Equal("ADDRESS FINDER", data.Product)
        Assert.Equal(Enums.ErrorTypes.ProductIsNotInstalled, data.ErrorType)
    End Sub

    ''' <summary>Runs a chooser action while a watcher answers its dialog on the dialog's own thread.</summary>
    Private Shared Sub Choose(ByVal action As Func(Of Session, ActionResult), ByVal s As Session, ByVal answer As Action(Of Form))
        ' The flag is shared by the watcher thread and the test thread. It is set when the first
        ' visible form is handed on, so each call answers one window.
        Dim answered As Boolean = False
        ' The watcher polls every 100 ms for at most 300 rounds, about 30 seconds, so a chooser
        ' that never shows a window ends the loop instead of hanging the test.
        Dim watcher As New Threading.Thread(Sub()
                                                 Dim waited As Integer = 0
                                                 While Not answered AndAlso waited < 300
                                                     Threading.Thread.Sleep(100)
                                                     waited += 1
                                                     ' ToList takes a snapshot, because the set of open
                                                     ' forms can change while the loop is still walking
                                                     ' it.
                                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                         If f.Visible AndAlso Not answered Then
                                                             answered = True
                                                             ' BeginInvoke runs the answer on the thread that
                                                             ' owns the form, as Windows Forms requires for
                                                             ' touching its controls. It does not wait, so the
                                                             ' watcher thread never blocks on the dialog.
                                                             f.BeginInvoke(Sub() answer(f))
                                                         End If
                                                     Next
                                                 End While
                                             End Sub)
        watcher.Start()
        ' The action runs on the test thread and stays inside its dialog until the posted answer
        ' closes it.
        Assert.Equal(ActionResult.Success, action(s))
        watcher.Join()
        ' A Success reached without any window having been answered still fails the test.
        Assert.True(answered)
    End Sub

    <Fact>
    Public Sub FileChooserPutsTheChosenFileInTheSession()
        ' The shipped XG_ADD.INI in the bin folder serves as a file that is known to exist.
        Dim file As String = IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD.INI")
        Dim s As New Session
        ' ChooseFile builds an answer that types the path and presses Open. Its Boolean result is
        ' not needed here.
        Choose(AddressOf CustomActions.OpenFileChooser, s, Sub(f) Modal.ChooseFile(file)(f))
        ' The file chooser puts the chosen path into FILEPATH.
        Assert.Equal(file, s("FILEPATH"))
    End Sub

    <Fact>
    Public Sub DirectoryChooserOpensAtTheChosenFolderAndKeepsIt()
        Dim s As New Session
        ' NWINSTALLDIR is set before the call, so the chooser opens at that folder.
        s("NWINSTALLDIR") = TestDatabase.BinFolder
        Choose(AddressOf CustomActions.OpenDirectoryChooser, s, Sub(f) Modal.ClickButton(f, "OK"))
        ' Pressing OK without browsing elsewhere keeps the folder unchanged.
        Assert.Equal(TestDatabase.BinFolder, s("NWINSTALLDIR"))

        Dim cancelled As New Session
        Choose(AddressOf CustomActions.OpenDirectoryChooser, cancelled, Sub(f) Modal.ClickButton(f, "Cancel"))
        ' Cancel on a session that never had NWINSTALLDIR leaves it reading as an empty string.
        Assert.Equal("", cancelled("NWINSTALLDIR"))
    End Sub

End Class

''' <summary>The registry-based licence check.</summary>
Public Class ValidationTests

    <Fact>
    Public Sub DecodingRefusesABadSerial()
        Dim validation As New XGValidation
        ' A serial that does not decode gives "" rather than an exception.
        Assert.Equal("", validation.DecodeSerialNumber("ABCDE-FGHIJ-KLMNO-PQRST-UVWXY", "ADDRESS FINDER"))
        ' The refusal reason is left in Status, which starts with "INCORRECT".
        Assert.StartsWith("INCORRECT", validation.Status)
        Assert.False(validation.CheckInstallerValues("ADDRESS FINDER", "SOME COMPANY", "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"))
        ' The instance form of CheckInstallerValues records its reason on the XGValidation object
        ' itself.
        Assert.Equal(Enums.ErrorTypes.InvalidSerialNumber, validation.ErrorType)
    End Sub

    <Fact>
    Public Sub CheckLetterSumsTheCharactersInBase36()
        Dim validation As New XGValidation
        ' A=10, B=11, #=-13, C=12: 20, which is K.
        Assert.Equal("K", validation.GetCheckLetter(1, 4, "AB#C"))
        ' A range from 1 to 9 over a two-character string gives "" instead of throwing.
        Assert.Equal("", validation.GetCheckLetter(1, 9, "AB"))
    End Sub

    ' The flags loop runs to option 12 over 11 flags and ends in its own Catch, so no option at all
    ' gives ";" rather than "".
    <Theory>
    <InlineData("SMS", "12000000001", ";SITE;SURVEY;GIS;")>
    <InlineData("CMSI", "32112222222", ";CMSi;AMS;No;Yes;Yes;No;No;No;No;No;No;No;")>
    <InlineData("PHOTO LIBRARY", "20000000000", ";VIEWER;")>
    <InlineData("CAMSV5", "00000000000", ";")>
    Public Sub ExtensionStatusNamesTheLicensedOptions(ByVal product As String, ByVal flags As String, ByVal expected As String)
        ' The same eleven-character flags string is read in a different way for each product. Each
        ' expected text starts and ends with ";", with the option names in between.
        Assert.Equal(expected, New XGValidation().ExtentionStatus(product, flags))
    End Sub

    <Fact>
    Public Sub NothingIsRegisteredOnThisMachine()
        ' The registry is Windows-only; the check's own Catch turns its failure into False.
        Assert.False(New XGValidation().CheckIfRegistered("ADDRESS FINDER"))
    End Sub

End Class

''' <summary>Licence data and its product subclasses.</summary>
Public Class LicenceDataTests

    <Fact>
    Public Sub ProductsDescribeTheirOptions()
        ' The CMSI subclass sets its own Product name and installer type when it is constructed.
        Dim cmsi As New XGLicenceDataCMSI
        Assert.Equal("CMSI", cmsi.Product)
        Assert.Equal(Enums.InstallerTypes.CmsiAms, cmsi.InstallerType)
        ' Parameter 1 offers each option alone and the two joined with ";", so one value can hold
        ' both.
        Assert.Equal({"CMSi", "AMS", "CMSi;AMS"}, cmsi.GetParameter(1).Values)
        Assert.Equal("ACT", cmsi.GetParameterTitle(2))

        Dim sms As New XGLicenceDataSMS
        Assert.Equal(Enums.InstallerTypes.SingleKey, sms.InstallerType)
        ' A value set on a parameter number is returned by GetParameterValue for that same number.
        sms.SetParameterValue(2, "SURVEY")
        Assert.Equal("SURVEY", sms.GetParameterValue(2))
        ' The base class reports Original, while the SMS and CAMSv5 subclasses both report
        ' SingleKey.
        Assert.Equal(Enums.InstallerTypes.Original, New XGLicenceData().InstallerType)
        Assert.Equal(Enums.InstallerTypes.SingleKey, New XGLicenceDataCAMSv5().InstallerType)
    End Sub

    <Fact>
    Public Sub HashesCoverTheMachineAndTheRegistration()
        Dim data As New XGLicenceData With {.Product = "ADDRESS FINDER", .Company = "SOME COMPANY", .SerialNo = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"}
        ' With no HashKey set, verification fails instead of throwing.
        Assert.False(data.VerifyHash("00112233AABB"))

        ' The hash made for a MAC code is stored back on the data, so VerifyHash can later compare
        ' it against a MAC code.
        data.HashKey = data.GenerateHash("00112233AABB")

        ' The stored hash is 32 lower-case hex digits.
        Assert.Matches("^[0-9a-f]{32}$", data.HashKey)
        Assert.True(data.VerifyHash("00112233AABB"))
        ' Changing one character of the MAC code makes verification fail, so the hash depends on
        ' the machine as well as the registration values.
        Assert.False(data.VerifyHash("00112233AABC"))
    End Sub

    <Theory>
    <InlineData(Enums.ErrorTypes.None, "No errors detected.")>
    <InlineData(Enums.ErrorTypes.SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber, "The entered company name does not match the product key.")>
    <InlineData(Enums.ErrorTypes.FailedToGetSystemNameFromId, "Installer configuration error - failed to retrieve product name from the product key.")>
    <InlineData(Enums.ErrorTypes.ConvertAlgorithmIsTooLong, "Installer configuration error - convert algorithm is too long")>
    <InlineData(Enums.ErrorTypes.ProductIsNotInstalled, "Unknown error encountered")>
    Public Sub ErrorTypesHaveTheirDescriptions(ByVal errorType As Enums.ErrorTypes, ByVal text As String)
        ' ProductIsNotInstalled has no text of its own and falls back to the generic "Unknown
        ' error encountered".
        Assert.Equal(text, New XGLicenceData With {.ErrorType = errorType}.ErrorTypeDescription)
    End Sub

    <Fact>
    Public Sub LicenceNumbersLoseSpacesAndDashes()
        ' The LicenceNo setter strips spaces and dashes: " 000-1 2" becomes "00012", and the
        ' leading zeros are kept.
        Assert.Equal("00012", New XGLicenceData With {.LicenceNo = " 000-1 2"}.LicenceNo)
    End Sub

End Class

''' <summary>The core library's extensions, plug-in loader and dictionary.</summary>
Public Class CoreTests

    <Fact>
    Public Sub ExtensionsTestRangesAndMembership()
        ' IsBetween includes its upper bound.
        Assert.True(5.IsBetween(1, 5))
        ' Bounds given the wrong way round are not swapped, so no value lies between 5 and 1.
        Assert.False(3.IsBetween(5, 1))
        ' Between on a sequence keeps the items within the bounds, both ends included.
        Assert.Equal({2, 3}, {1, 2, 3, 4}.Between(2, 3))
        ' The key-selector overload compares each string's length against the bounds, so lengths 2
        ' and 3 are kept.
        Assert.Equal({"bb", "ccc"}, {"a", "bb", "ccc", "dddd"}.Between(Function(s) s.Length, 2, 3))
        Assert.True("b".In("a", "b"))
        ' In accepts a list as well as a ParamArray of values.
        Assert.False(7.In(New List(Of Integer) From {1, 2}))
        Assert.Equal("x", "x".Self())
    End Sub

    <Fact>
    Public Sub PluginLoaderFindsPluginsByInterfaceAndBaseClass()
        ' The loader looks in a plugins folder beside the test assembly, so the test builds that
        ' folder itself.
        Dim plugins As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plugins")
        IO.Directory.CreateDirectory(plugins)
        Try
            ' The installer library, copied under another name, supplies real types for the loader
            ' to find.
            IO.File.Copy(IO.Path.Combine(TestDatabase.BinFolder, "Microsoft.Deployment.WindowsInstaller.dll"), IO.Path.Combine(plugins, "installer.dll"), True)
            ' A file named .dll that is not an assembly must be skipped without failing the load.
            IO.File.WriteAllText(IO.Path.Combine(plugins, "broken.dll"), "not an assembly")
            Dim loader As New XGPluginLoader

            ' The search by base class finds one match, the installer's CustomActionAttribute.
            Assert.Equal({"CustomActionAttribute"}, loader.GetPlugins(Of Attribute)().Select(Function(p) p.GetType().Name))
            ' The search by interface, the COM-visible _Attribute that Attribute implements, finds
            ' the same single class.
            Assert.Equal({"CustomActionAttribute"}, loader.GetPlugins(Of Runtime.InteropServices._Attribute)().Select(Function(p) p.GetType().Name))
            ' GetDllType finds a type by its full name among the loaded plug-ins, and gives
            ' Nothing for a name it does not know.
            Dim sessionType As Type = loader.GetDllType("Microsoft.Deployment.WindowsInstaller.Session")
            Assert.NotNull(sessionType)
            Assert.Null(loader.GetDllType("No.Such.Type"))

            Dim kept As Object = Activator.CreateInstance(sessionType)
            ' An instance handed to SetInstance is returned by GetPlugins along with the ones
            ' found on disk.
            loader.SetInstance(kept)
            Assert.Contains(kept, loader.GetPlugins(Of Object)())

            ' ResetPlugins drops the instance that was set by hand.
            loader.ResetPlugins()
            Assert.DoesNotContain(kept, loader.GetPlugins(Of Object)())
        Finally
            ' Finally removes the folder even if an assertion fails, so a later run does not start
            ' with leftover files.
            IO.Directory.Delete(plugins, True)
        End Try
    End Sub

    <Fact>
    Public Sub DictionaryRoundTripsThroughXml()
        ' One serializer is built for the closed generic type and used for both dictionaries.
        Dim serializer As New XmlSerializer(GetType(SerializableDictionary(Of String, Integer)))
        Dim filled As New SerializableDictionary(Of String, Integer) From {{"one", 1}, {"two", 2}}

        ' The empty dictionary is included so that reading back a dictionary with no entries is
        ' checked too.
        For Each original As SerializableDictionary(Of String, Integer) In {filled, New SerializableDictionary(Of String, Integer)}
            Dim text As New IO.StringWriter
            serializer.Serialize(text, original)
            Dim copy As SerializableDictionary(Of String, Integer) = CType(serializer.Deserialize(New IO.StringReader(text.ToString())), SerializableDictionary(Of String, Integer))
            ' Both sides are ordered by key, so the comparison does not depend on enumeration
            ' order after the round trip.
            Assert.Equal(original.OrderBy(Function(p) p.Key), copy.OrderBy(Function(p) p.Key))
        Next
    End Sub

End Class

''' <summary>The INI functions.</summary>
Public Class IniTests

    <Fact>
    Public Sub ReadsSystemAndSchemaValues()
        ' Each test works on its own copy of the INI file, so the writes in later tests cannot
        ' change what this one reads.
        Dim ini As String = Setup.IniCopy()
        valdeRio.INIFunctions.setSysINILocation(ini)

        ' A value holding a comma is read whole.
        Assert.Equal("1,3", valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "lpilogstatus"))
        Assert.Equal(1000, valdeRio.INIFunctions.GetPrivateINIInt("Setup", "HitsThreshold"))
        ' A missing key reads as "".
        Assert.Equal("", valdeRio.INIFunctions.GetPrivateINIString("Setup", "NoSuchKey"))
        ' A missing section read as an integer gives -1.
        Assert.Equal(-1, valdeRio.INIFunctions.GetPrivateINIInt("NoSuchSection", "Debug"))
        ' A value holding ";" is read whole.
        Assert.StartsWith("ROAD;RD;", valdeRio.INIFunctions.GetPrivateINIString("Setup", "StreetTypeList"))

        ' GetTempFileName creates an empty file, which WriteAllLines then fills.
        Dim schema As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(schema, {"[Fields]", "Count=3", "Name=Street"})
        ' The schema file is loaded under the name "SCHEMA", which later reads pass as their third
        ' argument to reach it.
        valdeRio.INIFunctions.readINIFile(schema, "SCHEMA")
        Assert.Equal("Street", valdeRio.INIFunctions.GetPrivateINIString("Fields", "Name", "SCHEMA"))
        ' One readINIFile serves any number of schema reads.
        Assert.Equal(3, valdeRio.INIFunctions.GetPrivateINIInt("Fields", "Count", "SCHEMA"))
    End Sub

    <Fact>
    Public Sub WritingAValueKeepsTheRestOfTheFile()
        Dim ini As String = Setup.IniCopy()
        valdeRio.INIFunctions.setSysINILocation(ini)
        ' The lines are taken before writing, so that afterwards every line can be compared with
        ' its old self.
        Dim before As String() = IO.File.ReadAllLines(ini)

        ' Changing an existing key and adding a new section both report True.
        Assert.True(valdeRio.INIFunctions.setPrivateINIValue("Setup", "CalledBy", "MapInfo"))
        Assert.True(valdeRio.INIFunctions.setPrivateINIValue("New Section", "Key", "1"))

        Dim after As String() = IO.File.ReadAllLines(ini)
        ' Apart from the CalledBy line, every old line keeps its text and place.
        Assert.Equal(before.Select(Function(l) If(l.StartsWith("CalledBy="), "CalledBy=MapInfo", l)), after.Take(before.Length))
        ' The new section and its key are added after the old lines, with blank lines ignored in
        ' the comparison.
        Assert.Equal({"[New Section]", "Key=1"}, after.Skip(before.Length).Where(Function(l) l <> ""))
        ' The INI location is pointed at a folder that does not exist.
        valdeRio.INIFunctions.setSysINILocation(IO.Path.Combine(IO.Path.GetTempPath(), "no_such_folder", "X.INI"))
        ' Writing to that location reports False instead of throwing.
        Assert.False(valdeRio.INIFunctions.setPrivateINIValue("Setup", "CalledBy", "x"))
    End Sub

    <Fact>
    Public Sub UpdatingTheStructureFixesTheDatabasePathAndDefaults()
        Dim ini As String = Setup.IniCopy()
        ' Three NLPG RECORD sections are appended, one with a key and two empty, so their removal
        ' can be checked.
        IO.File.AppendAllLines(ini, {"[NLPG RECORD 11]", "A=1", "[NLPG RECORD 21]", "[NLPG RECORD 24]"})
        valdeRio.INIFunctions.setSysINILocation(ini)
        ' VERSION, a three-part StreetState and the RM format are set first, so the update has old
        ' values to change.
        valdeRio.INIFunctions.setPrivateINIValue("NLPG DTF", "VERSION", "6.3")
        valdeRio.INIFunctions.setPrivateINIValue("NLPG DTF", "StreetState", "1,2,4")
        valdeRio.INIFunctions.setPrivateINIValue("AddressBase", "Format", "RM")

        ' updateINIStructure reports success.
        Assert.True(valdeRio.INIFunctions.updateINIStructure())

        Dim text As String = IO.File.ReadAllText(ini)
        ' The database path is rewritten to XG_ADD.mdb in the application's own folder.
        Assert.Contains("DatabaseName=" & My.Application.Info.DirectoryPath & "\XG_ADD.mdb", text)
        Assert.DoesNotContain("NLPG RECORD", text)
        Assert.DoesNotContain("VERSION", text)
        ' After the update, StreetState "1,2,4" reads as "2" and Format "RM" reads as "NLPG".
        Assert.Equal({"1,3", "2", "NLPG"}, {valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "LPILogStatus"), valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "StreetState"), valdeRio.INIFunctions.GetPrivateINIString("AddressBase", "Format")})
    End Sub

    <Fact>
    Public Sub WindowsProfileReadsNeedKernel32()
        ' GetINIInt and GetINIString call the Windows profile API (win.ini), which this machine lacks.
        Assert.ThrowsAny(Of Exception)(Sub() valdeRio.INIFunctions.GetINIInt("Setup", "Debug"))
        Assert.ThrowsAny(Of Exception)(Sub() valdeRio.INIFunctions.GetINIString("Setup", "Debug"))
    End Sub

End Class
