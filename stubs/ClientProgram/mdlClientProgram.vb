' Stand-in for the client program xHawkEyeClient.exe, which is not part of this repository. The server's build puts it
' in RequiredFiles\ beside the server, which hands it out to its clients and makes its file version the allowed client
' version (mdlCommon.ReleaseNewVersion). It carries only that version.
<Assembly: System.Reflection.AssemblyFileVersion("1.0.0.1")>

Module mdlClientProgram
    Sub Main()
    End Sub
End Module
