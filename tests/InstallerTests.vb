Imports System.Configuration.Install
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Xunit

Public Class InstallerTests

    <Fact>
    Public Sub CommitGivesUsersFullControlOfDir()
        ' A random name under the temp folder gives each run its own directory, so runs never
        ' share one.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Try
            Dim installer As New FolderAccessControl.Installer1()
            installer.Context = New InstallContext()
            installer.Context.Parameters("dir") = dir
            Dim savedState As New Hashtable()
            ' Install and Commit get the same savedState table, in that order, as the example
            ' program does.
            installer.Install(savedState)
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                ' Mono keeps no Windows access lists; a wrong or missing dir would throw ArgumentNullException instead.
                Assert.Throws(Of PlatformNotSupportedException)(Sub() installer.Commit(savedState))
                Return
            End If
            installer.Commit(savedState)
            Dim users As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
            ' Only explicit rules are read, not inherited ones, and identities come back as SIDs,
            ' so the match against the built-in Users SID does not depend on the language of
            ' account names.
            Dim rules = New DirectoryInfo(dir).GetAccessControl().GetAccessRules(True, False, GetType(SecurityIdentifier))
            ' Masking with FullControl accepts a rule whose rights hold extra bits besides
            ' FullControl.
            Assert.Contains(rules.Cast(Of FileSystemAccessRule)(), Function(r) r.IdentityReference.Equals(users) AndAlso
                r.AccessControlType = AccessControlType.Allow AndAlso (r.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl)
        Finally
            ' A plain Delete removes only an empty directory.
            Directory.Delete(dir)
        End Try
    End Sub

End Class
