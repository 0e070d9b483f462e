Imports System.Net.Sockets
Public Class CurrentVersion 
	Public Const Version As String = "14.10.2803"
End Class

Public Class CaltaTorServer
	''' <summary>
	''' Fixed host and port; every use of CaltaTorServer picks up changes to these.
	''' </summary>
	Public Const IP As String = "license.example"
	Public Const port As Integer = 4711
End Class

Public Class LicenseIdentification
	Public Shared WhoAmI As CaltaTor_Version
	''' <summary>
	''' Shared across the application and empty until assigned.
	''' </summary>
	Public Shared LicenseKey As String = String.Empty
End Class

Public Class ServerCommunication
	Public Const LicenseSuccessfullyVerified As Byte = 1
End Class

Public Class Version_Text
	Public Const Version_Text_Enterprise As String = "Corporate"
	Public Const Version_Text_Professional As String = "Professional"
	Public Const Version_Text_Basic As String = "Basic"
	Public Const Version_Text_Free As String = "Free"
End Class

Public Class LicenseText
	''' <summary>
	''' Shared Object fields rather than constants, so unlike Version_Text they can be reassigned at
	''' run time.
	''' </summary>
	Public Shared good As Object = "Good"
	Public Shared expired As Object = "Expired"
	Public Shared cloned As Object = "Cloned"
	Public Shared trial As Object = "Free for personal user"
End Class
