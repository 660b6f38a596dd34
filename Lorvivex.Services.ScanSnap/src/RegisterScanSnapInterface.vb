Imports System.Diagnostics
Imports System.Environment
Imports System.IO
Imports System.IO.Path
Imports Microsoft.Win32

Public Class RegisterScanSnapInterface
	Const quote As [String] = """"

	''' <summary>
	''' Registers the ScanSnap Interface COM 
	''' 
	''' Notes: A console bat needs to be ran as Administrator to register the interface with Windows
	''' </summary>
	''' <remarks></remarks>
	Public Shared Sub Register()
		'1. Get the path to the execute scan snap interface files
		Dim path As String = GetDirectoryName(ExtractScanSnapInterface.ScansnapInterfacePath)

		'2. Create ScanSnapInterface.ini
		Dim filename As String = Combine(path, "ScanSnapInterface.ini")
		' Only created when absent, so an existing ini keeps its contents.
		If (Not File.Exists(filename)) Then
			Using File.Create(filename)
			End Using
		End If

		'2. Extract a console bat file
		Dim extractionService As New ExtractRegistrationService()
		Dim extractedfilename As String = extractionService.ExtractRegistration()


		Dim info As New ProcessStartInfo()
		' Shell execute is required for the runas verb to request elevation.
		info.UseShellExecute = True
		info.FileName = extractedfilename
		'"ScanSnapInterface" "%ScanSnapPath%\ScanSnapInterface.exe" "%ScanSnapPath%\ScanSnapInterface.ini" "R"
		info.Arguments = quote & "ScanSnapInterface" & quote & " " & quote & ExtractScanSnapInterface.ScansnapInterfacePath & quote & " " & quote & filename & quote & " " & quote & "R" & quote
		' Declining the elevation prompt makes Process.Start throw.
		info.Verb = "runas"

		' Execute the extracted BAT console file as admin
		Dim proc As Process = Process.Start(info)
		proc.WaitForExit()

		' Executed delete the extracted BAT console file
		File.Delete(extractedfilename)
	End Sub

	Public Shared Function IsRegistered() As [Boolean]
		' On 64-bit Windows the 32-bit registration lives under Wow6432Node.
		Dim keyLocation As [String] = If(Environment.Is64BitOperatingSystem, "SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\ScanSnapInterface\", "SOFTWARE\PFU\ScanSnap Extension\ScanSnapInterface\")

		Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyLocation)
		' The key's presence alone counts as registered; no values are read.
		If IsNothing(key) Then
			Return False
		Else
			key.Close()
		End If

		Return True
	End Function
End Class
