' Resolves the files a drawing needs, serves as the host services object for the drawing library,
' and hands out one shared progress meter. FindFile tries a fixed order of places and returns the
' first hit: the name as given, the system Fonts folder for font hints, the current-directory
' path, a recursive search of the configured folders, and finally a fallback font file. The
' registry helpers build key paths under HKEY_CURRENT_USER step by step, and any failed step
' returns an empty string. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Microsoft.Win32

Public Class ExHostApplicationServices
	Inherits HostApplicationServices

	''' <summary>
	''' Base folder searched before the folder list; Nothing or empty skips that step.
	''' </summary>
	Private _fileFindCurrectDirPath As String = Nothing
	''' <summary>
	''' Folders searched recursively, in enumeration order; Nothing skips that step.
	''' </summary>
	Private _fileFindDirPaths As IEnumerable(Of String) = Nothing

	''' <summary>
	''' The single meter that NewProgressMeter returns to every caller, so all operations share its
	''' state.
	''' </summary>
	Private WithEvents _progress As ExProgressMeter = Nothing
	Private _isDisposed As Boolean = False

	Public Sub New(ByVal fileFindDirPaths As IEnumerable(Of String))

		Me._fileFindDirPaths = fileFindDirPaths
		Me._progress = New ExProgressMeter
	End Sub

	''' <summary>
	''' _isDisposed makes repeated calls harmless. The meter is released before the base class is
	''' disposed.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If Me._isDisposed = False Then
			If Me._progress IsNot Nothing Then
				Me._progress.Dispose()
				Me._progress = Nothing
			End If
			MyBase.Dispose(disposing)

			Me._isDisposed = True
		End If
	End Sub

	''' <summary>
	''' Exposes the shared meter so callers can subscribe to its ProgressChanged event.
	''' </summary>
	Friend ReadOnly Property Progress As ExProgressMeter
		Get
			Return Me._progress
		End Get
	End Property

	Public Property FileFindCurrectDirPath As String
		Get
			Return Me._fileFindCurrectDirPath
		End Get
		Set(ByVal value As String)
			Me._fileFindCurrectDirPath = value
		End Set
	End Property

	Public Property FileFindDirPaths As IEnumerable(Of String)
		Get
			Return Me._fileFindDirPaths
		End Get
		Set(ByVal value As IEnumerable(Of String))
			Me._fileFindDirPaths = value
		End Set
	End Property

	''' <summary>
	''' Returns the first existing path, or an empty string when nothing is found; each later step
	''' runs only while ret is still empty. Example: "C:\x\simplex.shx" with a FontFile hint that
	''' doesn't exist is tried as Fonts\simplex.shx, then under the current folder, then in the
	''' search folders, then falls back to the fixed font file.
	''' </summary>
	Public Overrides Function FindFile(ByVal fileName As String, ByVal db As Database, ByVal hint As FindFileHint) As String
		Dim ret As String = ""
		If File.Exists(fileName) Then
			ret = fileName
		Else
			' Later steps search by file name only, so a directory part stored in the drawing only
			' helps in the current-folder step.
			Dim baseFileName As String = Path.GetFileName(fileName)
			Select Case hint
				Case FindFileHint.FontFile, FindFileHint.CompiledShapeFile
					Dim check As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), baseFileName)
					If File.Exists(check) Then
						ret = check
					End If
			End Select
			If ret.Length = 0 Then
				If Me._fileFindCurrectDirPath IsNot Nothing AndAlso Me._fileFindCurrectDirPath.Length <> 0 Then
					' Tries the full name first, which keeps relative subfolders. A rooted
					' fileName makes Path.Combine return it unchanged.
					Dim check As String = Path.Combine(Me._fileFindCurrectDirPath, fileName)
					If File.Exists(check) Then
						ret = check
					Else
						check = Path.Combine(Me._fileFindCurrectDirPath, baseFileName)
						If File.Exists(check) Then
							ret = check
						End If
					End If
				End If
			End If
			If ret.Length = 0 Then
				If Me._fileFindDirPaths IsNot Nothing Then
					' The first folder with a match wins. Within a folder, the first entry
					' GetFiles returns is used.
					For Each dirPath In Me._fileFindDirPaths
						If Directory.Exists(dirPath) Then
							Dim fileNames() As String = Nothing
							Try
								' Any folder whose enumeration throws, for example on access
								' denial, is skipped without stopping the search.
								fileNames = Directory.GetFiles(dirPath, baseFileName, SearchOption.AllDirectories)
							Catch ex As System.Exception
							End Try
							If fileNames IsNot Nothing AndAlso fileNames.Length <> 0 Then
								ret = fileNames(0)
								Exit For
							End If
						End If
					Next
				End If
			End If
			' Font and shape hints still get a fixed fallback font file, so they come back
			' non-empty whenever that file exists.
			Select Case hint
				Case FindFileHint.FontFile, FindFileHint.CompiledShapeFile
					If ret.Length = 0 Then
						Dim check As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "msgothic.ttc")
						If File.Exists(check) Then
							ret = check
						End If
					End If
			End Select
		End If
		Return ret
	End Function

	''' <summary>
	''' Tries the base class lookup first, then searches by file type in the locations read from the
	''' CAD registry profile.
	''' </summary>
	Private Function FindFileSample(ByVal file As String, ByVal db As Database, ByVal hint As FindFileHint) As String
		Dim pcfgFileName As String = MyBase.FindFileEx(file, db, hint)
		If pcfgFileName.Length > 0 Then
			Return pcfgFileName
		End If

		'No luck with FindFileEx - look for config files in the same places as acad.exe,
		'(The user can't set search paths for these file types).
		' Get the system's printer config path
		'
		Dim sExtension As String
		Dim sLocalFile As String

		sLocalFile = file
		' Takes the last four characters as the extension, e.g. "plot.pc3" gives ".PC3". Names of
		' three characters or fewer are compared whole.
		If sLocalFile.Length > 3 Then
			sExtension = sLocalFile.Substring(sLocalFile.Length - 4, 4).ToUpper() 'Get the filename extension
		Else
			sExtension = file.ToUpper()
		End If

		Select Case sExtension
			Case ".PC3"
				'
				'Look in the PrinterConfigDir folder
				'
				Return FindConfigFile("PrinterConfigDir", file)

			Case ".STB", ".CTB"
				'
				'Look in the PrinterStyleSheetDir
				'This is the exact behavior as AutoCAD (checks the Environment first)
				'
				Dim ddPlotStyleEnv As String
				' The plot-style path comes from the environment and is joined without an
				' existence check; when the variable is unset, the bare file name is returned.
				ddPlotStyleEnv = Environment.GetEnvironmentVariable("DDPLOTSTYLEPATHS")
				If ddPlotStyleEnv Is Nothing Then
					ddPlotStyleEnv = ""
				End If
				Return Path.Combine(ddPlotStyleEnv, file)

			Case ".PMP"
				'
				'Look in the PrinterDescDir folder
				'
				Return FindConfigFile("PrinterDescDir", file)

			Case Else

				'
				'Use the hint to determine if this is a window's font type or a cad type.
				Select Case hint
					' Only these CAD-related hints go on to the registry search. Any other hint
					' returns the base lookup's result.
					Case FindFileHint.FontFile, FindFileHint.CompiledShapeFile, FindFileHint.TrueTypeFontFile,
						FindFileHint.PatternFile, FindFileHint.FontMapFile, FindFileHint.TextureMapFile
						'
						'This is clearly a cad type - if the win32 api found it, then fine,
						'otherwise look in the cad locations to find it

					Case Else
						'It's undefined - see if the win32 api found it
						Return pcfgFileName
				End Select
				' A name that is not a texture and has none of these extensions is treated as a
				' shape font, e.g. "romans" becomes "romans.shx". A texture keeps only its
				' directory part, or an empty string when it has no backslash.
				If Not hint = FindFileHint.TextureMapFile _
				   AndAlso Not sExtension = ".SHX" _
				   AndAlso Not sExtension = ".PAT" _
				   AndAlso Not sExtension = ".TTF" _
				   AndAlso Not sExtension = ".TTC" Then
					sLocalFile = sLocalFile & ".shx"
				ElseIf hint = FindFileHint.TextureMapFile Then
					sLocalFile.Replace("/", "\")
					Dim nSlashPos As Integer = sLocalFile.LastIndexOf("\")
					If nSlashPos = -1 Then
						sLocalFile = ""
					Else
						sLocalFile = sLocalFile.Substring(0, nSlashPos)
					End If
				End If

				'
				'	First look in the ACAD or AVEMAPS paths
				'
				pcfgFileName = If(hint <> FindFileHint.TextureMapFile, GetRegistryACADFromProfile(), GetRegistryAVEMAPSFromProfile())
				' Consumes the semicolon-separated path list from the front, tries each segment
				' joined with sLocalFile, and returns the first path that exists.
				While pcfgFileName.Length > 0
					Dim nSemiPos As Integer
					Dim sLook As String

					nSemiPos = pcfgFileName.IndexOf(";")
					If -1 = nSemiPos Then
						sLook = pcfgFileName
						pcfgFileName = ""
					Else
						sLook = String.Format("{0}\{1}", pcfgFileName.Substring(0, nSemiPos), sLocalFile)
						If IO.File.Exists(sLook) Then
							Return sLook
						Else
							pcfgFileName = pcfgFileName.Substring(nSemiPos + 1, pcfgFileName.Length - nSemiPos - 1)
						End If
					End If
				End While
				If hint = FindFileHint.TextureMapFile Then
					' For texture map files, we did the right thing - return what we got
					Return pcfgFileName
				End If
				'
				'	Second, look in the Support path
				'
				If pcfgFileName.Length <= 0 Then
					Dim sAcadPath As String
					sAcadPath = GetRegistryAcadLocation()
					If sAcadPath.Length > 0 Then
						'Look in the Fonts directory then the Support Directory
						pcfgFileName = [String].Format("{0}\Fonts\{1}", sAcadPath, sLocalFile)
						If IO.File.Exists(pcfgFileName) Then
							pcfgFileName = [String].Format("{0}\Support\{1}", sAcadPath, sLocalFile)
							If IO.File.Exists(pcfgFileName) Then
								pcfgFileName = ""
							End If
						End If
					End If
				End If

				'There was no luck, so just return the empty list
				Return pcfgFileName
		End Select
	End Function

	''' <summary>
	''' Reads the named value under the current profile's General key, or returns an empty string if
	''' the profile key or the value is missing.
	''' </summary>
	Public Function FindConfigPath(ByVal configType As String) As String
		Dim registryKeyPath As String = GetRegistryAcadProfilesKey()
		If registryKeyPath.Length > 0 Then
			registryKeyPath += "\General"
			Dim value As String = ""
			If GetRegistryString(Registry.CurrentUser, registryKeyPath, configType, value) Then
				Return value
			End If
		End If
		Return ""
	End Function

	''' <summary>
	''' Returns the joined path only when the file exists there; otherwise returns an empty string.
	''' </summary>
	Private Function FindConfigFile(ByVal configType As String, ByVal file As String) As String
		Dim filePath As String = FindConfigPath(configType)
		If filePath.Length > 0 Then
			filePath = [String].Format("{0}\{1}", filePath, file)
			If System.IO.File.Exists(filePath) Then
				Return filePath
			End If
		End If
		Return ""
	End Function

	''' <summary>
	''' Always returns False without setting pass, so no password is ever supplied.
	''' </summary>
	Public Overrides Function GetPassword(ByVal fileName As String, ByVal options As PasswordOptions, ByRef pass As String) As Boolean
		Return False
	End Function

	Public Overrides ReadOnly Property FontMapFileName() As String
		Get
			Return "app.fmp"
		End Get
	End Property

	''' <summary>
	''' value is reset first, so it is an empty string whenever the function returns False.
	''' Exceptions are swallowed, and the key is closed after the Try on every path. Non-string
	''' values are converted with ToString.
	''' </summary>
	Private Function GetRegistryString(ByVal rKey As RegistryKey, ByVal subkey As String, ByVal name As String, ByRef value As String) As Boolean
		Dim found As Boolean = False
		value = ""
		Dim regKey As RegistryKey = Nothing
		Try
			regKey = rKey.OpenSubKey(subkey)
			If regKey IsNot Nothing Then
				Dim regValue As Object = regKey.GetValue(name)
				If regValue IsNot Nothing Then
					value = regValue.ToString()
					found = True
				End If
			End If
		Catch ex As Exception
		End Try
		If regKey IsNot Nothing Then
			regKey.Close()
		End If
		Return found
	End Function

	Private Function GetRegistryAVEMAPSFromProfile() As String
		Dim registryKeyPath As String = GetRegistryAcadProfilesKey()
		If registryKeyPath.Length > 0 Then
			registryKeyPath += "\General"
			Dim value As String = ""
			If GetRegistryString(Registry.CurrentUser, registryKeyPath, "AVEMAPS", value) Then
				Return value
			End If
		End If
		Return ""
	End Function

	''' <summary>
	''' Follows CurVer twice, then the Profiles key's default value. Example: base CurVer "A", then
	''' CurVer "B" under it, then Profiles default "P" gives "...\A\B\Profiles\P". A failure at any
	''' step returns an empty string.
	''' </summary>
	Private Function GetRegistryAcadProfilesKey() As String
		Dim registryKeyPath As String = "SOFTWARE\Autodesk\AutoCAD"
		Dim value As String = ""
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "CurVer", value) Then
			Return ""
		End If
		registryKeyPath += [String].Format("\{0}", value)
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "CurVer", value) Then
			Return ""
		End If
		registryKeyPath += [String].Format("\{0}\Profiles", value)
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "", value) Then
			Return ""
		End If
		registryKeyPath += [String].Format("\{0}", value)
		Return registryKeyPath
	End Function

	''' <summary>
	''' Follows the same two CurVer steps, but returns the default value of that key instead of a
	''' key path.
	''' </summary>
	Private Function GetRegistryAcadLocation() As String
		Dim registryKeyPath As String = "SOFTWARE\Autodesk\AutoCAD"
		Dim value As String = ""
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "CurVer", value) Then
			Return ""
		End If
		registryKeyPath += [String].Format("\{0}", value)
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "CurVer", value) Then
			Return ""
		End If
		registryKeyPath += [String].Format("\{0}", value)
		If Not GetRegistryString(Registry.CurrentUser, registryKeyPath, "", value) Then
			Return ""
		End If
		Return value
	End Function

	Private Function GetRegistryACADFromProfile() As String
		Dim registryKeyPath As String = GetRegistryAcadProfilesKey()
		If registryKeyPath.Length > 0 Then
			registryKeyPath += "\General"
			Dim value As String = ""
			If GetRegistryString(Registry.CurrentUser, registryKeyPath, "ACAD", value) Then
				Return value
			End If
		End If
		Return ""
	End Function

	''' <summary>
	''' Returns the same shared instance on every call rather than creating a new meter.
	''' </summary>
	Public Overrides Function NewProgressMeter() As ProgressMeter
		Return Me._progress
	End Function
End Class
