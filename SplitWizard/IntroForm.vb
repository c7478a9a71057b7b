' This form gates entry to the split wizard. On load it makes a shared application-data subfolder,
' converts or creates a configuration file and reads the trial limits. It then decides from stored
' files and registry values whether the copy is licensed, in trial or expired. Licensed copies
' whose stored version matches the installed XmlSplit executable open SplitDialog directly;
' licensed copies without that match go through btnRegister_Click, which writes a registry value,
' takes a code from RegForm and runs XmlSplit with it. Every shared file helper builds its path
' from commonAppFolder, so Intro_Load must set that first, and results travel through
' SplitDialog's shared flags IsRegistered, IsRegisteredOnline, regcode and licensedTo.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Microsoft.Win32

Public Class IntroForm

	''' <summary>
	''' Exit codes of the XmlSplit process; btnRegister_Click maps some of them to reason texts.
	''' </summary>
	Const FILEREADERROR As Integer = 16
	Const ILLEGALCHARACTERS As Integer = 15

	Const NOUSERACCESS As Integer = 19
	Const FILEOPENERROR As Integer = 20
	Const NOTWELLFORMED As Integer = 21
	Const UNKNOWNWRITEFAILURE As Integer = 22

	Const NAMEPROCESSINGERROR As Integer = 25
	Const OPERATIONCANCELLED As Integer = 26
	Const BADMEDIAERROR As Integer = 27

	Const OUTOFSPACE As Integer = 28

	''' <summary>
	''' Set at the start of Intro_Load; each shared helper prefixes its file path with this value.
	''' </summary>
	Friend Shared commonAppFolder As [String] = String.Empty
	''' <summary>
	''' Filled by CheckTrial and shown in the trial text of Intro_Load.
	''' </summary>
	Friend Shared daysLeft As Integer = 0
	Friend Shared splitsLeft As Integer = 0

	''' <summary>
	''' True once CheckTrial reports expiry, whether called from Intro_Load or from CheckLicense;
	''' btnContinue_Click reads it.
	''' </summary>
	Private trialExpired As Boolean

	''' <summary>
	''' ReadMaxVariables sets a fixed deadline here; CheckTrial later replaces it with start date
	''' plus maxTrialDays, or with the current time when the split count runs out.
	''' </summary>
	Friend Shared maxTrialDate As DateTime
	Friend Shared maxTrialDays As Integer
	Friend Shared maxUseCount As Integer
	Friend Shared maxFileSize As Integer

	Friend Shared UNHANDLEDEXCEPTION As Integer = 29

	Private wizardDialog As SplitDialog
	''' <summary>
	''' The two checksum values CheckLicense accepts for a license code.
	''' </summary>
	Private _KeyA As Integer
	Private _KeyB As Integer

	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Order matters: folder, configuration file, dialog, limits, then license checks, because
	''' CheckTrial and CheckLicense compare against the limits read by ReadMaxVariables.
	''' </summary>
	Private Sub Intro_Load(sender As Object, e As EventArgs)
		' Requests exit when a managed or native debugger is present.
		If System.Diagnostics.Debugger.IsAttached OrElse NativeMethods.unmanagedDebuggerPresent() Then
			Application.[Exit]()
		End If

		commonAppFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
		Try
			Dim s As String = commonAppFolder
			If Not Directory.Exists(s) Then
				MessageBox.Show("Windows cannot locate the Common Application Data folder.")
				Application.[Exit]()
				Exit Sub
			End If

			' CreateDirectory also creates any missing parent folder, so both levels exist after
			' this.
			s += "\Garnolor\garnolortemp"
			If Not Directory.Exists(s) Then
				Directory.CreateDirectory(s)
			End If
		Catch ex As Exception
			MessageBox.Show(ex.Message)
			Application.[Exit]()
			Exit Sub
		End Try

		Me.CenterToParent()

		' Needs commonAppFolder, which is why it comes after the folder check.
		PrepareConfigFile()

		Me.txtmsg1.Text = "XmlSplit is a command-line program for splitting XML files." & Environment.NewLine & Environment.NewLine & "The Wizard creates Windows Script Host, Powershell and Windows Command scripts for running XmlSplit." & Environment.NewLine & Environment.NewLine & "It can also split XML files directly. Either way, files may be split without writing any code. "

		wizardDialog = New SplitDialog()

		' Must precede the checks below, which use the dates, day count, use count and checksums
		' read here.
		ReadMaxVariables()

		' ReadRegisteredVersion is non-empty only when the stored version equals the installed
		' executable's version, so an empty result sends the copy to the trial check alone.
		If [String].IsNullOrEmpty(ReadRegisteredVersion()) Then
			trialExpired = CheckTrial()
		Else
			CheckLicense()
		End If

		If SplitDialog.IsRegistered AndAlso ReadRegisteredVersion() = FileVersionInfo.GetVersionInfo(SplitDialog.FindXmlSplitPath()).FileVersion.Replace(".", "") Then
			SplitDialog.IsRegisteredOnline = True
		End If

		' A valid license that is not yet matched to this version needs a writable configuration
		' and a new registration.
		If SplitDialog.IsRegistered AndAlso Not SplitDialog.IsRegisteredOnline Then
			If Not CanWriteConfig() Then
				Dim res As DialogResult = MessageBox.Show("Unable to write to configuration file located in folder " & commonAppFolder & "\Garnolor" & Environment.NewLine & "which may require administrator rights. The program may not be able to perform all tasks. Continue?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
				If res = DialogResult.No Then
					Application.[Exit]()
					Exit Sub
				End If
			End If

			' On success this opens the wizard and closes the form; otherwise IsRegisteredOnline
			' stays False and the check below exits.
			btnRegister_Click(Nothing, Nothing)

			If Not SplitDialog.IsRegisteredOnline Then
				MessageBox.Show("The program cannot be run until this version is registered online." & Environment.NewLine & "Please contact vendor to report problems.")
				Application.[Exit]()
				Exit Sub
			End If
		ElseIf SplitDialog.IsRegistered AndAlso SplitDialog.IsRegisteredOnline Then
			Me.Hide()
			wizardDialog.ShowDialog()
			Me.Close()
		End If

		If Not SplitDialog.IsRegistered Then
			txtMsg2.Text += "Trial expires after " + maxTrialDays.ToString() + " days or " + maxUseCount.ToString() + " splits, whichever occurs first."
			txtMsg2.Text += " Days left: " & daysLeft.ToString() + ". Splits left: " + splitsLeft.ToString() & Environment.NewLine
			' Integer division by 1,000,000, so a limit of 52,428,800 bytes shows as "52 MB".
			txtMsg2.Text += "The trial is limited to files up to " + [String].Format("{0:N0} MB", maxFileSize \ 1000000)
			txtMsg2.Text += " The licensed version has no size limit." & Environment.NewLine & "Split files are written with 'XmlSplit Trial' comments"
		End If

		txtMsg2.Text += Environment.NewLine + Environment.NewLine + "Note: to use Microsoft's Windows Script Host or Powershell, they must be installed and working."

		' Clears the selection so the message text is not shown highlighted.
		txtmsg1.SelectionLength = 0
		txtmsg1.SelectionStart = 0
	End Sub

	Private Sub Intro_Shown(sender As Object, e As EventArgs)
		Me.BringToFront()
	End Sub

	''' <summary>
	''' Registers in four steps: write and verify a machine registry value, locate the executable,
	''' get a code from RegForm, then run the executable with that code and report its exit code.
	''' </summary>
	Private Sub btnRegister_Click(sender As Object, e As EventArgs)
		Dim rkresults As RegistryKey = Nothing
		Dim rkHKLM As RegistryKey = Nothing
		Dim rkcreate As RegistryKey
		Try
			' A missing root key leaves rkresults Nothing, so the next call throws and the Catch
			' shows the access-denied message.
			rkresults = Registry.LocalMachine.OpenSubKey(KeyMaterial.RegisterRootPath, True)
			rkcreate = rkresults.CreateSubKey(KeyMaterial.RegisterVendorKey)
			rkHKLM = rkcreate.CreateSubKey(KeyMaterial.RegisterProductKey)
			rkHKLM.SetValue(KeyMaterial.RegisterValueName, KeyMaterial.RegisterValueData)
			' After a 200 ms pause a separate check value is read back; a mismatch or missing
			' value ends registration.
			Thread.Sleep(200)
			If rkHKLM Is Nothing OrElse rkHKLM.GetValue(KeyMaterial.RegisterCheckName).ToString() <> KeyMaterial.RegisterCheckData Then
				MessageBox.Show(KeyMaterial.RegisterWriteFailed)
				Exit Sub
			End If
			If rkresults IsNot Nothing Then
				rkresults.Close()
			End If
		Catch
			MessageBox.Show(KeyMaterial.RegisterAccessDenied)
			Exit Sub
		End Try

		' With no known executable the user browses for one; a chosen file whose lowercase name
		' lacks the executable extension ends registration.
		Dim exePath As String = SplitDialog.FindXmlSplitPath()
		If String.IsNullOrEmpty(exePath) Then
			Dim ofd As New OpenFileDialog()
			ofd.Title = KeyMaterial.BrowseTitle
			ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
			ofd.Filter = KeyMaterial.BrowseFilter
			ofd.RestoreDirectory = True
			ofd.CheckFileExists = True
			If ofd.ShowDialog() = DialogResult.OK Then
				exePath = ofd.FileName
				If Not exePath.ToLower().EndsWith(KeyMaterial.ExeExtension) Then
					Exit Sub
				End If
			Else
				Exit Sub
			End If
		End If

		' Cleared first so that only a code set during this RegForm session, confirmed with OK,
		' lets registration continue.
		SplitDialog.regcode = [String].Empty
		Dim dlg As New RegForm()
		Dim res As DialogResult = dlg.ShowDialog()
		If res <> DialogResult.OK OrElse SplitDialog.regcode = [String].Empty Then
			Exit Sub
		End If

		Try
			Dim procExe As New Process()
			procExe.EnableRaisingEvents = False
			procExe.StartInfo.FileName = exePath
			procExe.StartInfo.Arguments = KeyMaterial.RegisterArguments & SplitDialog.regcode
			procExe.Start()
			' Polls until the process exits, because ExitCode can only be read afterwards.
			While Not procExe.HasExited
			End While
			' Exit code 0 sets both registration flags and opens the wizard modally; this form
			' closes when the wizard does.
			If procExe.ExitCode = 0 Then
				MessageBox.Show(KeyMaterial.VersionSaved, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
				SplitDialog.IsRegistered = True
				SplitDialog.IsRegisteredOnline = True
				Me.Hide()
				wizardDialog.ShowDialog()
				Me.Close()
			ElseIf procExe.ExitCode <> UNKNOWNWRITEFAILURE Then
				Dim msg As [String] = KeyMaterial.ExitCodeText & procExe.ExitCode.ToString() & Environment.NewLine & KeyMaterial.ErrorCodeText

				If procExe.ExitCode = ILLEGALCHARACTERS Then
					msg += KeyMaterial.ReasonIllegalCharacters
				Else
					If procExe.ExitCode = NOTWELLFORMED OrElse procExe.ExitCode = BADMEDIAERROR Then
						msg += KeyMaterial.ReasonNotWellFormed
					Else
						If procExe.ExitCode = OPERATIONCANCELLED Then
							msg += KeyMaterial.ReasonCancelled
						Else
							If procExe.ExitCode = 23 OrElse procExe.ExitCode = 24 OrElse procExe.ExitCode = NAMEPROCESSINGERROR Then
								msg += KeyMaterial.ReasonNameProcessing
							End If
						End If
					End If
				End If
				msg += Environment.NewLine + KeyMaterial.TryAgain
				MessageBox.Show(msg)
			Else
				MessageBox.Show(KeyMaterial.VersionNotUpdated, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
			End If
			procExe.Close()
		Catch ex As Exception
			MessageBox.Show(KeyMaterial.ProcessError + Environment.NewLine + ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Unregistered users see FormTrial, with its expired label hidden, before the form closes.
	''' </summary>
	Private Sub btnClose_Click(sender As Object, e As EventArgs)
		If Not SplitDialog.IsRegistered Then
			Me.Visible = False
			Dim dlg As New FormTrial()
			dlg.Controls("lblExpired").Visible = False
			dlg.ShowDialog()
		End If
		Me.Close()
	End Sub

	''' <summary>
	''' An expired trial offers registration; if the copy is still unregistered afterwards,
	''' FormTrial shows the expired label and the program exits.
	''' </summary>
	Private Sub btnContinue_Click(sender As Object, e As EventArgs)
		If trialExpired Then
			Dim res As DialogResult = MessageBox.Show("If you purchased this program and have a license key, do you wish to activate it now?", "Trial has expired", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			If res = DialogResult.Yes Then
				btnRegister_Click(Nothing, Nothing)
			End If

			If Not SplitDialog.IsRegistered Then
				Dim dlg As New FormTrial()
				dlg.Controls("lblExpired").Visible = True
				dlg.ShowDialog()
				Application.[Exit]()
				Exit Sub
			End If
		End If

		Me.Hide()
		wizardDialog.ShowDialog()
		Me.Close()
	End Sub

	''' <summary>
	''' Convert.ToInt32 throws FormatException on non-numeric text; the deadline's month is fixed at
	''' 4, and trial days and use count are parsed from the same string, so they start equal.
	''' </summary>
	Private Sub ReadMaxVariables()
		Dim s1 As String = KeyMaterial.MaxKeyA
		Dim s2 As String = KeyMaterial.MaxKeyB
		_KeyA = Convert.ToInt32(s1)
		_KeyB = Convert.ToInt32(s2)

		s1 = KeyMaterial.MaxYear
		s2 = "4"
		Dim s3 As String = KeyMaterial.MaxDay
		maxTrialDate = New DateTime(Convert.ToInt32(s1), Convert.ToInt32(s2), Convert.ToInt32(s3))

		Dim s4 As String = KeyMaterial.MaxUseLimit
		maxTrialDays = Convert.ToInt32(s4)
		maxUseCount = Convert.ToInt32(s4)

		s4 = KeyMaterial.MaxTrialSize
		maxFileSize = Convert.ToInt32(s4)
	End Sub

	''' <summary>
	''' Reads one value under the machine or user root chosen by constraint; any other constraint
	''' returns empty. endpoint records the last path step reached, which CheckLicense shows when a
	''' NullReferenceException occurs.
	''' </summary>
	Private Function GetRegistry(constraint As [String], ByRef endpoint As [String]) As [String]
		Dim NEWdata As [String] = [String].Empty
		Dim rkHKLM As RegistryKey = Nothing
		If constraint = KeyMaterial.LookupMachineRoot Then
			rkHKLM = Registry.LocalMachine.OpenSubKey(KeyMaterial.MachineRootPath, False)
		ElseIf constraint = KeyMaterial.LookupUserRoot Then
			rkHKLM = Registry.CurrentUser.OpenSubKey(KeyMaterial.UserRootPath, False)
		Else
			Return [String].Empty
		End If

		endpoint = KeyMaterial.VendorPathText
		' A missing root key leaves rkHKLM Nothing, so this call throws and the caller's
		' NullReferenceException handler reports endpoint.
		Dim rkcreate As RegistryKey = rkHKLM.OpenSubKey(KeyMaterial.LookupVendorKey, False)

		endpoint = KeyMaterial.ProductPathText
		If rkcreate IsNot Nothing Then
			Dim rkprofile As RegistryKey = rkcreate.OpenSubKey(KeyMaterial.LookupProductKey, False)

			endpoint = KeyMaterial.ProfilePathText
			If rkprofile IsNot Nothing Then
				If rkprofile.ValueCount > 0 Then
					' The value is read only when the product key holds at least one value; an
					' absent name yields Nothing.
					NEWdata = DirectCast(rkprofile.GetValue(KeyMaterial.LookupValueName), [String])
				End If
			End If
		End If

		If rkHKLM IsNot Nothing Then
			rkHKLM.Close()
		End If

		Return NEWdata
	End Function

	''' <summary>
	''' Tries the machine root first and the user root only when that is empty. Values of 20 or more
	''' characters are decrypted; a result longer than 10 characters without the trial signature is
	''' split, e.g. 25 characters give a 15-character customer name and a 10-character code whose
	''' checksum must equal _KeyA or _KeyB.
	''' </summary>
	Private Function CheckLicense() As Boolean
		Dim o As New Misc()
		Dim bok As Boolean = True
		Dim regpath As [String] = ""
		Dim regdata As [String] = [String].Empty
		Dim regvalue As [String] = [String].Empty
		Dim checksum As Integer = 0
		Try
			regvalue = GetRegistry(KeyMaterial.LicenseMachineRoot, regpath)
			If [String].IsNullOrEmpty(regvalue) Then
				regvalue = GetRegistry(KeyMaterial.LicenseUserRoot, regpath)
			End If

			If regvalue.Length >= 20 Then
				regdata = o.DecryptTrialKey(regvalue)
			End If

			If regdata.Length > 10 AndAlso Not regdata.ToUpper().StartsWith(KeyMaterial.LicenseTrialSignature) Then
				Dim customer As [String] = regdata.Substring(0, regdata.Length - 10)
				regdata = regdata.Substring(regdata.Length - 10)
				checksum = o.CheckSum(regdata)
				If checksum <> _KeyA AndAlso checksum <> _KeyB Then
					MessageBox.Show(KeyMaterial.ChecksumMismatch)
				Else
					SplitDialog.IsRegistered = True
					SplitDialog.licensedTo = customer
				End If
			End If

			' Unlicensed copies fall back to the trial check; expiry moves maxTrialDate to now and
			' makes the result False.
			If Not SplitDialog.IsRegistered Then
				If bok Then
					trialExpired = CheckTrial()
					If trialExpired Then
						SplitDialog.IsRegistered = False
						maxTrialDate = DateTime.Now
						bok = False
					End If
				End If
			End If
		Catch ex As FormatException
		Catch ex As NullReferenceException
			' regpath shows how far GetRegistry got before the missing key.
			MessageBox.Show(KeyMaterial.RegistryNotFound + regpath + Environment.NewLine + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			bok = False
		Catch ex As System.Security.SecurityException
			MessageBox.Show(KeyMaterial.RegistryReadDenied + Environment.NewLine + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			bok = False
		Catch ex As UnauthorizedAccessException
			MessageBox.Show(KeyMaterial.RegistryAccessDenied + Environment.NewLine + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			bok = False
		Catch ex As Exception
			MessageBox.Show(KeyMaterial.LicenseError + Environment.NewLine + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			bok = False
		End Try
		Return bok
	End Function

	''' <summary>
	''' Returns True when the trial has expired. The fixed deadline is checked first, then a missing
	''' trial file counts as not expired, then a large version jump restarts the trial, and
	''' otherwise the stored key and split count decide.
	''' </summary>
	Private Function CheckTrial() As Boolean
		' Past the fixed deadline the expired FormTrial is shown and the form closes before any
		' file is read.
		If Not SplitDialog.IsRegistered AndAlso DateTime.Compare(DateTime.Now, maxTrialDate) > 0 Then
			Dim dlg0 As New FormTrial()
			dlg0.Controls(KeyMaterial.ExpiredLabelName).Visible = True
			dlg0.ShowDialog()
			Me.Close()
			Return True
		End If

		Dim o As New Misc()
		Dim expired As Boolean = False
		Dim filepath As [String] = commonAppFolder & KeyMaterial.TrialConfigFile
		' Without the trial file daysLeft and splitsLeft keep their current values and the trial
		' counts as active.
		If Not File.Exists(filepath) Then
			Return expired
		End If

		Dim savedVersion As String = GetStoredVersion()
		Dim currentVersion As String = SplitDialog.FindXmlSplitPath()
		If Not [String].IsNullOrEmpty(currentVersion) Then
			currentVersion = FileVersionInfo.GetVersionInfo(currentVersion).FileVersion
			currentVersion = currentVersion.Replace(".", "")

			' A version jump resets both counters to their maximums and rewrites three elements of
			' the trial file, the date element taking today's short date.
			If IsUpgradeNeeded(currentVersion, savedVersion) Then
				daysLeft = maxTrialDays
				splitsLeft = maxUseCount
				Try
					Dim doc As New XmlDocument()
					doc.Load(filepath)
					Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.TypesElement)(0).ChildNodes(0)
					node.Value = o.Encode(KeyMaterial.TypesValue)
					node = doc.GetElementsByTagName(KeyMaterial.DateElement)(0).ChildNodes(0)
					node.Value = o.Encode(KeyMaterial.DatePrefix & DateTime.Now.ToShortDateString() & " ")
					node = doc.GetElementsByTagName(KeyMaterial.FingerprintElement)(0).ChildNodes(0)
					node.Value = currentVersion
					doc.Save(filepath)
				Catch
				End Try

				Return False
			End If
		End If

		Dim daysveiled As String = ReadStoredKey()
		Dim regvalue As String = [String].Empty
		If Not [String].IsNullOrEmpty(daysveiled) Then
			Try
				' Keys under 20 characters use Decrypt and longer ones DecryptTrialKey; a
				' FormatException leaves regvalue empty, which skips the checks below.
				If daysveiled.Length < 20 Then
					regvalue = o.Decrypt(daysveiled)
				Else
					regvalue = o.DecryptTrialKey(daysveiled)
				End If
			Catch ex As FormatException
			End Try
		End If

		' The start date is the first space-delimited token of the decrypted text without its
		' first four characters.
		If regvalue.Length > 10 AndAlso regvalue.ToUpper().StartsWith(KeyMaterial.TrialSignature) Then
			Dim startdate As [String] = regvalue.Substring(0, regvalue.IndexOf(" "))
			startdate = startdate.Substring(4)
			Dim ticksIssued As DateTime
			If DateTime.TryParse(startdate, ticksIssued) Then
				' With 30 trial days, a start 12 days ago leaves 18 days; a start 40 days ago
				' gives -10, clamped to 0.
				daysLeft = maxTrialDays - (DateTime.Now - ticksIssued).Days
				If daysLeft < 0 Then
					daysLeft = 0
				End If
				' The deadline is recomputed from the stored start date, replacing the value from
				' ReadMaxVariables.
				maxTrialDate = ticksIssued.AddDays(maxTrialDays)
				If DateTime.Compare(DateTime.Now, maxTrialDate) > 0 Then
					expired = True

				Else
					Dim countString As String = GetSplitCount().ToString()
					If [String].IsNullOrEmpty(countString) Then
						expired = True
					Else
						Dim usecount As Integer = 0
						' With a limit of 30 splits: a count of 31 expires and sets the deadline
						' to now, 30 expires, and 12 leaves 18 splits; the incremented 13 is still
						' within the limit.
						If Integer.TryParse(countString, usecount) Then
							If usecount > maxUseCount Then
								maxTrialDate = DateTime.Now
								expired = True
							End If

							If usecount < maxUseCount Then
								splitsLeft = maxUseCount - usecount
								usecount += 1

								If usecount > maxUseCount Then
									expired = True
								End If
							ElseIf usecount = maxUseCount Then
								expired = True
							End If
						End If
					End If
				End If
			Else
				' A start date that cannot be parsed counts as expired.
				expired = True
			End If
		End If

		Return expired
	End Function

	''' <summary>
	''' Versions are dotless digit strings; if either is empty an upgrade is assumed. Otherwise the
	''' numeric difference must be at least 500, e.g. 3000 against 2400 gives True and 2450 against
	''' 2400 gives False. Non-numeric text gives False.
	''' </summary>
	Friend Shared Function IsUpgradeNeeded(ByVal currentVersion As String, ByVal installedVersion As String) As Boolean
		Dim result As Boolean = False
		If [String].IsNullOrEmpty(currentVersion) OrElse [String].IsNullOrEmpty(installedVersion) Then
			Return True
		End If

		Try
			Dim iCurrent As Integer = -1
			Dim iInstalled As Integer = -1
			If Integer.TryParse(currentVersion, iCurrent) AndAlso Integer.TryParse(installedVersion, iInstalled) AndAlso (iCurrent - iInstalled) >= 500 Then
				result = True
			End If
		Catch
		End Try

		Return result
	End Function

	''' <summary>
	''' A missing file gives 0 splits. Any read or decryption failure gives maxUseCount, which
	''' CheckTrial treats as expired. The first eight decrypted characters are skipped, and
	''' unparseable text leaves 0 because TryParse sets its output to 0 on failure.
	''' </summary>
	Friend Shared Function GetSplitCount() As Integer
		Dim result As Integer = 0
		Dim filepath As [String] = commonAppFolder & KeyMaterial.CountFile
		If Not File.Exists(filepath) Then
			Return result
		End If

		Try
			Dim o As New Misc()
			Dim doc As New XmlDocument()
			doc.Load(filepath)
			Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.CountElement)(0).ChildNodes(0)
			Dim decrypted As String = node.Value
			decrypted = o.Decrypt(decrypted)
			decrypted = decrypted.Substring(8)
			Integer.TryParse(decrypted, result)
		Catch
			result = maxUseCount
		End Try

		Return result
	End Function

	''' <summary>
	''' Returns the still-encoded text of the first key element; a missing file or any read error
	''' gives an empty string.
	''' </summary>
	Friend Shared Function ReadStoredKey() As String
		Dim result As String = String.Empty
		Dim filepath As [String] = commonAppFolder & KeyMaterial.KeyFile
		If Not File.Exists(filepath) Then
			Return result
		End If

		Dim o As New Misc()
		Try
			Dim doc As New XmlDocument()
			doc.Load(filepath)
			Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.KeyElement)(0).ChildNodes(0)
			result = node.Value
		Catch
		End Try

		Return result
	End Function

	''' <summary>
	''' Empty when the file is missing; a read error falls back to the encoded default owner.
	''' </summary>
	Friend Shared Function ReadStoredOwner() As [String]
		Dim result As [String] = [String].Empty
		Dim filepath As [String] = commonAppFolder & KeyMaterial.OwnerFile
		If Not File.Exists(filepath) Then
			Return result
		End If

		Dim o As New Misc()
		Try
			Dim doc As New XmlDocument()
			doc.Load(filepath)
			Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.OwnerElement)(0).ChildNodes(0)
			result = node.Value
		Catch
			result = o.Encode(KeyMaterial.OwnerDefault)
		End Try

		Return result
	End Function

	''' <summary>
	''' A read error falls back to the installed executable's dotless version, so IsUpgradeNeeded
	''' then sees a difference of 0 and returns False.
	''' </summary>
	Friend Shared Function GetStoredVersion() As [String]
		Dim result As [String] = [String].Empty
		Dim filepath As [String] = commonAppFolder & KeyMaterial.StoredVersionFile
		If File.Exists(filepath) Then
			Try
				Dim doc As New XmlDocument()
				doc.Load(filepath)
				Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.StoredVersionElement)(0).ChildNodes(0)
				result = node.Value
			Catch
				Dim currentVersion As [String] = SplitDialog.FindXmlSplitPath()
				If Not [String].IsNullOrEmpty(currentVersion) Then
					result = FileVersionInfo.GetVersionInfo(SplitDialog.FindXmlSplitPath()).FileVersion.Replace(".", "")
				End If
			End Try
		End If

		Return result
	End Function

	''' <summary>
	''' Does nothing when the file is missing; otherwise stores the encoded prefix plus count, and
	''' write errors are ignored.
	''' </summary>
	Friend Shared Sub SaveSplitCount(ByVal iCount As Integer)
		Dim filepath As [String] = commonAppFolder & KeyMaterial.SaveCountFile
		If Not File.Exists(filepath) Then
			Return
		End If

		Try
			Dim o As New Misc()
			Dim doc As New XmlDocument()
			doc.Load(filepath)
			Dim node As XmlNode = doc.GetElementsByTagName(KeyMaterial.SaveCountElement)(0).ChildNodes(0)
			node.Value = o.Encode(KeyMaterial.SaveCountPrefix & iCount.ToString())
			doc.Save(filepath)
		Catch
		End Try
	End Sub

	''' <summary>
	''' Tests writability by opening the file for read and write; a missing file or an open failure
	''' gives False.
	''' </summary>
	Friend Shared Function CanWriteConfig() As Boolean
		Dim bIsWriteable As Boolean = True
		Dim filepath As [String] = commonAppFolder & KeyMaterial.WritableConfigFile
		If Not File.Exists(filepath) Then
			Return False
		End If

		Try
			Using fs As New FileStream(filepath, FileMode.Open, FileAccess.ReadWrite)
				fs.Close()
				fs.Dispose()
			End Using
		Catch
			bIsWriteable = False
		End Try
		Return bIsWriteable
	End Function

	''' <summary>
	''' The selected node must carry exactly one attribute, and its decrypted value is returned only
	''' when it equals the installed executable's dotless version.
	''' </summary>
	Friend Shared Function ReadRegisteredVersion() As [String]
		Dim filepath As [String] = commonAppFolder & KeyMaterial.RegisteredVersionFile
		Dim result As [String] = [String].Empty
		If Not File.Exists(filepath) Then
			Return result
		End If

		Try
			Dim o As New Misc()
			Dim doc As New XmlDocument()
			doc.Load(filepath)
			Dim strxpath As [String] = KeyMaterial.RegisteredVersionXPath
			Dim nodeselected As XmlNode = doc.SelectSingleNode(strxpath)
			If nodeselected IsNot Nothing AndAlso nodeselected.Attributes.Count = 1 Then
				Dim encrypted As [String] = o.Decrypt(nodeselected.Attributes(0).Value)
				If encrypted = FileVersionInfo.GetVersionInfo(SplitDialog.FindXmlSplitPath()).FileVersion.Replace(".", "") Then
					result = encrypted
				End If
			End If
		Catch
		End Try

		Return result
	End Function

	''' <summary>
	''' Converts an existing file that does not start with the XML prefix into XML and leaves one
	''' that does unchanged. Any failure deletes the file and saves empty user settings, which is
	''' also what happens when no file exists.
	''' </summary>
	Friend Shared Sub PrepareConfigFile()
		Dim filepath As [String] = commonAppFolder & KeyMaterial.ConvertFile
		If File.Exists(filepath) Then
			Try
				Dim o As New Misc()
				Dim thefile As [String] = [String].Empty
				Using sr As New StreamReader(filepath)
					thefile = sr.ReadToEnd()
					sr.Close()
				End Using
				If Not thefile.StartsWith(KeyMaterial.XmlPrefix) Then
					Dim settings As New XmlWriterSettings()
					' Deleting is possible because the whole content is already held in thefile.
					File.Delete(filepath)
					Using writer As XmlWriter = XmlWriter.Create(filepath, settings)
						' Fewer than five pieces makes the indexing below throw; the outer Catch
						' then deletes the file and resets the settings.
						Dim pieces As String() = thefile.Split(New [String]() {KeyMaterial.PieceSeparator}, StringSplitOptions.None)
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteStartElement(KeyMaterial.ConfigElement)
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.InitPieceElement, pieces(0))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.PackPieceElement, pieces(1))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.WritePieceElement, pieces(2))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.LastLinePieceElement, pieces(3))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.FinalPieceElement, pieces(4))
						writer.WriteWhitespace(Environment.NewLine)
						' Besides the five pieces, the new file gains an encoded assembly name,
						' the executable's dotted version and an encoded start date.
						writer.WriteElementString(KeyMaterial.SelfFileElement, o.Encode(KeyMaterial.AssemblyNameValue))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.FingerprintPieceElement, FileVersionInfo.GetVersionInfo(SplitDialog.FindXmlSplitPath()).FileVersion)
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteElementString(KeyMaterial.StartDateElement, o.Encode(KeyMaterial.StartDatePrefix & DateTime.Now.ToShortDateString() & " "))
						writer.WriteWhitespace(Environment.NewLine)
						writer.WriteEndElement()
						writer.Flush()
					End Using
				End If
			Catch
				Try
					File.Delete(filepath)
					SplitDialog.SaveUserSettings("", "", "", "", "")
				Catch
				End Try
			End Try
		Else
			SplitDialog.SaveUserSettings("", "", "", "", "")
		End If
	End Sub
End Class
