Imports System.IO

Module Mdl_NetworkPath
	''' <summary>
	''' UNC paths count as network without touching the drive; otherwise the drive of the path root
	''' is queried, and a relative path with no root gives False.
	''' </summary>
	Function IsNetworkOrMappedPath(sPath As String) As Boolean
		If String.IsNullOrEmpty(sPath) = False Then
			' check UNC path
			If sPath.StartsWith("\\") Then Return True
			Try
				' check if DriveLetter is NetworkDrive
				Dim sPathRoot As String = System.IO.Path.GetPathRoot(sPath)
				If String.IsNullOrEmpty(sPathRoot) = False Then
					Dim pathRoot As New DriveInfo(sPathRoot)
					Return pathRoot.DriveType = DriveType.Network
				End If
			Catch ex As ArgumentException
				Return False
			End Try
		End If
		Return False
	End Function
	Public Function NetworkPathIsAvailable(networkPath As String,
										   Optional timeout As Integer = 2000) As Boolean
		Try
			If String.IsNullOrEmpty(networkPath) = False Then
				Dim checkTask = New Task(Of Boolean)(Function()
					Dim sUriAddress As New Uri(networkPath)
					Dim oFileReference As FileInfo = New FileInfo(sUriAddress.LocalPath)
					Return oFileReference.Directory.Exists
				End Function)
				checkTask.Start()
				' Wait gives False after the timeout while the task keeps running in the
				' background; a fault in the task, such as an invalid URI, surfaces from Wait and
				' ends in the catch, giving False.
				Return checkTask.Wait(timeout) AndAlso checkTask.Result
			End If
		Catch ex As Exception
			Return False
		End Try
		Return False
	End Function
End Module
