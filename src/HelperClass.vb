' Shared helpers for the per-program installer classes: the Plugin record each of them keeps per
' version, registry read and write wrappers selected by a RegKeys hive value, extraction of an
' embedded resource to a file, an INI writer imported from Kernel32, and a per-user autostart
' entry. ReadRegSetting, SaveRegSetting and ExtractRessources catch their own exceptions. They
' return a default, drop the error or show a message box, so callers carry on after a failure
' without seeing an exception.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection

Public Class HelperClass

    ''' <summary>
    ''' Holds one version entry. RegKey locates the install data, discovery fills Path or leaves it
    ''' empty, and Install lets a caller skip the entry.
    ''' </summary>
    Public Structure Plugin
        Dim VersionName As String
        Dim VersionNr As String
        Dim Path As String
        Dim RegKey As String
        Dim Install As Boolean
    End Structure

    Public Enum RegKeys
        HKEY_CLASSES_ROOT = 0
        HKEY_CURRENT_USER = 1
        HKEY_LOCAL_MACHINE = 2
        HKEY_USERS = 3
        HKEY_CURRENT_CONFIG = 4
    End Enum

    Public Enum AlmebexAppType
        COCUT = 0
        COCUTPRO = 1
        EUROCUT = 2
        EUROCUT_WITHOUT_AC = 3
    End Enum

    ''' <summary>
    ''' This is the Kernel32 INI writer; it returns zero on failure, and no call shown checks the
    ''' result.
    ''' </summary>
    Public Declare Auto Function WritePrivateProfileString Lib "Kernel32" Alias "WritePrivateProfileString" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, _
               <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
               <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, _
               <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer

    Public Shared Function ReadRegSetting(ByVal Type As RegKeys, ByVal KeyName As String, ByVal SubKeyRef As String, ByVal DefaultValue As String) As String
        Dim MyKey As RegistryKey

        Try
            ' A Type outside the five cases leaves MyKey Nothing. As with a missing key, the
            ' GetValue call then throws and the Catch returns DefaultValue.
            Select Case Type
                Case RegKeys.HKEY_CLASSES_ROOT
                    MyKey = Registry.ClassesRoot.OpenSubKey(KeyName)
                Case RegKeys.HKEY_CURRENT_USER
                    MyKey = Registry.CurrentUser.OpenSubKey(KeyName)
                Case RegKeys.HKEY_LOCAL_MACHINE
                    MyKey = Registry.LocalMachine.OpenSubKey(KeyName)
                Case RegKeys.HKEY_USERS
                    MyKey = Registry.Users.OpenSubKey(KeyName)
                Case RegKeys.HKEY_CURRENT_CONFIG
                    MyKey = Registry.CurrentConfig.OpenSubKey(KeyName)
            End Select

            ' GetValue yields DefaultValue when the value name is absent, and an empty SubKeyRef
            ' reads the key's default value. The Object result is converted to String, so a DWORD
            ' comes back as its decimal text.
            Return MyKey.GetValue(SubKeyRef, DefaultValue)

        Catch ex As Exception
            Return DefaultValue

        Finally
            If Not MyKey Is Nothing Then
                MyKey.Close()
            End If

        End Try

    End Function

    Public Shared Sub SaveRegSetting(ByVal Type As RegKeys, ByVal KeyName As String, ByVal SubKeyRef As String, ByVal Value As String)
        Dim MyKey As RegistryKey

        Try
            ' CreateSubKey opens the key, or creates it along with any missing parent keys.
            Select Case Type
                Case RegKeys.HKEY_CLASSES_ROOT
                    MyKey = Registry.ClassesRoot.CreateSubKey(KeyName)
                Case RegKeys.HKEY_CURRENT_USER
                    MyKey = Registry.CurrentUser.CreateSubKey(KeyName)
                Case RegKeys.HKEY_LOCAL_MACHINE
                    MyKey = Registry.LocalMachine.CreateSubKey(KeyName)
                Case RegKeys.HKEY_USERS
                    MyKey = Registry.Users.CreateSubKey(KeyName)
                Case RegKeys.HKEY_CURRENT_CONFIG
                    MyKey = Registry.CurrentConfig.CreateSubKey(KeyName)
            End Select

            ' Whole-number text is stored as a DWORD, so "1" becomes 1 rather than a string; other
            ' text, "1.5" included, stays a string.
            If IsNumeric(Value) AndAlso CDbl(Value) = CInt(Value) Then
                ' Failures here or in the test above, such as a CInt overflow for a very large
                ' whole number, are caught and dropped, so the caller cannot tell whether the
                ' value was stored.
                MyKey.SetValue(SubKeyRef, CInt(Value))
            Else
                MyKey.SetValue(SubKeyRef, Value)
            End If

        Catch ex As Exception


        Finally
            If Not MyKey Is Nothing Then
                MyKey.Close()
            End If

        End Try


    End Sub

    Public Shared Sub ExtractRessources(ByVal ResName As String, ByVal DestPath As String)
        Dim DestFile As System.IO.FileStream = Nothing
        Dim ResReader As System.IO.Stream = Nothing
        Try
            ' FileMode.Create opens the destination before the resource is read, so an existing
            ' file is truncated even if the read then fails.
            DestFile = New System.IO.FileStream(DestPath, System.IO.FileMode.Create)
            Dim ResFiles As Assembly
            Dim BytesOut() As Byte

            ResFiles = Assembly.GetExecutingAssembly()
            ' Manifest names are the project root namespace plus the file name. An unknown name
            ' returns Nothing, and the Length access below then throws into the Catch.
            ResReader = ResFiles.GetManifestResourceStream(ResName)
            ' The buffer is sized from Length, the stream is read in a single Read call, and the
            ' first Length bytes are written out.
            ReDim BytesOut(ResReader.Length)
            ResReader.Read(BytesOut, 0, ResReader.Length)
            DestFile.Write(BytesOut, 0, ResReader.Length)
            DestFile.Flush()
            DestFile.Close()

        Catch ex As Exception
            ' The error is shown but not rethrown, so the calling installer continues with its
            ' next steps.
            MsgBox(ex.Message & vbCrLf & DestPath, MsgBoxStyle.Critical)
        Finally
            If Not DestFile Is Nothing Then DestFile.Close()
            If Not ResReader Is Nothing Then ResReader.Close()
        End Try
    End Sub

    Public Shared Sub SetAutoStart(ByVal AppName As String, ByVal File As String)
        Dim MyKey As RegistryKey

        ' Windows starts the values under this per-user Run key at logon. There is no Try here, so
        ' registry errors reach the caller.
        MyKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        ' The quotes keep a path that contains spaces together as one command.
        MyKey.SetValue(AppName, """" & File & """")
        If Not MyKey Is Nothing Then
            MyKey.Close()
        End If
    End Sub

End Class
