Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' RunInstaller(True) lets installer tools discover and run this class.
''' </summary>
<RunInstaller(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Commit(ByVal savedState As IDictionary)

        ' A missing "dir" parameter yields Nothing, and the DirectoryInfo constructor then throws.
        Dim dir As String = Context.Parameters("dir")
        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(dir)
        Dim dirSec As DirectorySecurity = di.GetAccessControl()
        ' Starting from the well-known SID and translating it to an account name lets the rule
        ' follow a localized Users group name.
        Dim usersSid = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        ' ContainerInherit plus ObjectInherit with no propagation flags covers the folder, its
        ' subfolders and its files.
        Dim theFilePolicy As New FileSystemAccessRule(usersSid.Translate(GetType(NTAccount)), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
        dirSec.AddAccessRule(theFilePolicy)
        ' The added rule takes effect only once the modified security is written back here.
        di.SetAccessControl(dirSec)

        MyBase.Commit(savedState)

    End Sub

End Class
