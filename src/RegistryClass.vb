' Stores and reads string settings in a per-application key tree under Software, in either the
' current-user or the local-machine hive, chosen through the shared RootHive property. SetReg
' creates the company, application and section keys as needed and writes a value. GetReg opens the
' section key read-only and falls back to a caller default. DelReg removes a value, a section or a
' whole application. RegisterExtension ties a file extension to the running executable, and
' ReadAnyRegKey reads a string from any hive and path.
Option Strict On

Imports System.Security.AccessControl
Imports Microsoft.Win32

Public Class RegistryClass
    Private Const COMPANY_NAME As String = "Galritra"
    ''' <summary>
    ''' Shared by all callers, so changing it redirects every later SetReg, GetReg and DelReg call;
    ''' those methods open a base key only for CurrentUser or LocalMachine.
    ''' </summary>
    Public Shared Property RootHive As RegistryHive = RegistryHive.CurrentUser

    Public Shared Sub SetReg(ByVal AppName As String, ByVal Section As String, ByVal Key As String, ByVal Setting As String)
        Dim oBaseParentSubKey As RegistryKey = Nothing

        Select Case RootHive
            Case RegistryHive.CurrentUser
                ' Opened writable because the company key may need to be created beneath it.
                oBaseParentSubKey = Registry.CurrentUser.OpenSubKey("Software", True)
            Case RegistryHive.LocalMachine
                oBaseParentSubKey = Registry.LocalMachine.OpenSubKey("Software", True)
        End Select

        ' CreateSubKey opens an existing key or creates it, so repeated saves reuse the same
        ' Software\Galritra\AppName\Section chain.
        Dim oCompanyKey As RegistryKey = oBaseParentSubKey.CreateSubKey(COMPANY_NAME)

        Dim oAppKey As RegistryKey = oCompanyKey.CreateSubKey(AppName)

        Dim oSectionKey As RegistryKey = oAppKey.CreateSubKey(Section)

        ' Stored as a string value; an existing value with the same name is overwritten.
        Call oSectionKey.SetValue(Key, Setting, RegistryValueKind.String)

        ' Keys are closed from innermost to outermost, releasing each handle opened above.
        oSectionKey.Close()

        oAppKey.Close()

        oCompanyKey.Close()

        oBaseParentSubKey.Close()
    End Sub

    Public Shared Function GetReg(ByVal AppName As String, ByVal Section As String, ByVal Key As String, ByVal DefaultSetting As String) As String
        Dim oSectionKey As RegistryKey = Nothing

        Select Case RootHive
            Case RegistryHive.CurrentUser
                ' ReadSubTree with ExecuteKey opens the key for reading only, so GetReg needs no
                ' write access; a missing key yields Nothing.
                oSectionKey = Registry.CurrentUser.OpenSubKey("Software\\Galritra\\" + AppName + "\\" + Section, RegistryKeyPermissionCheck.ReadSubTree, RegistryRights.ExecuteKey)
            Case RegistryHive.LocalMachine
                oSectionKey = Registry.LocalMachine.OpenSubKey("Software\\Galritra\\" + AppName + "\\" + Section, RegistryKeyPermissionCheck.ReadSubTree, RegistryRights.ExecuteKey)
        End Select

        If Not IsNothing(oSectionKey) Then
            ' GetValue returns DefaultSetting when the named value is absent, so a section key
            ' without that value still gives the caller's default.
            Dim sResult As String = CStr(oSectionKey.GetValue(Key, DefaultSetting))
            oSectionKey.Close()
            Return sResult
        Else
            Return DefaultSetting
        End If
    End Function

    Public Shared Sub DelReg(ByVal AppName As String, Optional ByVal Section As String = "", Optional ByVal Key As String = "")
        ' An empty application name ends the call before any key is opened.
        If AppName.Length = 0 Then
            Exit Sub
        End If

        Dim oBaseParentSubKey As RegistryKey = Nothing

        Select Case RootHive
            Case RegistryHive.CurrentUser
                oBaseParentSubKey = Registry.CurrentUser.OpenSubKey("Software", True)
            Case RegistryHive.LocalMachine
                oBaseParentSubKey = Registry.LocalMachine.OpenSubKey("Software", True)
        End Select

        Dim oCompanyKey As RegistryKey = oBaseParentSubKey.OpenSubKey(COMPANY_NAME, True)
        Dim oAppKey As RegistryKey = Nothing
        If oCompanyKey IsNot Nothing Then oAppKey = oCompanyKey.OpenSubKey(AppName, True)
        ' Nothing was ever saved for this application, so there is nothing to delete.
        If oAppKey Is Nothing Then
            oBaseParentSubKey.Close()
            If oCompanyKey IsNot Nothing Then oCompanyKey.Close()
            Exit Sub
        End If

        ' With both Section and Key set, only one value is removed; with only Section set, the
        ' section subtree goes; otherwise, including a Key given without a Section, the whole
        ' application subtree is deleted.
        If Key.Length <> 0 And Section.Length <> 0 Then
            Dim oSectionKey As RegistryKey = oAppKey.OpenSubKey(Section, True)
            If oSectionKey IsNot Nothing Then
                ' Passing False makes a missing value a no-op rather than an error.
                oSectionKey.DeleteValue(Key, False)
                oSectionKey.Close()
            End If
        ElseIf Section.Length <> 0 Then
            oAppKey.DeleteSubKeyTree(Section, False)
        Else
            oCompanyKey.DeleteSubKeyTree(AppName)
        End If

        'Clean up
        oBaseParentSubKey.Close()
        oCompanyKey.Close()
        oAppKey.Close()
    End Sub

    Public Sub RegisterExtension(ByVal sExt As String)
        ' Accepts "txt" or ".txt" alike; both end up as "txt".
        If sExt.StartsWith(".") Then sExt = sExt.Substring(1)

        Dim oExtKey As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("." & sExt)
        ' The extension key's default value names the class key written next, so ".txt" points to
        ' "txt", whose shell\open\command key holds the launch line.
        oExtKey.SetValue("", sExt, RegistryValueKind.String)
        oExtKey.Close()
        ' The quotes around the program and %l keep paths with spaces as one argument each.
        Dim oCommandKey As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(sExt & "\shell\open\command")
        ' The shell substitutes the opened file's path for %l when the file is launched.
        oCommandKey.SetValue("", """" & Application.ExecutablePath & """ ""%l"" ", RegistryValueKind.String)
        oCommandKey.Close()
    End Sub

    ''' <summary>
    ''' Read any registry key from any path from any hive using managed code.
    ''' </summary>
    ''' <param name="RegistryHive">RootHive to access regkey from. (HKCU,HKLM,HKCR,HKCC,HKU,HKPD)</param>
    ''' <param name="RegPath">Path to registry section ex: Software\arcgis.com\arcgispro\APPLICATIONS\ArcGISPro</param>
    ''' <param name="Key">Registry Key ex: UserProductKey</param>
    ''' <param name="DefaultSetting">Default value to return if reg key is not found.</param>
    ''' <returns>(String) Registry key value read.</returns>
    Public Shared Function ReadAnyRegKey(ByVal RegistryHive As Microsoft.Win32.RegistryHive, ByVal RegPath As String, ByVal Key As String, Optional ByVal DefaultSetting As String = "") As String
        ' Normalizes the path: a leading separator is dropped, forward slashes become backslashes,
        ' and single backslashes are doubled unless a double is already present, so "/A/B" becomes
        ' "A\\B".
        If RegPath.StartsWith("\") OrElse RegPath.StartsWith("/") Then RegPath = RegPath.Substring(1)
        If RegPath.Contains("/") Then RegPath = RegPath.Replace("/", "\")
        If RegPath.Contains("\") AndAlso Not RegPath.Contains("\\") Then RegPath = RegPath.Replace("\", "\\")
        Dim oBaseParentSubKey As Microsoft.Win32.RegistryKey = Nothing

        ' A hive without a case here leaves the key Nothing, which makes the method return
        ' DefaultSetting.
        Select Case RegistryHive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                oBaseParentSubKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(RegPath)
            Case Microsoft.Win32.RegistryHive.LocalMachine
                oBaseParentSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath)
            Case Microsoft.Win32.RegistryHive.CurrentUser
                oBaseParentSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegPath)
            Case Microsoft.Win32.RegistryHive.Users
                oBaseParentSubKey = Microsoft.Win32.Registry.Users.OpenSubKey(RegPath)
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                oBaseParentSubKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(RegPath)
            Case Microsoft.Win32.RegistryHive.PerformanceData
                oBaseParentSubKey = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(RegPath)
        End Select

        If Not IsNothing(oBaseParentSubKey) Then
            ' CStr turns a non-string value, such as a DWORD, into text before the key is closed.
            Dim returnValue As String = CStr(oBaseParentSubKey.GetValue(Key, DefaultSetting))
            oBaseParentSubKey.Close()
            Return returnValue
        Else
            Return DefaultSetting
        End If
    End Function
End Class
