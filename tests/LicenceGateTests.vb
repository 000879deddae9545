Imports XGLicensing
Imports valdeRio

''' <summary>The licence gate as both programs call it: no licence is made, and none passes.</summary>
Public Class LicenceGateTests

    ''' <summary>
    ''' This is the same well-formed but made-up serial that the library tests use.
    ''' </summary>
    Private Const MadeUpSerial As String = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test. The constructor therefore removes
    ''' any licence file left by an earlier test, and each File.Exists check starts with no file.
    ''' </summary>
    Public Sub New()
        If IO.File.Exists(LocalLicFile) Then IO.File.Delete(LocalLicFile)
    End Sub

    Private Shared ReadOnly Property LocalLicFile As String
        Get
            ' licFile is written with backslashes. The test checks the file through a copy that
            ' uses "/", while the library calls below are still given licFile unchanged.
            Return LicFunctions.licFile.Replace("\", "/")
        End Get
    End Property

    <Fact>
    Public Sub NewRegistrationRefusesAMadeUpSerialAndWritesNoFile()
        ' The registration uses the same licence path and product name as the programs, not a temp
        ' file.
        Dim state As XGValidationXML.LicenceState = XGValidationXML.NewXMLRegistration(LicFunctions.licFile, "ADDRESS FINDER", "Some Company Ltd", MadeUpSerial)

        Assert.Equal(XGValidationXML.LicenceState.CheckFailed, state)
        Assert.False(IO.File.Exists(LocalLicFile))
    End Sub

    <Fact>
    Public Sub CheckingAMissingLicenceFileThrows()
        ' With no licence file present, CheckXMLRegistration throws instead of returning a state.
        Assert.ThrowsAny(Of Exception)(Sub() XGValidationXML.CheckXMLRegistration(LicFunctions.licFile, LicFunctions.xgLicData))
    End Sub

    <Fact>
    Public Sub CheckLicenceRefusesAMadeUpSerialEnteredInTheDialog()
        ' The answer fills the licence dialog and presses Register. It returns True only for that
        ' dialog, so message boxes are left to Modal, which records and closes them.
        Dim modal As New Modal(Function(f)
                                   If TypeOf f Is dlgLicDetails Then
                                       Dim dlg As dlgLicDetails = CType(f, dlgLicDetails)
                                       dlg.txtCompanyName.Text = "Some Company Ltd"
                                       ' The whole serial goes into the first box, which splits it
                                       ' across the five boxes.
                                       dlg.txtSerial1.Text = MadeUpSerial
                                       dlg.btnRegister.PerformClick()
                                       Return True
                                   End If
                                   Return False
                               End Function)

        Dim result As Boolean = True
        ' Run returns the text of every message box shown while checkLicence ran.
        Dim messages As List(Of String) = modal.Run(Sub() result = LicFunctions.checkLicence(False))

        Assert.False(result)
        ' A refused serial leads to exactly one message.
        Assert.Equal({"An error occurred while checking the licence. Please try again."}, messages)
        Assert.False(IO.File.Exists(LocalLicFile))
    End Sub

    <Fact>
    Public Sub CheckLicenceEndsWhenTheDialogIsCancelled()
        Dim modal As New Modal(Function(f)
                                   If TypeOf f Is dlgLicDetails Then
                                       ' Cancel ends the dialog without any values being entered.
                                       CType(f, dlgLicDetails).btnCancel.PerformClick()
                                       Return True
                                   End If
                                   Return False
                               End Function)

        Dim result As Boolean = True
        Dim messages As List(Of String) = modal.Run(Sub() result = LicFunctions.checkLicence(False))

        Assert.False(result)
        ' Cancelling gives the same single message as a refused serial.
        Assert.Equal({"An error occurred while checking the licence. Please try again."}, messages)
    End Sub

    <Fact>
    Public Sub SerialBoxesSplitAPastedSerialAndEnableRegisterWhenAllAreComplete()
        Using dlg As New dlgLicDetails
            ' Pasting the full serial into the first box spreads its five groups across the five
            ' boxes.
            dlg.txtSerial1.Text = MadeUpSerial
            Assert.Equal({"ABCDE", "FGHIJ", "KLMNO", "PQRST", "UVWXY"}, {dlg.txtSerial1.Text, dlg.txtSerial2.Text, dlg.txtSerial3.Text, dlg.txtSerial4.Text, dlg.txtSerial5.Text})
            ' Register stays disabled while the company name is empty, even with a complete
            ' serial.
            Assert.False(dlg.btnRegister.Enabled)

            dlg.txtCompanyName.Text = "Co"
            Assert.True(dlg.btnRegister.Enabled)

            ' Shortening one group to four letters disables Register again.
            dlg.txtSerial3.Text = "KLMN"
            Assert.False(dlg.btnRegister.Enabled)
        End Using
    End Sub

End Class
