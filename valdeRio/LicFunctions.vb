Option Explicit On

Imports System.Environment
Imports System.Net.NetworkInformation
Imports System.Xml.linq
Imports XGLicense
Imports XGLicensing
Imports XGLicensing.XGValidationXML

Public Module LicFunctions

    Public xgLicData As XGLicenceData
    ''' <summary>
    ''' The licence file lives beside the executable.
    ''' </summary>
    Public licFile As String = My.Application.Info.DirectoryPath & "\xg_add.lic"

    Private _companyName As String
    Private _serialNo As String

    Public Function checkLicence(Optional newRegistration As Boolean = False) As Boolean

        Dim licState As XGValidationXML.LicenceState

        Try
            licState = XGValidationXML.CheckXMLRegistration(licFile, xgLicData)
        Catch ex As Exception
            Dim frmLic As New dlgLicDetails
            ' If updateConfig fails, the dialog is never shown and the check fails at once.
            If Not AFFunctions.updateConfig Then Return False
            Select Case frmLic.ShowDialog()
                Case DialogResult.OK
                    ' User clicked OK
                    licState = XGValidationXML.NewXMLRegistration(licFile, "ADDRESS FINDER", _companyName, _serialNo)
                Case Else
                    ' User clicked Cancel
                    licState = 0
            End Select
        End Try

        ' A new registration skips the per-machine check, so only the file-level result decides
        ' the outcome.
        If Not newRegistration Then
            If licState = LicenceState.Licensed Then
                Dim macAddress As String = getMACAddress()
                Dim compName As String = System.Environment.MachineName
                ' Built the same way as getLicUserName, so the account recorded matches what that
                ' function reports.
                Dim userAccount As String = UserDomainName & "\" & UserName

                Try
                    licState = MachineLicensed(licFile, macAddress, compName, userAccount)
                Catch ex As Exception
                    Return False
                End Try

            End If
        End If


        ' States not listed here fall out of the Select, and the function then returns the Boolean
        ' default, False.
        Select Case licState.ToString
            Case "None", "CheckFailed"
                MessageBox.Show("An error occurred while checking the licence. Please try again.", "Address Finder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Case "Licensed"
                Return True
            Case "MaxLicensesExceeded"
                MessageBox.Show("The maximum number of licences has been exceeded. Please contact lorroRen SDM.", "Address Finder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
        End Select

    End Function

    Public Function getLicUserName() As String

        Return UserDomainName & "\" & UserName

    End Function
    Public Function getLicMachineName() As String

        Return System.Environment.MachineName

    End Function

    Public Function getLicCompany() As String

        ' Lazy load: the first call decrypts the licence file when checkLicence has not already
        ' filled xgLicData.
        If xgLicData Is Nothing Then
            getLicenceData()
        End If

        Return xgLicData.Company

    End Function

    Public Function getLicNoUsers() As Integer

        If xgLicData Is Nothing Then
            getLicenceData()
        End If

        Return xgLicData.LicenceNo

    End Function

    Public Sub getLicenceData()

        Dim xdocLicence As XDocument

        xdocLicence = DecryptXMLFile(licFile)

        'read licence data into structure:
        xgLicData = ReadXMLValues(xdocLicence)

    End Sub

    Public Function getMACAddress() As String
        ' Return the MAC address of first available network interface.

        Dim network As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces

        ' PhysicalAddress.ToString gives the hex digits with no separators, for example
        ' "001A2B3C4D5E". With no interfaces the array is empty and indexing throws.
        Return network(0).GetPhysicalAddress.ToString

    End Function

    Public Sub setLicDetails(ByVal companyName As String, ByVal serialNo As String)

        ' Held until checkLicence registers a new licence after the dialog returns OK.
        _companyName = companyName
        _serialNo = serialNo

    End Sub

End Module
