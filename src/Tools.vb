' Gathers shared settings and helpers for an updater: the two download addresses, the program and
' update folder paths, the order path read from the settings XML, a time-limited folder check and
' proxy credentials. The path functions build on one another. Update and most file paths derive
' from PATH_Program_PeldaVel, so changing it moves them all. PathExistsTimeOut shares two private
' fields with its worker thread, so it expects one call at a time. ProxyUser, ProxyPassword and
' ProxyUseReady must be set before SetProxyServer is called.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Xml.Linq

Public Class Tools
    ''' <summary>
    ''' URL des Update-Info-Servers
    ''' </summary>
    Friend Shared URL_UpdateInf As String = "https://www.vendor.example/downloads/update_program/update.inf"
    Friend Shared URL_UpdateZip As String = "https://www.vendor.example/downloads/update_program/update.zip"
    ''' <summary>
    ''' Pfad der Konfiguration:
    ''' C:\Users\USER\AppData\Local\PeldaVel;C:\Users\USER\AppData\LocalLow\PeldaVel;C:\Users\USER\AppData\Roaming\PeldaVel
    ''' </summary>
    Friend Shared PATH_Roaming_PeldaVel As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "PeldaVel")
    ''' <summary>
    ''' Pfad der Version
    ''' "C:\Program Files\PeldaVel"
    ''' </summary>
    Public Shared Function PATH_Program_PeldaVel() As String
        Dim strPath As String = ""
        ' On a 64-bit system the folder is looked up under Program Files (x86). Otherwise the
        ' plain Program Files folder is used.
        If Environment.Is64BitOperatingSystem = True Then
            strPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
        Else
            strPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If
        Return Path.Combine(strPath, "PeldaVel")
    End Function
    Friend Shared Function PATH_Update() As String
        ' FILE_UpdateZip, FILE_NewUpdateInf and FILE_NewSetupInf all sit in this Update subfolder.
        Return Path.Combine(PATH_Program_PeldaVel, "Update")
    End Function
    Friend Shared Function PATH_Snapshots() As String
        Return Path.Combine(PATH_Program_PeldaVel, "Snapshots")
    End Function
    Friend Shared Function FILE_UpdateZip() As String
        Return Path.Combine(PATH_Update, "Update.zip")
    End Function
    Friend Shared Function FILE_OldUpdateInf() As String
        ' This copy lives in the program folder itself, distinct from FILE_NewUpdateInf in the
        ' Update subfolder.
        Return Path.Combine(PATH_Program_PeldaVel, "Update.inf")
    End Function
    Friend Shared Function FILE_PeldaVelLibrary() As String
        Return Path.Combine(PATH_Program_PeldaVel, "peldavellibrary.dll")
    End Function
    Friend Shared Function FILE_PeldaVelManager() As String
        Return Path.Combine(PATH_Program_PeldaVel, "peldavelmanager.exe")
    End Function
    Friend Shared Function FILE_UpdateError() As String
        Return Path.Combine(PATH_Program_PeldaVel, "UpdateError.rtf")
    End Function
    Friend Shared Function FILE_NewUpdateInf() As String
        Return Path.Combine(PATH_Update, "Update.inf")
    End Function
    Friend Shared Function FILE_NewSetupInf() As String
        Return Path.Combine(PATH_Update, "Setup.inf")
    End Function
    Public Shared Function GetAuftragspfad() As String
        ' Each failure (bad XML, a missing Einstellungen or Pfad_Auftrag element, or a load error)
        ' is caught and yields an empty string, as does a missing file.
        Try
            If System.IO.File.Exists(System.IO.Path.Combine(PATH_Roaming_PeldaVel, "peldavel.xml")) = True Then
                GetAuftragspfad = XDocument.Load(System.IO.Path.Combine(PATH_Roaming_PeldaVel, "peldavel.xml")).Element("Einstellungen").Element("Pfad_Auftrag").Value
                Exit Function
            End If
        Catch ex As Exception
        End Try
        GetAuftragspfad = ""
    End Function
    Public Shared IsLocalInstall As Boolean = False
    Public Shared LocalInstallFile As String = ""
    Friend Shared Function PathExistsTimeOut(ByVal pfad As String) As Boolean
        ' Passed through a shared field because the worker lambda reads it.
        m_Pfad = pfad
        m_Exists = False
        Dim tr As New Thread(New ThreadStart(
            Sub()
                Try
                    ' m_Exists turns True only if this call returns without an exception.
                    Directory.EnumerateDirectories(m_Pfad)
                    m_Exists = True
                Catch ex As Exception
                End Try
            End Sub))
        ' As a background thread, a hung check does not keep the process alive at exit.
        tr.IsBackground = True
        tr.Start()
        ' The wait lasts at most 5000 ms. On timeout the thread is aborted and the result stays
        ' False, so an unreachable network path answers after about five seconds.
        If tr.Join(5000) = False Then
            tr.Abort()
        End If
        PathExistsTimeOut = m_Exists
    End Function
    Private Shared m_Pfad As String = ""
    Private Shared m_Exists As Boolean = False
    Public Shared ProxyUseReady As Boolean = False
    Public Shared ProxyUser As String = ""
    Public Shared ProxyPassword As String = ""
    Public Shared Sub SetProxyServer(ByRef _proxy As System.Net.IWebProxy, ByRef _defaultproxy As Boolean)
        ' Without ProxyUseReady, both by-reference arguments stay untouched. With it, the caller's
        ' default-proxy flag is cleared and the stored credentials are set on the given proxy.
        If ProxyUseReady Then
            _defaultproxy = False
            _proxy.Credentials = New NetworkCredential(ProxyUser, ProxyPassword)
        End If
    End Sub
End Class
