''' <summary>
''' The wizard's keys, paths and texts. Those that XmlSplit keeps encoded point at its StringTable
''' entries, member by member as XmlSplitter's twin routines read them; the others are XmlSplit's
''' own plain values, or the wizard's own messages.
''' </summary>
Friend Class KeyMaterial
    ''' <summary>
    ''' Each field up to SaltValue copies a StringTable member when KeyMaterial is first used, so
    ''' its value is whatever that member holds, and a change belongs in StringTable rather than
    ''' here.
    ''' </summary>
    Friend Shared ReadOnly MaxKeyA As String = StringTable.EncodedText002
    Friend Shared ReadOnly MaxKeyB As String = StringTable.EncodedText004
    Friend Shared ReadOnly LicenseMachineRoot As String = StringTable.EncodedText008
    Friend Shared ReadOnly LicenseUserRoot As String = StringTable.EncodedText010
    Friend Shared ReadOnly LicenseTrialSignature As String = StringTable.EncodedText012
    Friend Shared ReadOnly TrialConfigFile As String = StringTable.EncodedText014
    Friend Shared ReadOnly TypesElement As String = StringTable.EncodedText016
    Friend Shared ReadOnly TypesValue As String = StringTable.EncodedText018
    Friend Shared ReadOnly DateElement As String = StringTable.EncodedText020
    Friend Shared ReadOnly DatePrefix As String = StringTable.EncodedText022
    Friend Shared ReadOnly FingerprintElement As String = StringTable.EncodedText024
    Friend Shared ReadOnly TrialSignature As String = StringTable.EncodedText026
    Friend Shared ReadOnly CountFile As String = StringTable.EncodedText028
    Friend Shared ReadOnly CountElement As String = StringTable.EncodedText030
    Friend Shared ReadOnly KeyFile As String = StringTable.EncodedText032
    Friend Shared ReadOnly KeyElement As String = StringTable.EncodedText034
    Friend Shared ReadOnly OwnerFile As String = StringTable.EncodedText038
    Friend Shared ReadOnly OwnerElement As String = StringTable.EncodedText040
    Friend Shared ReadOnly OwnerDefault As String = StringTable.EncodedText042
    Friend Shared ReadOnly StoredVersionFile As String = StringTable.EncodedText044
    Friend Shared ReadOnly StoredVersionElement As String = StringTable.EncodedText046
    Friend Shared ReadOnly SaveCountFile As String = StringTable.EncodedText048
    Friend Shared ReadOnly SaveCountElement As String = StringTable.EncodedText050
    Friend Shared ReadOnly SaveCountPrefix As String = StringTable.EncodedText052
    ''' <summary>
    ''' This is the same entry that the tests' FreshTrial joins to the common application-data
    ''' folder and deletes, to start the trial count over.
    ''' </summary>
    Friend Shared ReadOnly ConvertFile As String = StringTable.EncodedText062
    Friend Shared ReadOnly XmlPrefix As String = StringTable.EncodedText064
    Friend Shared ReadOnly PieceSeparator As String = StringTable.EncodedText066
    Friend Shared ReadOnly ConfigElement As String = StringTable.EncodedText068
    Friend Shared ReadOnly InitPieceElement As String = StringTable.EncodedText070
    Friend Shared ReadOnly PackPieceElement As String = StringTable.EncodedText072
    Friend Shared ReadOnly WritePieceElement As String = StringTable.EncodedText074
    Friend Shared ReadOnly LastLinePieceElement As String = StringTable.EncodedText076
    Friend Shared ReadOnly FinalPieceElement As String = StringTable.EncodedText078
    Friend Shared ReadOnly SelfFileElement As String = StringTable.EncodedText080
    Friend Shared ReadOnly AssemblyNameValue As String = StringTable.EncodedText082
    Friend Shared ReadOnly FingerprintPieceElement As String = StringTable.EncodedText084
    Friend Shared ReadOnly StartDateElement As String = StringTable.EncodedText086
    Friend Shared ReadOnly StartDatePrefix As String = StringTable.EncodedText088
    ''' <summary>
    ''' Start.Main and the tests join this straight onto the common application-data path with
    ''' &amp;, not Path.Combine, so the entry must begin with its own separator for the folder to
    ''' land inside that path.
    ''' </summary>
    Friend Shared ReadOnly DataFolder As String = StringTable.EncodedText090
    ''' <summary>
    ''' SettingsFile, ConfigFile and WritableConfigFile all read entry 092, so the three always hold
    ''' the same name; giving one a different file means pointing it at another entry.
    ''' </summary>
    Friend Shared ReadOnly SettingsFile As String = StringTable.EncodedText092
    Friend Shared ReadOnly ConfigFile As String = StringTable.EncodedText092
    Friend Shared ReadOnly WritableConfigFile As String = StringTable.EncodedText092
    Friend Shared ReadOnly InitialUsage As String = StringTable.EncodedText094
    Friend Shared ReadOnly TrialPrefix As String = StringTable.EncodedText096
    Friend Shared ReadOnly SettingsRoot As String = StringTable.EncodedText098
    ''' <summary>
    ''' Each Tag and Key pair below reads one shared entry, so the two names of a pair can never
    ''' differ.
    ''' </summary>
    Friend Shared ReadOnly IncludeTag As String = StringTable.EncodedText100
    Friend Shared ReadOnly IncludeKey As String = StringTable.EncodedText100
    Friend Shared ReadOnly AppendTag As String = StringTable.EncodedText102
    Friend Shared ReadOnly AppendKey As String = StringTable.EncodedText102
    Friend Shared ReadOnly OutputTag As String = StringTable.EncodedText104
    Friend Shared ReadOnly OutputKey As String = StringTable.EncodedText104
    Friend Shared ReadOnly XmlFileTag As String = StringTable.EncodedText106
    Friend Shared ReadOnly XmlFileKey As String = StringTable.EncodedText106
    Friend Shared ReadOnly XmlSplitTag As String = StringTable.EncodedText108
    Friend Shared ReadOnly XmlSplitKey As String = StringTable.EncodedText108
    Friend Shared ReadOnly UsageTag As String = StringTable.EncodedText110
    Friend Shared ReadOnly VersionTag As String = StringTable.EncodedText112
    Friend Shared ReadOnly KeyTag As String = StringTable.EncodedText114
    Friend Shared ReadOnly RegisteredVersionFile As String = StringTable.EncodedText116
    Friend Shared ReadOnly RegisteredVersionXPath As String = StringTable.EncodedText118
    Friend Shared ReadOnly LicenseTag As String = StringTable.EncodedText124
    Friend Shared ReadOnly LicenseAttribute As String = StringTable.EncodedText126
    ''' <summary>
    ''' These two take StringTable's cipher sources rather than a numbered entry, so anything
    ''' derived from them changes if either source changes.
    ''' </summary>
    Friend Shared ReadOnly InitVector1 As String = StringTable.CipherKeySource
    Friend Shared ReadOnly SaltValue As String = StringTable.CipherSaltSource

    ''' <summary>
    ''' From here on the values are literals. Pairs with equal text, such as the two root paths, the
    ''' vendor and product keys and the value names, are separate fields, so editing one leaves its
    ''' twin unchanged.
    ''' </summary>
    Friend Shared ReadOnly LookupMachineRoot As String = "LM"
    Friend Shared ReadOnly LookupUserRoot As String = "CU"
    Friend Shared ReadOnly MachineRootPath As String = "Software"
    Friend Shared ReadOnly UserRootPath As String = "Software"
    Friend Shared ReadOnly LookupVendorKey As String = "Garnolor"
    Friend Shared ReadOnly LookupProductKey As String = "Xmlsplit"
    Friend Shared ReadOnly LookupValueName As String = "Key"
    ''' <summary>
    ''' This is upper case where MachineRootPath is mixed case; Windows Registry key names ignore
    ''' case, so both name the same key.
    ''' </summary>
    Friend Shared ReadOnly RegisterRootPath As String = "SOFTWARE"
    Friend Shared ReadOnly RegisterVendorKey As String = "Garnolor"
    Friend Shared ReadOnly RegisterProductKey As String = "Xmlsplit"
    Friend Shared ReadOnly RegisterValueName As String = "Key"
    Friend Shared ReadOnly RegisterValueData As String = "licensekey"
    Friend Shared ReadOnly RegisterCheckName As String = "Key"
    Friend Shared ReadOnly RegisterCheckData As String = "licensekey"
    ''' <summary>
    ''' The limits are kept as text, so readers must parse them, and text that is not a number would
    ''' fail there.
    ''' </summary>
    Friend Shared ReadOnly MaxYear As String = "2013"
    Friend Shared ReadOnly MaxDay As String = "30"
    ''' <summary>
    ''' ClosingSavesThePathsAndShowsTheTrialNotice expects "Splits left: 15" on a fresh trial, so
    ''' that test moves with this value.
    ''' </summary>
    Friend Shared ReadOnly MaxUseLimit As String = "15"
    Friend Shared ReadOnly MaxTrialSize As String = "100000000"
    ''' <summary>
    ''' It begins with a backslash and uses backslash separators, so it joins correctly only onto a
    ''' folder path that has no trailing separator.
    ''' </summary>
    Friend Shared ReadOnly XmlSplitRelativePath As String = "\Garnolor\XmlSplit\XmlSplit.exe"
    Friend Shared ReadOnly ProgramFilesCheck As String = "Program Files"
    Friend Shared ReadOnly ProgramFilesName As String = "Program Files"
    Friend Shared ReadOnly ProgramFilesX86Name As String = "Program Files (x86)"
    ''' <summary>
    ''' The tests fetch the trial dialog's label through Controls(name) with this name; renaming the
    ''' label alone makes that lookup return Nothing.
    ''' </summary>
    Friend Shared ReadOnly ExpiredLabelName As String = "lblExpired"
    Friend Shared ReadOnly RegisterArguments As String = "k="
    Friend Shared ReadOnly ExeExtension As String = ".exe"
    ''' <summary>
    ''' This uses FileDialog filter syntax, where description and pattern alternate: two choices,
    ''' with the executables first.
    ''' </summary>
    Friend Shared ReadOnly BrowseFilter As String = "xmlsplit file (*.exe)|*.exe|All files (*.*)|*.*"
    ''' <summary>
    ''' With this method and content type the body must be name=value pairs, URL-encoded;
    ''' errorReportFormData supplies the name and the equals sign.
    ''' </summary>
    Friend Shared ReadOnly webrequestMethod As String = "POST"
    Friend Shared ReadOnly webrequestContentType As String = "application/x-www-form-urlencoded"
    ''' <summary>
    ''' The exit code is appended straight after this text, so for exit code 17 the message starts
    ''' "Registration failed. Exit code = 17". The registration test builds its expected message
    ''' from this field, ErrorCodeText and TryAgain.
    ''' </summary>
    Friend Shared ReadOnly ExitCodeText As String = "Registration failed. Exit code = "
    Friend Shared ReadOnly VersionSaved As String = "Registration was successful."
    ''' <summary>
    ''' The code that reads these picks them, and the user sees the text rather than the field name;
    ''' ReasonCancelled, for one, reports a connection problem.
    ''' </summary>
    Friend Shared ReadOnly ReasonIllegalCharacters As String = "Not a valid license key."
    Friend Shared ReadOnly ReasonNotWellFormed As String = "License key rejected by license server."
    Friend Shared ReadOnly ReasonCancelled As String = "Internet connection problem."
    Friend Shared ReadOnly ReasonNameProcessing As String = "Windows Registry write permission denied."
    Friend Shared ReadOnly VersionNotUpdated As String = "XmlSplit is already registered on this machine."
    Friend Shared ReadOnly ProcessError As String = "Error attempting registration: "

    ''' <summary>
    ''' In the registration test this is followed at once by a line break, so the reason after it
    ''' can be empty.
    ''' </summary>
    Friend Shared ReadOnly ErrorCodeText As String = "Reason: "
    Friend Shared ReadOnly TryAgain As String = "Please check the license key and try again."
    Friend Shared ReadOnly RegisterWriteFailed As String = "The license could not be written to the Windows Registry."
    Friend Shared ReadOnly RegisterAccessDenied As String = "Access to the Windows Registry was denied. Registration requires administrator rights."
    Friend Shared ReadOnly BrowseTitle As String = "Locate XmlSplit.exe"
    Friend Shared ReadOnly ChecksumMismatch As String = "The license stored in the Windows Registry is not valid."
    Friend Shared ReadOnly RegistryNotFound As String = "Windows Registry key not found: "
    Friend Shared ReadOnly RegistryReadDenied As String = "Permission to read the Windows Registry was denied."
    Friend Shared ReadOnly RegistryAccessDenied As String = "Access to the Windows Registry was denied."
    Friend Shared ReadOnly LicenseError As String = "Error reading the license."
    Friend Shared ReadOnly InstallErrorMessage As String = "The program's data folder is missing. Please reinstall the program."
    ''' <summary>
    ''' Each of these three extends the one before by one level. They are literals, so changing the
    ''' root, vendor, product or value name above does not change them.
    ''' </summary>
    Friend Shared ReadOnly VendorPathText As String = "Software\Garnolor"
    Friend Shared ReadOnly ProductPathText As String = "Software\Garnolor\Xmlsplit"
    Friend Shared ReadOnly ProfilePathText As String = "Software\Garnolor\Xmlsplit\Key"
    Friend Shared ReadOnly errorReportFormData As String = "ERRORREPORT="
    Friend Shared ReadOnly SplitErrorReportPostURL As String = "http://www.vendor.example/spliterrorreport.aspx"
End Class
