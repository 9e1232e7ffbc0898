' Runs the built program as a user would, in its own process: mono with MONO_IOMAP=all on the
' display that xvfb-run gives. Its message box is found by its title and closed with xdotool.
Public Class UnInstallTests
	Implements IDisposable

	Private Const UninstallKey As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
	Private ReadOnly ProductName As String = "Test Product " & Guid.NewGuid().ToString("N")
	Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
	Private ReadOnly InstallFolder As String = Path.Combine(Root, "Install Here")
	Private ReadOnly Desktop As String = Path.Combine(Root, "Desktop")

	Public Sub New()
		Directory.CreateDirectory(Path.Combine(InstallFolder, "sub"))
		File.WriteAllText(Path.Combine(InstallFolder, "a.txt"), "a")
		File.WriteAllText(Path.Combine(InstallFolder, "sub", "b.txt"), "b")
		Directory.CreateDirectory(Desktop)
		Using rkey = Registry.LocalMachine.CreateSubKey(UninstallKey & ProductName)
			rkey.SetValue("Install Location", InstallFolder & "\")
		End Using
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & ProductName, False)
		Directory.Delete(Root, True)
	End Sub

	Private Function EntryExists() As Boolean
		Using rkey = Registry.LocalMachine.OpenSubKey(UninstallKey & ProductName)
			Return rkey IsNot Nothing
		End Using
	End Function

	' Starts the program with HOME at this test's folder, closes the box titled Title and
	' returns the program's exit code.
	Private Function RunAndCloseBox(Arguments As String, Title As String) As Integer
		Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DevInfoUnInstall.exe")
		Dim start As New ProcessStartInfo("mono", """" & exe & """ " & Arguments)
		start.UseShellExecute = False
		start.EnvironmentVariables("MONO_IOMAP") = "all"
		start.EnvironmentVariables("HOME") = Root
		Using program = Process.Start(start)
			Try
				Using xdotool = Process.Start("xdotool", "search --sync --name ""^" & Title & "$"" windowfocus --sync key Return")
					Dim closed = xdotool.WaitForExit(60000)
					If Not closed Then xdotool.Kill()
					Assert.True(closed, "No message box titled " & Title)
				End Using
				Assert.True(program.WaitForExit(30000), "The program did not end")
				Return program.ExitCode
			Finally
				If Not program.HasExited Then program.Kill()
			End Try
		End Using
	End Function

	' Runs the uninstall with Locked made immutable by chattr, and closes its error box.
	Private Sub UninstallWithImmutable(Locked As String)
		Process.Start("chattr", "+i """ & Locked & """").WaitForExit()
		Try
			RunAndCloseBox("/p " & ProductName, ProductName)
		Finally
			Process.Start("chattr", "-i """ & Locked & """").WaitForExit()
		End Try
	End Sub

	<Fact>
	Public Sub UninstallRemovesFolderEntryAndShortcut()
		File.WriteAllText(Path.Combine(Desktop, ProductName & ".lnk"), "")
		File.WriteAllText(Path.Combine(Desktop, "Other.lnk"), "")
		Registry.LocalMachine.CreateSubKey(UninstallKey & ProductName & "\Child").Close()

		Assert.Equal(0, RunAndCloseBox("/p " & ProductName, ProductName & " UnInstall"))

		Assert.False(Directory.Exists(InstallFolder))
		Assert.False(EntryExists())
		Assert.False(File.Exists(Path.Combine(Desktop, ProductName & ".lnk")))
		Assert.True(File.Exists(Path.Combine(Desktop, "Other.lnk")))
	End Sub

	<Fact>
	Public Sub WithoutSwitchSaysPathNotFoundAndRemovesNothing()
		RunAndCloseBox("", "DevInfo 5.0")

		Assert.True(EntryExists())
		Assert.True(File.Exists(Path.Combine(InstallFolder, "sub", "b.txt")))
	End Sub

	<Fact>
	Public Sub FolderThatCannotBeDeletedKeepsEntry()
		Dim locked = Path.Combine(InstallFolder, "a.txt")
		UninstallWithImmutable(locked)

		Assert.True(EntryExists())
	End Sub

	' Mono keeps each key as a folder under /etc/mono/registry; an immutable one can't be deleted.
	<Fact>
	Public Sub EntryThatCannotBeDeletedIsNotReportedUninstalled()
		Registry.LocalMachine.CreateSubKey(UninstallKey & ProductName & "\Child").Close()
		Dim locked = "/etc/mono/registry/LocalMachine/" & (UninstallKey & ProductName).ToLower().Replace("\", "/") & "/child"
		UninstallWithImmutable(locked)

		Assert.True(EntryExists())
	End Sub
End Class
