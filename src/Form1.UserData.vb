Imports Microsoft.Win32
Imports System.IO

Partial Public Class Form1
	Inherits System.Windows.Forms.Form


	Private Sub DeleteDemo()
		lblProgress.Text = My.Resources.ProgressDemo
		' The work runs on the UI thread, so this lets the label repaint.
		Application.DoEvents()

		Dim aDemo() As String = {"Act7Demo", "Act8Demo", "Act9Demo", "Act10Demo", "Act11Demo"}

		Dim sFolderName As String
		Dim sDemo As String
		Dim sDatabaseFolder As String
		Dim sFileName As String

		'check for directories
		Dim sKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
		Dim sValue As String = "Common Documents"

		Dim rkParent As RegistryKey = Registry.LocalMachine
		Dim rkSubkey As RegistryKey

		'get the shared folder location for all ACT users
		rkSubkey = rkParent.OpenSubKey(sKey)
		sFolders = CStr(rkSubkey.GetValue(sValue))
		rkSubkey.Close()

		Dim sExt As String
		Dim sFile As String

		For Each sFolderName In aFolderNames	'for each version of ACT
			' For example, "<shared docs>\ACT\<name>\Databases" for each name in aFolderNames.
			sDatabaseFolder = sFolders & "\ACT\" & sFolderName & "\Databases"

			For Each sDemo In aDemo	'for each demo version
				'check if database has been created
				If (Directory.Exists(sDatabaseFolder & "\" & sDemo & "-database files")) Then
					Try
						If (Directory.Exists(sDatabaseFolder & "\" & sDemo & "-database files")) Then
							Directory.Delete(sDatabaseFolder & "\" & sDemo & "-database files", True)
							swLog.WriteLine("Deleting folders " & sDatabaseFolder & "\" & sDemo & "-database files")
						End If
					Catch ex As Exception
						swLog.WriteLine("Error deleting " & sDatabaseFolder & " " & ex.Message)
					End Try
				End If

				' Each demo can leave three files, such as Act9Demo.pad, Act9Demo.adf and
				' Act9Demo.alf.
				Dim aExtensions() As String = {".pad", ".adf", ".alf"}
				For Each sExt In aExtensions
					Try
						sFile = sDatabaseFolder & "\" & sDemo & sExt
						If (File.Exists(sFile) = True) Then
							File.Delete(sFile)
							swLog.WriteLine("Deleting files " & sFile)
						End If
					Catch ex As UnauthorizedAccessException
						'Cannot delete files in SE7 because it is running
						bReboot = True
					Catch ex As Exception
						swLog.WriteLine("Error deleting " & sFile & " " & ex.Message)
					End Try
				Next

			Next
		Next

		'delete the demos in the app folder. Note that making a db personal deletes the app folder entries so no need to do something with the *.cnn file
		For Each sFolderName In aFolderNames	'for each version of ACT
			' sFolders is reused as a scratch path by every step, so it is reset here. This pass
			' looks only at the .pad file of each demo under the personal folder.
			sFolders = sPersonalFolder
			sDatabaseFolder = sFolders & "\ACT\" & sFolderName & "\Databases"

			For Each sDemo In aDemo	'for each demo version
				Try
					sFile = sDatabaseFolder & "\" & sDemo & ".pad"

					If (File.Exists(sFile) = True) Then
						File.Delete(sFile)
						swLog.WriteLine("Deleting files " & sFile)
					End If

				Catch ex As Exception
					swLog.WriteLine("Error deleting " & sFile & " " & ex.Message)
				End Try
			Next
		Next

		swLog.WriteLine("")
		' Flushing after each step keeps the log complete if a later step stops the program.
		swLog.Flush()

	End Sub


	Private Sub DeletePersonalData()
		'Delete the ACT folder
		Dim sFolderPreferences As String
		Dim sFolderPersonal As String
		Dim sFolder As String

		lblProgress.Text = My.Resources.ProgressWait
		Application.DoEvents()
		sFolders = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

		'Document and Settings\person name\Application Data\Act
		lblProgress.Text = My.Resources.ProgressPreferences
		Application.DoEvents()

		For Each sACTVer As String In aFolderNames
			'this task might take a while
			sFolderPreferences = sFolders & "\ACT\" & sACTVer & "\Preferences"
			sFolderPersonal = sPersonalFolder & "\ACT\" & sACTVer & "\Preferences"
			If Directory.Exists(sFolderPreferences) Then
				Try
					' This backup must run before the folder is deleted below, because the source
					' lies inside it. If the move fails, only the error is logged and the delete
					' still goes ahead.
					' This makes missing parent folders and merges into a backup left by an earlier run.
					My.Computer.FileSystem.MoveDirectory(sFolderPreferences, sFolderPersonal, True)
					swLog.WriteLine("")
					swLog.WriteLine("Backing up " & sFolderPreferences & " to " & sFolderPersonal)
					swLog.WriteLine("")
				Catch ex As Exception
					swLog.WriteLine("Error backing up preferences " & ex.Message)
				End Try
			End If
		Next

		lblProgress.Text = My.Resources.ProgressWait
		Application.DoEvents()

		'Jan 6 2006 All users now have the same personal data so it is safe to delete all>
		'Jul 27 2009
		sFolder = Path.Combine(sFolders, "ACT")
		' The whole folder is removed recursively, including any preferences folder that was not
		' moved.
		If Directory.Exists(sFolder) Then
			Try
				' The attempt is logged first, so it is recorded even if the delete throws.
				swLog.WriteLine("Deleting folder " & sFolder)
				Directory.Delete(sFolder, True)
			Catch ex As Exception
				swLog.WriteLine("Error deleting folder " & sFolder & " " & ex.Message)
			End Try
		End If

		' Per-user registry keys are touched only when bDelACT6 is set.
		If bDelACT6 Then
			Dim oSubs() As String
			Dim rkCurrentUser As RegistryKey = Registry.CurrentUser
			Dim rkSubkey As RegistryKey

			rkSubkey = rkCurrentUser.OpenSubKey("Software\Act", True)
			If (Not rkSubkey Is Nothing) Then
				Dim sACT As String
				oSubs = rkSubkey.GetSubKeyNames()
				rkSubkey.Close()
				For Each sACT In oSubs
					' The uninstaller's own subkey is skipped so that its settings survive. Every
					' other subkey is removed with its whole tree.
					If sACT.CompareTo("ACT!Uninstaller") <> 0 Then
						rkSubkey = rkCurrentUser.OpenSubKey("Software\Act\" & sACT, True)
						If (Not rkSubkey Is Nothing) Then
							rkSubkey.Close()
							Try
								'delete the subkey
								rkCurrentUser.DeleteSubKeyTree("Software\Act\" & sACT)
								swLog.WriteLine("Deleting Current User Registry key Software\Act\" & sACT)
							Catch ex As Exception
								swLog.WriteLine("Error accessing Registry for Software\Act  " & ex.Message)
							End Try
						End If
					End If
				Next
			End If
		End If
		swLog.WriteLine("")
		swLog.Flush()
	End Sub

	Private Sub DeleteWebHelp()

		lblProgress.Text = My.Resources.ProgressWait
		Application.DoEvents()
		sFolders = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
		sFolders &= "\Sage Software, Inc\Sage ACT!\"

		lblProgress.Text = My.Resources.ProgressWait
		Application.DoEvents()

		If Directory.Exists(sFolders) Then
			Try
				swLog.WriteLine("Deleting Web Help folder " & sFolders)
				Directory.Delete(sFolders, True)
			Catch ex As Exception
				swLog.WriteLine("Error deleting Web Help folder " & sFolders & " " & ex.Message)
			End Try
		End If

		swLog.WriteLine("")
		swLog.Flush()
	End Sub

	Public Sub CleanACTRegistry()
		lblProgress.Text = My.Resources.ProgressRegistry
		Application.DoEvents()
		'clean up the registry
		CleanACTClasses()
		CleanACTLocalMachine()
		CleanACTCurrentUser()
	End Sub

End Class
