' Removes an installed product named on the command line. On load, the form takes the name that
' follows "/p" and reads that product's install folder from its Uninstall registry entry. It
' deletes the folder, then deletes the registry entry, then deletes the product's .lnk shortcuts
' from the per-user, common and old-style profile desktop and start-menu folders. A failure while
' reading the name, deleting the folder or deleting the registry entry shows a message and ends
' the process; on success a message is shown and the process also ends.
Partial Class frmUninstall
	Public Sub New()
		MyBase.New()
		' The new instance becomes the shared default when DefInstance is the one creating it, or
		' when this form's type holds the program's entry point; any reflection failure is
		' ignored.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmUninstall
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmUninstall
		Get
			' Creates a new default instance when none exists or the old one was disposed; the
			' flag set around New tells the constructor to register itself.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmUninstall
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmUninstall)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	Private msProductName As String
	Private msInstallLocation As String = ""
	Private Sub frmUninstall_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim vSeparator As Char
		Dim rkey As Microsoft.Win32.RegistryKey
		Dim strMainMenu As String
		Dim strDesktop As String
		Dim strCommonAppData As String
		Dim StartDirectory As String

		If Environment.CommandLine.Length = 0 Then
			Me.Close()
			End
		End If

		Show()
		vSeparator = "*"

		Try
			Dim strcmd As String
			strcmd = Environment.CommandLine

			' Both switch spellings become the separator, so element 1 of the split is the product
			' name: `setup.exe /p MyApp` becomes `setup.exe *MyApp`, which yields "MyApp". With no
			' switch the split has one element, and the index error is reported as "Path Not
			' Found".
			strcmd = strcmd.Replace("/p ", vSeparator)
			strcmd = strcmd.Replace("/P ", vSeparator)
			msProductName = strcmd.Split(vSeparator)(1)
		Catch ex As Exception
			MsgBox("Path Not Found: " & ex.Message, MsgBoxStyle.Critical, "DevInfo 5.0")
			System.Windows.Forms.Application.Exit()
			End
		End Try

		lblCaption.Text = "Please wait while the setup removes " & msProductName & " from your system."

		' Repaints now because the work below runs on the UI thread and would block painting until
		' the end.
		lblCaption.Refresh()
		Me.Refresh()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		Dim ProductName As String
		ProductName = msProductName

		' Opened read-only; if the entry is missing, msInstallLocation stays "" and the folder
		' step is skipped.
		rkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\" & ProductName)
		If Not rkey Is Nothing Then
			msInstallLocation = CStr(rkey.GetValue("Install Location", ""))
			rkey.Close()
		End If

		If msInstallLocation.Length > 0 Then
			' Drops one trailing backslash, for example "C:\Apps\X\" becomes "C:\Apps\X".
			If msInstallLocation.Substring(msInstallLocation.Length - 1, 1) = "\" Then
				msInstallLocation = Mid(msInstallLocation, 1, Len(msInstallLocation) - 1)
			End If

			If System.IO.Directory.Exists(msInstallLocation) Then
				'On Local Machine
				Try
					' Deletes recursively; if this fails, the process ends before the registry
					' entry is removed, so the uninstall can be run again.
					System.IO.Directory.Delete(msInstallLocation, True)
				Catch ex As Exception
					MsgBox("One of the files is in use from the location " & msInstallLocation & vbCrLf & ". Kindly run the UnInstall later. " & ex.Message, MsgBoxStyle.Critical, msProductName)
					System.Windows.Forms.Application.Exit()
					End
				End Try
			End If
		End If
		If ProductName.Length > 0 Then
			' Opened writable, which the subkey deletion below requires.
			rkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall", True)
			Try
				' The exception for a missing subkey is swallowed, so an absent entry is not
				' an error. Any other failure is shown and the program ends without success.
				rkey.DeleteSubKeyTree(ProductName, True)
			Catch ex As ArgumentException
				'Sub key not found 
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Critical, msProductName)
				System.Windows.Forms.Application.Exit()
				End
			End Try
			rkey.Close()
		End If

		Dim WshShell As Object
		' The late-bound shell object supplies the current user's Desktop and Programs folders.
		WshShell = CreateObject("WScript.Shell")
		strDesktop = WshShell.SpecialFolders("Desktop")
		StartDirectory = WshShell.SpecialFolders("Programs")
		System.IO.File.Delete(strDesktop & "\" & ProductName & ".lnk")
		System.IO.File.Delete(StartDirectory & "\" & ProductName & ".lnk")
		WshShell = Nothing

		'----------------------------------------------------------
		strMainMenu = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)   'Desktop
		If System.IO.Directory.Exists(strMainMenu) Then
			System.IO.File.Delete(strMainMenu & "\" & ProductName & ".lnk")
		End If

		strMainMenu = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)  'Start Menu
		If System.IO.Directory.Exists(strMainMenu) Then
			System.IO.File.Delete(strMainMenu & "\" & ProductName & ".lnk")
			If System.IO.Directory.Exists(strMainMenu & "\Programs") Then
				System.IO.File.Delete(strMainMenu & "\Programs\" & ProductName & ".lnk")
			End If
		End If
		strCommonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
		If System.IO.Directory.Exists(strCommonAppData) Then
			' Mid keeps the text before the last separator, giving the parent of the common data
			' folder, for example "C:\Documents and Settings\All Users\Application Data" becomes
			' "C:\Documents and Settings\All Users"; "\Desktop" and "\Start Menu" are then
			' appended to it.
			strCommonAppData = Mid(strCommonAppData, 1, strCommonAppData.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
			strMainMenu = strCommonAppData & "\Desktop"
			If System.IO.Directory.Exists(strMainMenu) Then
				System.IO.File.Delete(strMainMenu & "\" & ProductName & ".lnk")
			End If

			strMainMenu = strCommonAppData & "\Start Menu"
			If System.IO.Directory.Exists(strMainMenu) Then
				System.IO.File.Delete(strMainMenu & "\" & ProductName & ".lnk")
				strMainMenu = strCommonAppData & "\Start Menu\Programs"
				If System.IO.Directory.Exists(strMainMenu) Then
					System.IO.File.Delete(strMainMenu & "\" & ProductName & ".lnk")
				End If
			End If
		End If

		' Only the existence of the All Users profile folder is checked before both shortcut
		' deletions.
		If System.IO.Directory.Exists("C:\Windows\Profiles\All Users\") Then
			strDesktop = "C:\Windows\Profiles\All Users\Desktop\"
			StartDirectory = "C:\Windows\Profiles\All Users\Start Menu\"
			System.IO.File.Delete(strDesktop & "\" & ProductName & ".lnk")
			System.IO.File.Delete(StartDirectory & "\" & ProductName & ".lnk")
		End If

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' This point is reached only when every earlier step has completed without ending the
		' process.
		MsgBox(msProductName & " successfully uninstalled.", MsgBoxStyle.Information, msProductName & " UnInstall")
		Me.Close()
		End
	End Sub
End Class
