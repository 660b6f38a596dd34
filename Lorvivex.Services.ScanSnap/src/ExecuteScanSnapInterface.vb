''' <summary>
''' Runs the external scanning interface executable as a hidden child process with the duplex flag
''' as its argument ("True" or "False"), and returns its standard output, or "ERROR" if any step
''' throws.
''' </summary>
Public Class ExecuteScanSnapInterface
	Public Shared Function Execute(ByVal isduplex As Boolean) As [String]
		Dim retval As String = String.Empty
		Try
			Dim proccess As New System.Diagnostics.Process()
			proccess.StartInfo.FileName = ExtractScanSnapInterface.ScansnapInterfacePath
			proccess.StartInfo.Arguments = isduplex.ToString()
			proccess.StartInfo.UseShellExecute = False
			proccess.StartInfo.CreateNoWindow = True
			proccess.StartInfo.RedirectStandardOutput = True
			proccess.Start()
			' Read all output before WaitForExit, so the child cannot block forever on a full
			' output pipe.
			retval = proccess.StandardOutput.ReadToEnd()
			proccess.WaitForExit()
			proccess.Close()
			proccess.Dispose()
		Catch ex As Exception
			Return "ERROR"
		End Try

		Return retval
	End Function
End Class
