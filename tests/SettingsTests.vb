Imports System.IO
Imports System.Reflection
Imports SettingsLib
Imports Xunit

' Settings keeps Shared state, so all of its tests stay in this one class and never run in parallel.
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so each test gets its own empty
    ''' temp file with a random name.
    ''' </summary>
    Private ReadOnly FilePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")

    Public Sub New()
        ' Settings is Shared, so this points it at this test's file before any test body runs.
        Settings.Initialize(FilePath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test, including failing ones, so temp files do not pile up.
        File.Delete(FilePath)
    End Sub

    Private Function Lines() As String()
        Return File.ReadAllLines(FilePath)
    End Function

    <Fact>
    Public Sub Initialize_CreatesMissingFileAndReportsIt()
        ' A separate random path that does not exist yet, so Initialize has to create it.
        Dim other As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".cfg")
        Try
            ' Initialize is expected to return True here, when it creates the missing file.
            Assert.True(Settings.Initialize(other))
            Assert.True(File.Exists(other))
            ' From here Settings points at the other file until the next test's constructor calls
            ' Initialize again.
            Assert.Equal(other, Settings.FilePath)
            Assert.Equal(Path.GetFileName(other), Settings.FileName)
        Finally
            File.Delete(other)
        End Try
    End Sub

    <Fact>
    Public Sub CallBeforeInitialize_Throws()
        ' Reflection sets the private Shared Setup field back to False to simulate a process where
        ' Initialize never ran; the next test's constructor restores it.
        GetType(Settings).GetField("Setup", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        Dim ex = Assert.Throws(Of Exception)(Function() Settings.Write("a", "1"))
        Assert.Equal("You must call the Initialize function before calling any other functions.", ex.Message)
    End Sub

    <Fact>
    Public Sub Write_AppendsNameValueLines()
        Settings.Write("a", "1")
        Settings.Write(New SettingObject("b", "2"))
        Settings.Write(New List(Of SettingObject) From {New SettingObject("c", "3"), New SettingObject("d", "4")})
        ' The file holds one name|value line per setting, in the order written, whether the
        ' setting came from a string pair, an object or a list.
        Assert.Equal({"a|1", "b|2", "c|3", "d|4"}, Lines())
    End Sub

    <Fact>
    Public Sub Read_ByNameObjectAndList()
        File.WriteAllLines(FilePath, {"a|1", "b|2"})
        Assert.Equal("1", CStr(Settings.Read("a")))
        Assert.Equal("2", CStr(Settings.Read(New SettingObject("b"))))
        ' For a missing name, Read returns False instead of a string, so callers must check the
        ' type before using CStr.
        Assert.False(Settings.Read("missing"))
        Dim list As New List(Of SettingObject) From {New SettingObject("b"), New SettingObject("a")}
        ' The list form fills each object's Value in place and keeps the list order, not the file
        ' order.
        Settings.Read(list)
        Assert.Equal("2", list(0).Value)
        Assert.Equal("1", list(1).Value)
    End Sub

    <Fact>
    Public Sub ReadAll_GivesEveryLine()
        File.WriteAllLines(FilePath, {"a|1", "b|2"})
        Dim all = Settings.ReadAll()
        Assert.Equal({"a", "b"}, all.Select(Function(s) s.Name))
        Assert.Equal({"1", "2"}, all.Select(Function(s) s.Value))
    End Sub

    <Fact>
    Public Sub Edit_ByNameAndObject()
        File.WriteAllLines(FilePath, {"a|1", "b|2"})
        Settings.Edit("a", "10")
        Settings.Edit(New SettingObject("b", "20"))
        Assert.Equal("10", CStr(Settings.Read("a")))
        Assert.Equal("20", CStr(Settings.Read("b")))
        ' Edit rewrites the existing line in place, so the count stays at two instead of growing.
        Assert.Equal(2, Lines().Length)
    End Sub

    <Fact>
    Public Sub Exists_PlainAndEncrypted()
        Settings.Write("plain", "1")
        Settings.WriteEncrypted("secret", "2", cEncryption.Type.DES)
        Assert.True(Settings.Exists("plain"))
        Assert.True(Settings.Exists("secret", cEncryption.Type.DES))
        Assert.True(Settings.Exists(New SettingObject("secret"), cEncryption.Type.DES))
        ' Names are stored encrypted, so a plain lookup does not find the encrypted entry, and an
        ' encrypted lookup does not find the plain one.
        Assert.False(Settings.Exists("secret"))
        Assert.False(Settings.Exists("plain", cEncryption.Type.DES))
    End Sub

    <Fact>
    Public Sub Exists_MatchesTheWholeNameOnly()
        File.WriteAllLines(FilePath, {"gamma|three"})
        Assert.True(Settings.Exists("gamma"))
        ' "gam" is a prefix of "gamma" but must not match, so lookups compare the whole name.
        Assert.False(Settings.Exists("gam"))
        ' Passing Nothing as the type is expected to act like a plain lookup.
        Assert.True(Settings.Exists(New SettingObject("gamma"), Nothing))
        Assert.False(Settings.Exists(New SettingObject("gam"), Nothing))
    End Sub

    <Fact>
    Public Sub Delete_ByNameObjectAndList()
        File.WriteAllLines(FilePath, {"a|1", "b|2", "c|3", "d|4", "e|5"})
        Settings.Delete("a")
        Settings.Delete(New SettingObject("b"))
        Settings.Delete(New List(Of SettingObject) From {New SettingObject("c"), New SettingObject("e")})
        Assert.Equal({"d|4"}, Lines())
    End Sub

    <Theory>
    <InlineData(cEncryption.Type.TripleDES)>
    <InlineData(cEncryption.Type.DES)>
    <InlineData(cEncryption.Type.Rijndael)>
    Public Sub Encrypted_WriteReadEditDelete(type As cEncryption.Type)
        Settings.WriteEncrypted("user", "alice", type)
        Settings.WriteEncrypted(New SettingObject("pass", "pw"), type)
        Dim text As String = File.ReadAllText(FilePath)
        ' Neither the name nor the value may appear in the file as plain text.
        Assert.DoesNotContain("user", text)
        Assert.DoesNotContain("alice", text)
        Assert.Equal("alice", CStr(Settings.ReadEncrypted("user", type)))
        Assert.Equal("pw", CStr(Settings.ReadEncrypted(New SettingObject("pass"), type)))
        Assert.False(Settings.ReadEncrypted("missing", type))

        Settings.EditEncrypted("user", "bob", type)
        Settings.EditEncrypted(New SettingObject("pass", "pw2"), type)
        Assert.Equal("bob", CStr(Settings.ReadEncrypted("user", type)))
        Assert.Equal("pw2", CStr(Settings.ReadEncrypted("pass", type)))

        Settings.DeleteEncrypted("user", type)
        Settings.DeleteEncrypted(New SettingObject("pass"), type)
        ' Once both encrypted entries are deleted, the file has no lines left.
        Assert.Empty(Lines())
    End Sub

    <Fact>
    Public Sub Encrypted_UnknownTypeThrows()
        ' 9 is cast into the enum and is assumed to match none of its members.
        Dim unknown As cEncryption.Type = CType(9, cEncryption.Type)
        Assert.Equal("Invalid encryption mode specified.", Assert.Throws(Of Exception)(Function() Settings.WriteEncrypted("a", "1", unknown)).Message)
        Assert.Equal("Invalid encryption mode specified.", Assert.Throws(Of Exception)(Function() Settings.ReadEncrypted("a", unknown)).Message)
        Assert.Equal("Invalid encryption mode specified.", Assert.Throws(Of Exception)(Function() Settings.EditEncrypted("a", "1", unknown)).Message)
        ' DeleteEncrypted is expected to use the word "type" in its message, while the other three
        ' use "mode".
        Assert.Equal("Invalid encryption type specified.", Assert.Throws(Of Exception)(Function() Settings.DeleteEncrypted("a", unknown)).Message)
    End Sub

    <Fact>
    Public Sub Rijndael_ValueOfSeveralBlocksComesBackWhole()
        ' The value is long enough to need more than one cipher block, so the pieces have to be
        ' joined back in order.
        Const value As String = "a value long enough to span two blocks, and then a third"
        Settings.WriteEncrypted("k", value, cEncryption.Type.Rijndael)
        Assert.Equal(value, CStr(Settings.ReadEncrypted("k", cEncryption.Type.Rijndael)))
        Settings.EditEncrypted("k", value & "!", cEncryption.Type.Rijndael)
        Assert.Equal(value & "!", CStr(Settings.ReadEncrypted("k", cEncryption.Type.Rijndael)))
        Dim enc As cEncryption = CallersEncryption()
        Assert.Equal(value, enc.Decrypt(enc.Encrypt(value, cEncryption.Type.Rijndael), cEncryption.Type.Rijndael))
        ' All byte arrays are Nothing and only the string key differs, so decrypting with this
        ' instance must fail.
        Dim otherKey As New cEncryption(Nothing, Nothing, Nothing, Nothing, "another key")
        Assert.Throws(Of Exception)(Function() otherKey.Decrypt(enc.Encrypt(value, cEncryption.Type.Rijndael), cEncryption.Type.Rijndael))
    End Sub

    <Fact>
    Public Sub DeleteAll_EmptiesTheFile()
        Settings.Write("a", "1")
        ' DeleteAll returns True and empties the file but keeps it on disk.
        Assert.True(Settings.DeleteAll())
        Assert.True(File.Exists(FilePath))
        Assert.Empty(Lines())
    End Sub

    Private Shared Function CallersEncryption() As cEncryption
        ' The byte arrays come from ASCII text, so each character gives one byte.
        Return New cEncryption(System.Text.Encoding.ASCII.GetBytes("0123456789abcdefghijklmn"), System.Text.Encoding.ASCII.GetBytes("ivivivi8"),
                               System.Text.Encoding.ASCII.GetBytes("deskey_8"), System.Text.Encoding.ASCII.GetBytes("desiv__8"), "my key")
    End Function

    <Theory>
    <InlineData(cEncryption.Type.TripleDES)>
    <InlineData(cEncryption.Type.DES)>
    <InlineData(cEncryption.Type.Rijndael)>
    Public Sub cEncryption_WithCallersKeys_RoundTrips(type As cEncryption.Type)
        Dim enc As cEncryption = CallersEncryption()
        Dim cipher As String = enc.Encrypt("some text", type)
        ' The cipher text must differ from the input, so the call does more than pass the text
        ' through.
        Assert.NotEqual("some text", cipher)
        Assert.Equal("some text", enc.Decrypt(cipher, type))
        ' A non-ASCII character must survive the round trip, so the text encoding cannot be
        ' limited to ASCII.
        Assert.Equal("café", enc.Decrypt(enc.Encrypt("café", type), type))
    End Sub

    <Fact>
    Public Sub cEncryption_UnknownTypeGivesNothing()
        Dim unknown As cEncryption.Type = CType(9, cEncryption.Type)
        ' At the cEncryption level an unknown type returns Nothing, while Settings throws an
        ' exception for the same input.
        Assert.Null(CallersEncryption().Encrypt("some text", unknown))
        Assert.Null(CallersEncryption().Decrypt("some text", unknown))
    End Sub
End Class
