Imports SettingsLib

Module Program
    Sub Main(args As String())
        ' The first command-line argument names the settings file; without one, settings.txt is
        ' used.
        Dim path As String = If(args.Length > 0, args(0), "settings.txt")
        ' Initialize must run before any other Settings call.
        Settings.Initialize(path)

        Settings.Write("greeting", "hello")
        Console.WriteLine("greeting = " & CStr(Settings.Read("greeting")))

        ' Reading back must use the same encryption type as the write.
        Settings.WriteEncrypted("password", "s3cret", cEncryption.Type.TripleDES)
        Console.WriteLine("password = " & CStr(Settings.ReadEncrypted("password", cEncryption.Type.TripleDES)))

        Console.WriteLine("Settings are in " & Settings.FilePath)
    End Sub
End Module
