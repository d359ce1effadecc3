Option Explicit On
Option Strict On

Imports System.Diagnostics
Imports System.Collections.Generic
Imports System.IO

''' <summary>
''' One installed PG5 version found on this PC. Every string property starts as "" and MainVers as 0
''' until AddPG5VersionsFromFolder fills them.
''' </summary>
Public Class ClassPG5Version
    Public Property Name As String
    Public Property Version As String
    Public Property MainVers As Integer
    Public Property InstallDir As String
    Public Property LibDir As String
    Public Property LocalDir As String
    Public Property User As String
    Public Property LicenseText As String

    Public Sub New()
        ' constructor
        Try
            Name = ""
            Version = ""
            MainVers = 0
            InstallDir = ""
            LibDir = ""
            LocalDir = ""
            User = ""
            LicenseText = ""

        Catch ex As Exception
            Name = ""
            Version = ""
            MainVers = 0
            InstallDir = ""
            LibDir = ""
            LocalDir = ""
            User = ""
            LicenseText = ""
        End Try
    End Sub

    ' ----------------------------------------------------------[InitPG5Versions]---
    '
    ' Description
    '   Load list of PG5 Versions installed on pc
    '
    ' Parameters
    '   VersionList as sorted list   : contains list (needs to allocatd before call)
    '
    ' Returns
    '   True if successfull
    '
    ' -------------------------------------------------------------[InitPG5Versions]---
    Public Shared Function InitPG5Versions(ByRef VersionList As SortedList(Of String, ClassPG5Version)) As Boolean
        Dim sFolder As String
        Dim sFolderSbc As String

        ' Roots are scanned in this order: the SBC folder in the user profile, then Saia-Burgess
        ' and SBC beside the public Documents folder. Errors inside one root are reported there,
        ' so this still returns True.
        Try
            ' get folder of pg5 logs in Saia Common Dir
            ' Win 7 64bit and Win 10  = C:\Users\Public\Saia-Burgess\<userprofile>
            ' Win XP = X:\<userprofile>\SBC

            sFolderSbc = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            sFolder = Path.Combine(sFolderSbc, "SBC")
            Call AddPG5VersionsFromFolder(sFolder, VersionList)

            ' Win 7 64bit and Win 10  = C:\Users\Public\Saia-Burgess\<userprofile>

            sFolderSbc = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
            ' Step up from the common Documents folder to its parent, e.g.
            ' C:\Users\Public\Documents becomes C:\Users\Public.
            sFolderSbc = Path.GetDirectoryName(sFolderSbc)

            sFolder = Path.Combine(sFolderSbc, "Saia-Burgess")
            Call AddPG5VersionsFromFolder(sFolder, VersionList)
            sFolder = Path.Combine(sFolderSbc, "SBC")
            Call AddPG5VersionsFromFolder(sFolder, VersionList)

            Return True
        Catch ex As Exception
            MessageBox.Show("Error while looking up installed PG5 Versions: " & ex.Message, "NG-Installer",
             MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ' ----------------------------------------------------[AddPG5VersionsFromFolder]---
    '
    ' Description
    '   Load list of PG5 folders from given folder (e.g. X:\<User>\SBC )
    '
    ' Parameters
    '   sfolder                     : root folder to look in (PG5Local)
    '   VersionList as sorted list  : contains entries (needs to be allocated before call)
    '
    ' Returns
    '   True if successfull
    '
    ' ----[Notes]-----------------------------------------------------------------
    '
    '   C:\Users\Public\SBC\
    '   |---1.0
    '   |---1.1
    '   |---2.0
    ' 
    ' -------------------------------------------------------[AddPG5VersionsFromFolder]---
    Private Shared Function AddPG5VersionsFromFolder(ByVal sFolder As String, ByRef VersionList As SortedList(Of String, ClassPG5Version)) As Boolean
        Dim sIniFile As String
        Dim sInstallDir As String
        Dim sSpm52Exe As String
        Dim sUserKeyfile As String
        Dim Version As ClassPG5Version

        Try

            If Directory.Exists(sFolder) Then
                ' Layout is root\<any folder>\<version folder>\PG5Global.ini. Only this second
                ' folder level is searched for the ini file.
                For Each dir As String In Directory.GetDirectories(sFolder)
                    For Each projdir As String In Directory.GetDirectories(dir)
                        sIniFile = System.IO.Path.Combine(projdir, "PG5Global.ini")
                        If File.Exists(sIniFile) Then

                            sInstallDir = ReadIniFile(sIniFile, "Global", "AppsDir", "")
                            ' An entry is kept only when AppsDir is set and Spm52.exe exists in
                            ' it. Any other folder is skipped without a message.
                            If sInstallDir.Length > 0 Then
                                sSpm52Exe = System.IO.Path.Combine(sInstallDir, "Spm52.exe")
                                If File.Exists(sSpm52Exe) Then
                                    Version = New ClassPG5Version
                                    Version.InstallDir = sInstallDir
                                    Version.LocalDir = projdir
                                    Version.LibDir = ReadIniFile(sIniFile, "Global", "LibsDir", "")
                                    Version.Version = Version.GetFileVersionInfo(sSpm52Exe)
                                    Version.Name = "PG5 " & Version.Version
                                    Version.MainVers = Version.GetMainVersion(Version.Version)
                                    sUserKeyfile = System.IO.Path.Combine(projdir, "User.key")
                                    ' Without User.key the User property stays empty.
                                    If File.Exists(sUserKeyfile) Then
                                        Version.User = ReadIniFile(sUserKeyfile, "User", "UserName", "")
                                    End If
                                    ' The key is the name followed by the folder of PG5Global.ini,
                                    ' so two installs of the same version are both listed.
                                    VersionList.Add(Version.Name & " " & projdir, Version)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Error while adding PG5 2.x Version info: " & ex.Message, "NG-Installer",
             MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ' -----------------------------------------------------------[GetFileVersionInfo]---
    '
    ' Description
    '   Returns version number from filename (PG5)
    '
    ' Parameters
    '   filename
    '
    ' Returns
    '   Version in format x.y.z
    '
    ' -----------------------------------------------------------[GetFileVersionInfo]---
    Private Function GetFileVersionInfo(filename As String) As String
        Dim info As FileVersionInfo
        Dim parts() As String
        Dim x, y, z As String

        Try
            info = FileVersionInfo.GetVersionInfo(filename)
            parts = info.FileVersion.Split(CChar("."))
            If parts.Length < 2 Then Return ""
            If parts(0).Length < 1 Then Return ""
            x = parts(0).Substring(parts(0).Length - 1)
            y = parts(1)
            ' A version of two parts, e.g. "2.1", has no third part.
            If parts.Length > 2 Then z = "." & parts(2) Else z = ""
            Return x & "." & y & z

        Catch ex As Exception
            Return ""
        End Try
    End Function


    ' --------------------------------------------------------------[GetMainVersion]---
    '
    ' Description
    '   Returns main version number from version string
    '   Version format "2.5.1" returns "25"
    '
    ' Parameters
    '   sVersion    : version string
    '
    ' Returns
    '   MajorMinorVersion as integer (xy)
    '
    ' --------------------------------------------------------------[GetMainVersion]---
    Private Function GetMainVersion(sVersion As String) As Integer
        Dim parts() As String
        Dim sx, sy As String

        Try
            ' e.g. 2.5.1 returns 25
            parts = sVersion.Split(CChar("."))
            If parts.Length < 2 Then Return 0
            If parts(0).Length < 1 Then Return 0
            ' Same last-character rule, then the minor part is appended, e.g. 2.10.3 gives 210.
            ' Input with fewer than two parts gives 0.
            sx = parts(0).Substring(parts(0).Length - 1)
            sy = parts(1)
            Return CInt(Val(sx & sy))
        Catch ex As Exception
            Return 0
        End Try

    End Function

End Class
