' Does what the setup's custom action or InstallUtil does: hands Installer1 its Context, then installs and commits.
Imports System.Configuration.Install

Module Program

    Sub Main(ByVal args As String())
        Dim installer As New FolderAccessControl.Installer1()
        installer.Context = New InstallContext()
        installer.Context.Parameters("dir") = args(0)
        Dim savedState As New Hashtable()
        installer.Install(savedState)
        installer.Commit(savedState)
    End Sub

End Module
