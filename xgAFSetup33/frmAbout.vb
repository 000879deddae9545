''' <summary>
''' Fills the About box from the assembly's metadata when the form loads and adds a registration
''' line built from the user name and company returned by valdeRio.LicFunctions. The System Info
''' button launches the Windows System Information viewer and shows a message box if it cannot
''' start.
''' </summary>
Friend NotInheritable Class frmAbout
    Const UNREGISTERED As String = "Unregistered!"
    Const SERIAL_FILE As String = "XG_ADDF.LIC"

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Dim ApplicationTitle As String
        ' With an empty Title, the assembly name is used, and anything after its last dot is
        ' dropped.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", ApplicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.lblProductName.Text = My.Application.Info.ProductName
        Me.lblVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.lblCopyright.Text = My.Application.Info.Copyright
        Me.lblDescription.Text = "Description: " & My.Application.Info.Description

        ' Name and company are joined by two spaces, and the prefix is shown even when both are
        ' empty.
        Me.lblRegistered.Text = "Registered to: " & valdeRio.LicFunctions.getLicUserName & "  " & valdeRio.LicFunctions.getLicCompany
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub StartSysInfo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSysInfo.Click
        Dim SysInfoProcess As New Process

        Try
            ' No folder is given, so Windows resolves msinfo32.exe through its usual search path,
            ' and any failure to start goes to the Catch block.
            SysInfoProcess.StartInfo.FileName = "msinfo32.exe"

            SysInfoProcess.Start()
        Catch ex As Exception
            ' Tell them the information is unavailable.
            MessageBox.Show("System Information Is Unavailable At This Time", "Address Finder Setup", _
                MessageBoxButtons.OK)
        Finally
            ' Releases this handle only; the viewer keeps running.
            SysInfoProcess.Dispose()
        End Try
    End Sub
End Class
