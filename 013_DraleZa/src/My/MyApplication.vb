Option Strict On
Option Explicit On

Imports System.IO

Imports Turning.Repository
Imports CYVIRO
Imports System.Security.Cryptography
Imports System.Text

Namespace My

	Partial Friend Class MyApplication

		Public Property Terminating As Boolean = False

		Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged

		End Sub

		Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
			Common.Terminate()

		End Sub

		Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
			Dim fileString As String
			' Get the folder the application is installed in to make sure it has a parent.  If not display warning message and don't load
			Dim currentDirectory As DirectoryInfo = Directory.GetParent(System.Windows.Forms.Application.ExecutablePath)

			'First lets check for EULA being accepted

			'  create a SHA1CryptoServiceProvider to create the hash value
			Dim SHA1Provide As New SHA1CryptoServiceProvider()

			Common.ExecutionCommandLine = e.CommandLine()

			' The executable's folder has no parent only when it is a drive root. Cancelling here
			' stops the main form from ever loading.
			If currentDirectory Is Nothing OrElse (currentDirectory IsNot Nothing AndAlso currentDirectory.Parent Is Nothing) Then
				TTMsgBox.ShowForm(My.Resources.Localization.LaunchErrorCannotCreate, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
				e.Cancel = True
				Exit Sub
			End If

			Common.PreInitialize()


			' Create the hash from the EULA as bytes
			Dim Mybytes As Byte() = SHA1Provide.ComputeHash(Encoding.UTF8.GetBytes(CYVIRO.Common.EULAHTML))
			' set the member hash variable to the hash text 
			fileString = BitConverter.ToString(Mybytes)

			' This compares the hash we saved from the file 
			If fileString <> Common.g_oSettings.EULAHash Then
				' if we get here then the EULA Has changed so reset the flag to show it to them again 
				Common.g_oSettings.AcceptedEULA = False
			End If

			' Only Relative installs are prompted. Other install types skip the dialog even when
			' AcceptedEULA is False.
			If Common.g_oSettings.InstallType = TCSettings.eInstallType.Relative AndAlso Not Common.g_oSettings.AcceptedEULA Then
				Dim frmEULA As New frmEULA(True)
				If frmEULA.ShowDialog() = DialogResult.OK Then
					Common.g_oSettings.AcceptedEULA = True
					' Storing the hash only on acceptance means a declined or changed licence is
					' offered again on the next launch.
					Common.g_oSettings.EULAHash = fileString
				Else
					e.Cancel = True
				End If
			End If
		End Sub

		''' <summary>
		''' Only a single argument is forwarded to the running instance. None or several are
		''' ignored.
		''' </summary>
		Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
			' This event is fired off when a second instance of the app is launched.
			If e.CommandLine.Count = 1 Then
				Common.OpenFileHandler(e.CommandLine(0), True)
			End If
		End Sub

		Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
			' Once Terminating is set, further exceptions close the application instead of showing
			' the error form.
			If Terminating Then
				e.ExitApplication = True
				Exit Sub
			End If

			TTLog.LogMessage("Exception: " + e.Exception.Message, e.Exception.StackTrace)
			' Exit answers OK and ends the program; Continue (or a box already open) answers Cancel and keeps it running.
			e.ExitApplication = TTExceptionForm.Display(e.Exception, My.Resources.Localization.UnknownError) = DialogResult.OK
		End Sub

	End Class

End Namespace
