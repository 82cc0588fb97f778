Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text

Module mMain
    Private g_mainForm As MainForm

    Private Declare Function AllocConsole Lib "kernel32" () As Boolean
    Private Declare Function FreeConsole Lib "kernel32" () As Boolean


	Public Structure MSG
		Dim hwnd As IntPtr
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> Public message As Integer
		Dim wParam As IntPtr
		Dim lParam As IntPtr
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> Public time As Integer
		Dim pt As Point
	End Structure
	Declare Function GetMessage Lib "user32.dll" Alias "GetMessageA"(ByRef lpMsg As MSG, ByVal hWnd As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal wMsgFilterMin As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal wMsgFilterMax As Integer) As Integer

	Declare Sub TranslateMessage Lib "user32.dll"(ByRef lpMsg As MSG)

	Declare Sub DispatchMessage Lib "user32.dll" Alias "DispatchMessageA"(ByRef lpMsg As MSG)


    Private Sub DisplayExpirationWarnings(xlic As TalroVel.MiForms.License)
        'Show expiration warnings if license has 60, 30, or 15 or fewer days remaining

        Dim strMsg As String

        If xlic.Demo Then
            'Is it a standard demo or one with a grace period
            If xlic.Expires Then
                If xlic.InGracePeriod Then
                    'Display the time remaining in the grace period
                    If xlic.DaysRemaining > 1 Then
                        ' One day or fewer, including 0 or a negative count, takes the singular
                        ' "day".
                        strMsg = String.Format(rm.GetString("Demo_GPTimeRemaining"), xlic.DaysRemaining, rm.GetString("days"))
                    Else
                        strMsg = String.Format(rm.GetString("Demo_GPTimeRemaining"), xlic.DaysRemaining, rm.GetString("day"))
                    End If

                Else
                    ' Show the regular demo message
                    If xlic.DaysRemaining > 1 Then
                        strMsg = String.Format(rm.GetString("Demo_TimeRemaining"), xlic.DaysRemaining, rm.GetString("days"))
                    Else
                        strMsg = String.Format(rm.GetString("Demo_TimeRemaining"), xlic.DaysRemaining, rm.GetString("day"))
                    End If

                End If
                MFDMsgBox(strMsg, MsgBoxStyle.OkOnly, rm.GetBrandedString("ProductFamily"))
            End If
        Else
            If xlic.Expires Then
                If xlic.InGracePeriod Then
                    'Display Expired license message
                    If xlic.DaysRemaining > 1 Then
                        strMsg = String.Format(rm.GetString("GPTimeRemaining"), xlic.DaysRemaining, rm.GetString("days"), rm.GetBrandedString("Vendor"))
                    Else
                        strMsg = String.Format(rm.GetString("GPTimeRemaining"), xlic.DaysRemaining, rm.GetString("day"), rm.GetBrandedString("Vendor"))
                    End If
                    MFDMsgBox(strMsg, MsgBoxStyle.OkOnly, rm.GetBrandedString("ProductFamily"))
                ElseIf xlic.DaysRemaining = 60 Or xlic.DaysRemaining = 30 Or xlic.DaysRemaining <= 15 Then

                    'Under a period of warning for regular licensed users
                    If xlic.DaysRemaining > 1 Then
                        strMsg = String.Format(rm.GetString("TimeRemaining"), xlic.DaysRemaining, rm.GetString("days"), rm.GetBrandedString("Vendor"))
                    Else
                        strMsg = String.Format(rm.GetString("TimeRemaining"), xlic.DaysRemaining, rm.GetString("day"), rm.GetBrandedString("Vendor"))
                    End If
                    MFDMsgBox(strMsg, MsgBoxStyle.OkOnly, rm.GetBrandedString("ProductFamily"))
                End If
            End If
        End If

    End Sub

	Public Sub AppException(ByVal sender As Object, ByVal t As Threading.ThreadExceptionEventArgs)
		Utils.DumpException(t.Exception)
	End Sub
	Public Sub DoClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
		' Every close request this handler receives is cancelled.
		e.Cancel = True
	End Sub
	Declare Function SetProcessDPIAware Lib "user32.dll"() As Boolean

	<STAThread>
	Function Main(ByVal CmdArgs() As String) As Integer
		' Only the first instance sets up DPI awareness, the licence, logging and the window.
		' Later instances just forward their arguments and return 0.
		If SingleInstance.IsFirstInstance Then
			Try
				Using reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\FontDPI")
					'	Make the application DPI aware when running at 120 dpi or less
					Dim DPI As Integer
					' A missing key or value throws, and the catch below then leaves the process
					' DPI-unaware.
					DPI = CInt(reg.GetValue("LogPixels").ToString)
					' Above 120 dpi the process stays DPI-unaware, so Windows scales the windows
					' as bitmaps.
					If DPI <= 120 Then
						SetProcessDPIAware()
					End If
				End Using
			Catch ex As System.Exception

			End Try

			Dim lic As TalroVel.MiForms.License = New TalroVel.MiForms.License()
			Dim gotlicense As Boolean = False
			' The licence file at the default path is tried first, and the registry only if that
			' fails.
			gotlicense = lic.GetLicenseFromPath(TalroVel.MiForms.License.DefaultLicensePath, "", "")
			If Not gotlicense Then
				gotlicense = lic.GetLicenseFromRegistry("")
			End If

			If Not gotlicense Then
				Dim strMsg As String = rm.GetString("NoValidLicense")
				MFDMsgBox(strMsg, MsgBoxStyle.OkOnly, rm.GetBrandedString("ProductFamily"))
				' Exit code 1 means no usable licence. The main window is never created in that
				' case.
				Return 1
			End If
			_License = lic

			'Display warning if license expires within 60 days
			DisplayExpirationWarnings(lic)

			Dim sPath As String
			sPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
			' Example: %AppData%\<File_Path>\DesignerLog.txt.
			sPath = System.IO.Path.Combine(sPath, rm.GetBrandedString("File_Path"))
			sPath = System.IO.Path.Combine(sPath, "DesignerLog.txt")
			Logger = New TalroVel.MiForms.Storage.Logger(sPath)

			' A missing value reads as Nothing, which VB's string = treats as "", so the console
			' opens only when the value is exactly "1".
			If RegMgr.ReadStrValue("Debug", "") = "1" Then
				AllocConsole()
			End If

			AddHandler Application.ThreadException, AddressOf AppException
			Try
				g_mainForm = New MainForm()
				' Reference to the main application window must be set before this function is called
				SingleInstance.SetMainForm(g_mainForm)

				g_mainForm.Show()
				g_mainForm.HandleCommand(CmdArgs)

				' The loop ends once the main form's handle is destroyed. Exceptions raised while
				' pumping messages are logged and the loop keeps going.
				While g_mainForm.Created
					Try
						' Sleep(1) yields the CPU between DoEvents calls, so an idle loop does not
						' spin one core.
						Application.DoEvents()
						' We need this Grrr!
						System.Threading.Thread.Sleep(1)

					Catch ex As Exception
						Utils.DumpException(ex)
					End Try
				End While
			Catch ex As Exception
				Utils.DumpException(ex)
			End Try
		Else
			' A string array goes to the Object overload, which sends it as Base64 BinaryFormatter
			' text.
			SingleInstance.NotifyPreviousWindow(CmdArgs)
		End If
		Return 0
	End Function

	Public Class SerialHelper
		' 	Serialise Object to Base64 String
		Public Shared Function SerializeToBase64String(ByVal o As Object) As String
			Dim s As String
			Dim bf As New BinaryFormatter()
			Dim ms As New MemoryStream()
			bf.Serialize(ms, o)
			Dim b() As Byte = ms.ToArray()
			s = Convert.ToBase64String(b)
			s = s.Trim()
			Return s
		End Function

		'	Deserialise Object from Base64 String
		Public Shared Function DeserializeFromBase64String(ByVal base64String As String) As Object
			Dim o As Object
			Dim bf As New BinaryFormatter()
			bf.Binder = New SimpleTypesOnlyBinder()
			base64String = base64String.Trim(Chr(0))
			Dim b() As Byte = Convert.FromBase64String(base64String)
			Dim ms As New MemoryStream(b)
			o = bf.Deserialize(ms)
			Return o
		End Function

		'	Only strings, primitives and arrays of them may be read back
		Private Class SimpleTypesOnlyBinder
			Inherits System.Runtime.Serialization.SerializationBinder

			Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
				Throw New System.Runtime.Serialization.SerializationException("Type not allowed: " & typeName)
			End Function
		End Class
	End Class

	Public Class SingleInstance
		'
		'	Processes a Command Line from another instance generally using:-
		'
		'	huh = SingleInstance.NotifyPreviousWindow(FullCommandLine)
		'
		Public Interface ISingleInstanceForm
			Event WndProc As _WndProc
			ReadOnly Property Handle As IntPtr
			Sub HandleCommand(ByVal strCmd As String)
			Delegate Sub _WndProc(ByVal m As Message, ByRef Cancel As Boolean)
		End Interface

		'
		'	WM_COPYDATA message
		'
		Private Const WM_COPYDATA As Integer = &H4A

		Private Structure COPYDATASTRUCT
			Dim dwData As Integer
			Dim cbData As Integer
			Dim lpData As Integer
		End Structure

		'
		'	Check if the Current Application Process is already running.
		'
		Private Declare Auto Function GetProp Lib "user32" (ByVal hWnd As Integer, ByVal lpString As String) As Integer
		Private Declare Auto Function SetProp Lib "user32" (ByVal hWnd As Integer, ByVal lpString As String, ByVal hData As Integer) As Integer
		Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer
		Private Delegate Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
		Private Declare Auto Function SendMessage Lib "user32" Alias "SendMessage" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer

		Private Shared _EWP As EnumWindowsProc = New EnumWindowsProc(AddressOf SingleInstance.EWP)
		Private Shared _hWnd As Integer = -1
		Private Shared _mcThisAppID As String
		Private Shared oMutex As System.Threading.Mutex
		Private Shared _MutexOwned As Boolean = False
		Private Shared WithEvents g_mainForm As ISingleInstanceForm
		Private Shared Function EWP(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
			Try
				If IsThisApp(hWnd) Then
					_hWnd = hWnd
					' Returning 0 stops EnumWindows and 1 continues it. An exception also stops
					' it, leaving _hWnd at -1 unless a match was already stored.
					EWP = 0
				Else
					EWP = 1
				End If
			Catch
				EWP = 0
			End Try
		End Function

		Private Shared Function IsThisApp(ByVal hWnd As Long) As Boolean
			If GetProp(CType(hWnd, Integer), _mcThisAppID & "_APPLICATION") = 1 Then
				IsThisApp = True
			End If
		End Function

		Private Shared Function FindWindow() As Boolean
			' Once a window is found its handle is cached, and later calls do not enumerate again.
			If _hWnd = -1 Then
				EnumWindows(_EWP, 0)
				If _hWnd = -1 Then
					FindWindow = False
				Else
					FindWindow = True
				End If
			Else
				FindWindow = True
			End If
		End Function

		Private Shared Function SendCDSToWindow(ByVal CD As COPYDATASTRUCT) As Boolean
			Try
				Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Len(CD))
				System.Runtime.InteropServices.Marshal.StructureToPtr(CD, ptr, False)
				' SendMessage does not return until the receiver has handled WM_COPYDATA, so both
				' the struct block and the data block can be freed straight afterwards.
				SendMessage(_hWnd, WM_COPYDATA, _hWnd, ptr)
				System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
				SendCDSToWindow = True
			Catch
				SendCDSToWindow = False
			End Try
		End Function

		Private Shared Function SendMessageToWindow(ByVal strCmd As String) As Boolean
			If _hWnd = -1 Then
				SendMessageToWindow = False
			Else
				If Len(strCmd) = 0 Then
					Try
						Dim CD As COPYDATASTRUCT
						CD.dwData = 0
						CD.cbData = 0
						CD.lpData = 0
						SendMessageToWindow = SendCDSToWindow(CD)
					Catch
						SendMessageToWindow = False
					End Try
				Else
					Try
						Dim CD As COPYDATASTRUCT
						' The sender and receiver both use the ANSI code page (Encoding.Default),
						' so text round-trips only for characters that exist in that code page.
						Dim bytStr() As Byte = System.Text.Encoding.Default.GetBytes(strCmd)
						Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bytStr.Length)
						System.Runtime.InteropServices.Marshal.Copy(bytStr, 0, ptr, bytStr.Length)
						CD.dwData = 0
						CD.cbData = bytStr.Length
						CD.lpData = ptr.ToInt32
						bytStr = Nothing
						Try
							If SendCDSToWindow(CD) Then
								SendMessageToWindow = True
							Else
								SendMessageToWindow = False
							End If
						Catch
							SendMessageToWindow = False
						Finally
							System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
						End Try
					Catch
						SendMessageToWindow = False
					End Try
				End If
			End If
		End Function

		Private Shared Function SendMessageToWindow(ByVal oCmd As Object) As Boolean
			Try
				Dim strCmd As String = SerialHelper.SerializeToBase64String(oCmd)
				SendMessageToWindow = SendMessageToWindow(strCmd)
			Catch
				SendMessageToWindow = False
			End Try
		End Function

		Shared Sub New()
			Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
			SingleInstance._mcThisAppID = a.FullName

			' Shared Sub New runs on the first use of SingleInstance, which is the IsFirstInstance
			' check in Main. The third argument receives whether this call created the named
			' mutex, and that becomes the first-instance flag.
			SingleInstance.oMutex = New System.Threading.Mutex(True, (SingleInstance._mcThisAppID & "_APPLICATION_MUTEX"), SingleInstance._MutexOwned)

			' Off Windows there is no user32 to find the other window with, so this instance runs on its own.
			If Environment.OSVersion.Platform <> PlatformID.Win32NT Then SingleInstance._MutexOwned = True
			If SingleInstance._MutexOwned = False Then
				' The problem with this code is that if the Mutex has existed
				' for a period then we want to give it plenty of time so that
				' it doesn't think that the SingleInstance App has gone away
				' when in fact it is just shutting down and removing the Mutex
				' the Wait then Retry Algorithm is the best way to deal
				' the aim being to Get rid of the update message quickley so that
				' the Setup Window can close and then open the SingleInstance App.
				Dim bFound As Boolean = False
				Dim T As Integer = 200
				Dim I As Integer
				' If the mutex already exists, the loop looks for the marked window with growing
				' waits of 200, 400, 800, 1600 and 3200 ms. That is up to 6.2 seconds in all,
				' because the sleep also follows the fifth failed search.
				For I = 1 To 5
					If SingleInstance.FindWindow Then
						bFound = True
						Exit For
					Else
						System.Threading.Thread.Sleep(T)
						T *= 2
					End If
				Next
				If Not bFound Then
					' 
					'	Even we could not find the app by searching
					'	so we'll just have to open it and take our chances
					'	I think if we got to here then the Previous App is
					'	probably doing a shutdown and so we would not have wanted
					'	to give it a message anyway, so now we just start our selves.
					'	
					SingleInstance._MutexOwned = True
				End If
			End If

			' Add a handler for AppDomain.ProcessExit event
			AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf OnExit
		End Sub

		Private Shared Sub OnExit(ByVal sender As Object, ByVal e As EventArgs)
			Try
				'	make the application available again
				If oMutex IsNot Nothing Then
					oMutex.ReleaseMutex()
					oMutex.Dispose()
					oMutex = Nothing
				End If
			Catch
			End Try
		End Sub

		'	Check if this is the First or a Subsequent Application Instance (stored in a Mutex)
		Public Shared ReadOnly Property IsFirstInstance As Boolean
			Get
				Return (SingleInstance._MutexOwned = True)
			End Get
		End Property

		'
		'	Notify an Already Open Copy of the Application to take notice
		'	of any Command in strText
		'
		Public Shared Function NotifyPreviousWindow() As Boolean
			NotifyPreviousWindow = SendMessageToWindow(Nothing)
		End Function

		Public Shared Function NotifyPreviousWindow(ByVal strText As String) As Boolean
			NotifyPreviousWindow = SendMessageToWindow(strText)
		End Function

		Public Shared Function NotifyPreviousWindow(ByVal oCmd As Object) As Boolean
			NotifyPreviousWindow = SendMessageToWindow(oCmd)
		End Function

		'
		'	WARNING: the Form passed to this must expose:-
		'		Event WndProc(ByVal m As Message, ByRef Cancel As Boolean)
		'		Sub HandleCommand(ByVal strCmd As String)
		'
		Public Shared Sub SetMainForm(frm As ISingleInstanceForm)
			g_mainForm = frm
			Try
				' This tags the window with the property AppID & "_APPLICATION" = 1, and IsThisApp
				' in another process looks for exactly that. Reading frm.Handle creates the handle
				' if it does not exist yet.
				SetProp(frm.Handle.ToInt32, _mcThisAppID & "_APPLICATION", 1)
			Catch
				g_mainForm = Nothing
			End Try
		End Sub

		Private Shared Sub MainForm_WndProc(ByVal m As Message, ByRef Cancel As Boolean) Handles g_mainForm.WndProc
			Dim str() As Byte
			Select Case m.Msg
				Case WM_COPYDATA
					Try
						Dim cds As COPYDATASTRUCT = CType(m.GetLParam(GetType(COPYDATASTRUCT)), COPYDATASTRUCT)
						' ReDim str(n) allocates n + 1 bytes. The last byte stays zero, so the
						' decoded string ends with a NUL character, which
						' DeserializeFromBase64String trims off.
						ReDim str(cds.cbData)
						Dim p As System.IntPtr = New IntPtr(cds.lpData)
						System.Runtime.InteropServices.Marshal.Copy(p, str, 0, cds.cbData)
						Dim strCmd As String = System.Text.Encoding.Default.GetString(str)
						g_mainForm.HandleCommand(strCmd)
						' Cancel = True tells the form this message was consumed. Any failure
						' leaves the message to normal processing.
						Cancel = True
					Catch
						Cancel = False
					Finally
						str = Nothing
					End Try
				Case Else
					Cancel = False
			End Select
		End Sub

	End Class

End Module

Public Class RegMgr

    'Root registry key for the application settings

    Public Shared m_strRootKey As String = "Software\TalroVel\Mi-Forms\Designer"


#Region "New Registry Functions"
    ' Registry is now in 
    ' HKEY_CURRENT_USER\Software\TalroVel\Mi-Forms\Designer

    Private Shared m_aryMRUFiles As New ArrayList
    Private Shared m_nMaxMRU As Integer = 0
    Private Shared m_aryMRUMnuItms As New ArrayList

    Public Shared ReadOnly Property MRUFiles() As ArrayList
        Get
            ' An empty list is reloaded from the registry on every access.
            If m_aryMRUFiles.Count = 0 Then
                LoadMRUFiles()
            End If
            Return m_aryMRUFiles
        End Get
    End Property

    Public Shared Function OpenOrCreateMFDSubKey(strSubkey As String) As Microsoft.Win32.RegistryKey
        Dim subkey As Microsoft.Win32.RegistryKey
        Dim fullkey As String  'fully qualified subkey for debugging

        If strSubkey = "" Then
            fullkey = m_strRootKey
            ' The key is opened writable under HKEY_CURRENT_USER and created if absent, so even a
            ' read creates the key.
            subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_strRootKey, True)
        Else
            fullkey = m_strRootKey + "\" + strSubkey
            subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_strRootKey + "\" + strSubkey, True)
        End If

        ' if the applicatin spacific key does not exist
        If subkey Is Nothing Then
            ' Create it 
            subkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(fullkey)
        End If

        Return subkey
    End Function

    '
    ' Set (Write) a string value to the Reqistry
    '
    Public Shared Function WriteStrValue(strName As String, strValue As String, Optional strSubkey As String = "") As Boolean
        Dim objRegKey As Microsoft.Win32.RegistryKey

        objRegKey = OpenOrCreateMFDSubKey(strSubkey)
        objRegKey.SetValue(strName, strValue)
        objRegKey.Close()

        Return True
    End Function
	Public Shared Function WriteDwordValue(strName As String, strValue As Integer, Optional strSubkey As String = "") As Boolean
		Dim objRegKey As Microsoft.Win32.RegistryKey

		objRegKey = OpenOrCreateMFDSubKey(strSubkey)
		objRegKey.SetValue(strName, strValue)
		objRegKey.Close()

		Return True
	End Function

	'
	'	Read from Registry
	'
	Public Shared Function ReadStrValue(strName As String, Optional strSubkey As String = "") As String
		Dim objRegKey As Microsoft.Win32.RegistryKey
		Dim s As String

		objRegKey = OpenOrCreateMFDSubKey(strSubkey)
		' A missing value gives Nothing, which VB compares as equal to "".
		s = CStr(objRegKey.GetValue(strName))
		objRegKey.Close()

		Return s
	End Function
	Public Shared Function ReadDwordValue(strName As String, Optional strSubkey As String = "") As Integer
		Dim objRegKey As Microsoft.Win32.RegistryKey
		Dim s As Integer

		objRegKey = OpenOrCreateMFDSubKey(strSubkey)
		' A missing value converts to 0.
		s = CInt(objRegKey.GetValue(strName))
		objRegKey.Close()

		Return s
	End Function

	Public Shared Sub WriteDir(strName As String, strFilename As String)
		'Take the file name off to get the directory
		Dim strDir As String

		' This drops the last backslash (or slash) and everything after it, so "C:\Forms\a.mfd" becomes
		' "C:\Forms". A name with no backslash is stored unchanged.
		strDir = System.Text.RegularExpressions.Regex.Replace(strFilename, "[\\/][^\\/]+$", "")
		WriteStrValue(strName, strDir, "Dirs")
	End Sub

	Public Shared Function ReadDir(strName As String) As String
		Dim strDir As String
		strDir = ReadStrValue(strName, "Dirs")
		Return strDir
	End Function

	Public Shared Sub AddMRUFilename(strFilename As String)
		Dim strTestname As String
		Dim strItem As String
		Dim i As Integer
		strTestname = strFilename.ToLower
		'See if this is already in the menu
		' ie move it to the top

		If m_aryMRUFiles.Count = 0 Then
			LoadMRUFiles()
		End If

		' Matching ignores case. An existing entry moves to the top, keeping its new spelling, and
		' Exit Sub ends the loop right after the list changes.
		For i = 0 To m_aryMRUFiles.Count - 1
			strItem = CStr(m_aryMRUFiles.Item(i))
			If strItem.ToLower = strTestname Then
				m_aryMRUFiles.Remove(strItem)
				m_aryMRUFiles.Insert(0, strFilename)
				RefreshMRUMenu()
				Exit Sub
			End If
		Next i

		' The capacity equals the number of registered menu items. When the list is full the last,
		' oldest entry is dropped.
		If m_aryMRUFiles.Count = m_nMaxMRU Then
			m_aryMRUFiles.Remove(m_aryMRUFiles.Item(m_nMaxMRU - 1))
		End If

		m_aryMRUFiles.Insert(0, strFilename)
		RefreshMRUMenu()
	End Sub

	Private Shared Sub LoadMRUFiles()
		Dim i As Integer
		Dim strTest As String


		m_aryMRUFiles.Clear()
		' Slots MRU1 to MRU8 are read, and empty or missing slots are skipped, so the list has no
		' gaps.
		For i = 1 To 8	'More than 8 is just too many
			strTest = ReadStrValue("MRU" + i.ToString, "MRU")
			If strTest <> "" Then
				m_aryMRUFiles.Add(strTest)
			End If
		Next i
	End Sub

	Private Shared Sub SaveMRUFiles()
		Dim i As Integer
		'Clear the keys
		For i = 0 To m_aryMRUMnuItms.Count - 1
			WriteStrValue("MRU" + (i + 1).ToString, "", "MRU")
		Next

		For i = 0 To m_aryMRUFiles.Count - 1
			WriteStrValue("MRU" + (i + 1).ToString, CStr((m_aryMRUFiles.Item(i))), "MRU")
		Next

	End Sub

	'Add menu items to auto manage them
	'only add the leaf nodes
	Public Shared Sub AddMRUMenuItem(ByRef xmnu As TD.SandBar.MenuButtonItem)
		Dim nCount As Integer

		m_aryMRUMnuItms.Add(xmnu)
		nCount = m_aryMRUMnuItms.Count
		' The MRU capacity always follows the current number of registered menu items.
		m_nMaxMRU = nCount

	End Sub

	Public Shared Sub DeleteMRUMenuItem(ByRef xmnu As TD.SandBar.MenuButtonItem)
		Dim nCount As Integer

		m_aryMRUMnuItms.Remove(xmnu)
		nCount = m_aryMRUMnuItms.Count
		m_nMaxMRU = nCount

	End Sub

	Public Shared Sub RefreshMRUMenu()
		Dim i As Integer
		Dim xmnu As TD.SandBar.MenuButtonItem

		'save it all
		SaveMRUFiles()

		'Fill up menu with each element in the array
		' Hide all the menus




		For i = 1 To m_aryMRUMnuItms.Count - 1
			xmnu = CType(m_aryMRUMnuItms(i), TD.SandBar.MenuButtonItem)
			xmnu.Visible = False
		Next i


		' With fewer than two items only the root menu exists, and no file entries are shown.
		If m_aryMRUMnuItms.Count < 2 Then 'Root menu item only
			Exit Sub
		End If


		' Set the menu items to match the contents of aryMRUMnuItms

		If m_aryMRUFiles.Count > 0 Then
			xmnu = CType(m_aryMRUMnuItms(0), TD.SandBar.MenuButtonItem)

			'made upper menu item visible so rest of sandbar was visible
			xmnu.Visible = True

			For i = 0 To m_aryMRUFiles.Count - 1
				xmnu = CType(m_aryMRUMnuItms(i), TD.SandBar.MenuButtonItem)
				xmnu.Text = "&" + (i + 1).ToString + " " + AbbreviatePath(CStr((m_aryMRUFiles.Item(i))))
				xmnu.Visible = True
			Next i
		End If

	End Sub

	Public Shared Function AbbreviatePath(strPath As String) As String
		Dim strNewPath As String

		' This keeps the first segment and the file name when at least 13 characters lie between
		' them. For example, "C:\Users\someone\Documents\x.mfd" becomes "C:\...\x.mfd", and
		' shorter paths are returned unchanged.
		strNewPath = System.Text.RegularExpressions.Regex.Replace(strPath, "^(.+?\\).{12,}.+(\\.+)$", "$1...$2")
		Return strNewPath
	End Function


	Public Shared Sub InitMRUMenu()
		LoadMRUFiles()
		RefreshMRUMenu()
	End Sub
#End Region

End Class
