' Stand-in for the Windows Script Host's WScript.Shell object, which has no COM server here:
' CreateObject("WScript.Shell") finds this class by its ProgId. It holds only the member the
' uninstall form calls, and takes each special folder's path from the machine.
<System.Runtime.InteropServices.ProgId("WScript.Shell")> Public Class WshShell
	Public ReadOnly Property SpecialFolders(ByVal Name As String) As String
		Get
			Return Environment.GetFolderPath(CType([Enum].Parse(GetType(Environment.SpecialFolder), Name), Environment.SpecialFolder))
		End Get
	End Property
End Class
