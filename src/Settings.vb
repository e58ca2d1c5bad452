#Region "Namespace Imports"
Imports System.IO
#End Region

Public Class Settings
#Region "Variables"
    Friend Shared SaveLoc As String = ""
    Friend Shared Setup As Boolean = False
    Friend Shared TDES_key() As Byte = System.Text.Encoding.ASCII.GetBytes("TDES_KEY_PLACEHOLDER_24B")
    Friend Shared TDES_iv() As Byte = System.Text.Encoding.ASCII.GetBytes("TDES_IV_")
    Friend Shared DES_key() As Byte = System.Text.Encoding.ASCII.GetBytes("DES_KEY_")
    Friend Shared DES_iv() As Byte = System.Text.Encoding.ASCII.GetBytes("DES_IV__")
    Friend Shared Rijndael_key As String = "RIJNDAEL_KEY_PLACEHOLDER"
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the path to the file that the library was initialized with.
    ''' </summary>
    Public Shared ReadOnly Property FilePath() As String
        Get
            Return SaveLoc
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the file that the library is using (Includes extension).
    ''' </summary>
    Public Shared ReadOnly Property FileName() As String
        Get
            Return System.IO.Path.GetFileName(SaveLoc)
        End Get
    End Property

    Friend Shared Encryption As New cEncryption(TDES_key, TDES_iv, DES_key, DES_iv, Rijndael_key)
#End Region

#Region "Initializers"
    ''' <summary>
    ''' Sets the file which the library uses to store settings, must be executed before any other function.
    ''' </summary>
    ''' <param name="SettingFileLoc">Full path to the file which will be used to store the settings.</param>
    ''' <returns>Boolean</returns>
    Public Shared Function Initialize(ByVal SettingFileLoc As String) As Boolean
        SaveLoc = SettingFileLoc
        If Not File.Exists(SettingFileLoc) Then File.Create(SettingFileLoc).Close()
        Setup = True
        Return True
    End Function
#End Region

#Region "Unencrypted"
    ''' <summary>
    ''' Writes the specified settings to the file in the format Name|Value.
    ''' </summary>
    ''' <param name="SettingName">The name of the setting to be written.</param>
    ''' <param name="SettingValue">The value of the setting to be written.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Write(ByVal SettingName As String, ByVal SettingValue As String) As Boolean
        CheckLibSetup()
        Try
            Using sw As New StreamWriter(SaveLoc, True)
                sw.WriteLine(SettingName & "|" & SettingValue)
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Writes the specified settings to the file in the format Name|Value.
    ''' </summary>
    ''' <param name="SettingList">List of SettingObjects which will be written.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Write(ByVal SettingList As List(Of SettingObject)) As Boolean
        CheckLibSetup()
        Try
            Using sw As New StreamWriter(SaveLoc, True)
                For Each setting As SettingObject In SettingList
                    sw.WriteLine(setting.Name & "|" & setting.Value)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Writes the specified settings to the file in the format Name|Value.
    ''' </summary>
    ''' <param name="Setting">The SettingObject which will be written.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Write(ByVal Setting As SettingObject) As Boolean
        CheckLibSetup()
        Try
            Using sw As New StreamWriter(SaveLoc, True)
                sw.WriteLine(Setting.Name & "|" & Setting.Value)
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Changes the value for an existing setting name.
    ''' </summary>
    ''' <param name="SettingName">The name of the setting to be edited.</param>
    ''' <param name="SettingValue">The value of the setting to be edited.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Edit(ByVal SettingName As String, ByVal SettingValue As String) As Boolean
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = SettingName Then
                    lines.Remove(line)
                    lines.Add(SettingName & "|" & SettingValue)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Changes the value for an existing setting name.
    ''' </summary>
    ''' <param name="Setting">The setting to be edited.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Edit(ByVal Setting As SettingObject) As Boolean
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = Setting.Name Then
                    lines.Remove(line)
                    lines.Add(Setting.Name & "|" & Setting.Value)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Checks if a setting name exists within the settings database.
    ''' </summary>
    ''' <param name="SettingName">The setting name to be checked. If EncryptionType isn't specified, it will check for unencrypted names. If it is, it will check for encrypted names.</param>
    ''' <param name="EncryptionType">(Optional) The type of encryption to check for. Must match the encryption type which was used to write the setting, if it is used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Exists(ByVal SettingName As String, Optional ByVal EncryptionType As cEncryption.Type = Nothing) As Boolean
        CheckLibSetup()
        Dim SearchString As String = Nothing
        Select Case EncryptionType
            Case Nothing
                SearchString = SettingName
            Case cEncryption.Type.DES
                SearchString = Encryption.Encrypt(SettingName, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                SearchString = Encryption.Encrypt(SettingName, cEncryption.Type.Rijndael)
            Case cEncryption.Type.TripleDES
                SearchString = Encryption.Encrypt(SettingName, cEncryption.Type.TripleDES)
        End Select
        Try
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    If sr.ReadLine().Split(Convert.ToChar("|"))(0) = SearchString Then
                        sr.Close()
                        Return True
                    End If
                End While
            End Using
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Checks if a Setting and value pair exists within the settings database.
    ''' </summary>
    ''' <param name="Setting">The setting to be checked. If EncryptionType isn't specified, it will check for unencrypted names. If it is, it will check for encrypted names.</param>
    ''' <param name="EncryptionType">The type of encryption to check for. Must match the encryption type which was used to write the setting, if it is used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Exists(ByVal Setting As SettingObject, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim SearchString As String = Nothing
        Select Case EncryptionType
            Case Nothing
                SearchString = Setting.Name
            Case cEncryption.Type.DES
                SearchString = Encryption.Encrypt(Setting.Name, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                SearchString = Encryption.Encrypt(Setting.Name, cEncryption.Type.Rijndael)
            Case cEncryption.Type.TripleDES
                SearchString = Encryption.Encrypt(Setting.Name, cEncryption.Type.TripleDES)
        End Select
        Try
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    If sr.ReadLine().Split(Convert.ToChar("|"))(0) = SearchString Then
                        sr.Close()
                        Return True
                    End If
                End While
            End Using
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Reads a setting with the matching name from the settings database.
    ''' </summary>
    ''' <param name="SettingName">The setting name to be read.</param>
    ''' <returns>Value of Setting as Object OR Boolean</returns>
    Public Overloads Shared Function Read(ByVal SettingName As String) As Object
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = SettingName Then
                    Return line.Split(Convert.ToChar("|"), 2)(1)
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Reads a setting name in a SettingObject from the database.
    ''' </summary>
    ''' <param name="Setting">The setting name to be read.</param>
    ''' <returns>Value of Setting as Object OR Boolean</returns>
    Public Overloads Shared Function Read(ByVal Setting As SettingObject) As Object
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = Setting.Name Then
                    Return line.Split(Convert.ToChar("|"), 2)(1)
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Reads a setting name in a SettingObject from the database.
    ''' </summary>
    ''' <param name="SettingList">The setting name to be read.</param>
    ''' <returns>False</returns>
    ''' <remarks>Reads every setting name into the corresponding SettingObject value by reference.</remarks>
    Public Overloads Shared Function Read(ByRef SettingList As List(Of SettingObject)) As Object
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each Setting As SettingObject In SettingList
                For Each line As String In lines
                    If line.Split(Convert.ToChar("|"))(0) = Setting.Name Then
                        Setting.Value = line.Split(Convert.ToChar("|"), 2)(1)
                    End If
                Next
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Returns the entire database as a List(Of SettingObject)
    ''' </summary>
    ''' <returns>The entire database as a list in the form of SettingObjects.</returns>
    Public Overloads Shared Function ReadAll() As List(Of SettingObject)
        CheckLibSetup()
        Try
            Dim value As String
            Dim item As SettingObject
            Dim sl As New List(Of SettingObject)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    value = sr.ReadLine()
                    item = New SettingObject(value.Split(Convert.ToChar("|"))(0), value.Split(Convert.ToChar("|"), 2)(1))
                    sl.Add(item)
                End While
                sr.Close()
            End Using
            Return sl
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a setting with a matching name.
    ''' </summary>
    ''' <param name="SettingName">The setting name to be deleted.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Delete(ByVal SettingName As String) As Boolean
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = SettingName Then
                    lines.Remove(line)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a setting name in a SettingObject from the database.
    ''' </summary>
    ''' <param name="Setting">The setting name to be deleted.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Delete(ByVal Setting As SettingObject) As Boolean
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = Setting.Name Then
                    lines.Remove(line)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a setting name in a SettingObject from the database.
    ''' </summary>
    ''' <param name="SettingList">The list of settings to be deleted.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function Delete(ByVal SettingList As List(Of SettingObject)) As Boolean
        CheckLibSetup()
        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each ListItem As SettingObject In SettingList
                For Each line As String In lines
                    If line.Split(Convert.ToChar("|"))(0) = ListItem.Name Then
                        lines.Remove(line)
                        Exit For
                    End If
                Next
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function
#End Region

#Region "Encrypted"
    ''' <summary>
    ''' Writes the setting and value using a specified encryption algorithm.
    ''' </summary>
    ''' <param name="SettingName">The name of the setting to be written.</param>
    ''' <param name="SettingValue">The value of the setting to be written.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function WriteEncrypted(ByVal SettingName As String, ByVal SettingValue As String, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Dim eValue As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.TripleDES)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.DES)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.Rijndael)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Using sw As New StreamWriter(SaveLoc, True)
                sw.WriteLine(eName & "|" & eValue)
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Writes the setting and value using a specified encryption algorithm.
    ''' </summary>
    ''' <param name="Setting">The settingobject which will be written.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function WriteEncrypted(ByVal Setting As SettingObject, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Dim eValue As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.TripleDES)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.DES)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.Rijndael)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Using sw As New StreamWriter(SaveLoc, True)
                sw.WriteLine(eName & "|" & eValue)
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Reads an encrypted value and returns the decrypted name and value.
    ''' </summary>
    ''' <param name="SettingName">The name of the setting to be read.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Value of Setting as Object OR Boolean</returns>
    Public Overloads Shared Function ReadEncrypted(ByVal SettingName As String, ByVal EncryptionType As cEncryption.Type) As Object
        CheckLibSetup()
        Dim eName As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Dim sVal As String
            Dim oVal As String
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    oVal = line.Split(Convert.ToChar("|"))(1)
                    Select Case EncryptionType
                        Case cEncryption.Type.TripleDES
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.TripleDES)
                        Case cEncryption.Type.DES
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.DES)
                        Case cEncryption.Type.Rijndael
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.Rijndael)
                        Case Else
                            Throw New Exception("Invalid encryption mode specified.")
                    End Select
                    Return sVal
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Reads an encrypted value and returns the decrypted name and value.
    ''' </summary>
    ''' <param name="Setting">The name of the setting to be read.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Value of Setting as Object OR Boolean</returns>
    Public Overloads Shared Function ReadEncrypted(ByVal Setting As SettingObject, ByVal EncryptionType As cEncryption.Type) As Object
        CheckLibSetup()
        Dim eName As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Dim sVal As String
            Dim oVal As String
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    oVal = line.Split(Convert.ToChar("|"))(1)
                    Select Case EncryptionType
                        Case cEncryption.Type.TripleDES
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.TripleDES)
                        Case cEncryption.Type.DES
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.DES)
                        Case cEncryption.Type.Rijndael
                            sVal = Encryption.Decrypt(oVal, cEncryption.Type.Rijndael)
                        Case Else
                            Throw New Exception("Invalid encryption mode specified.")
                    End Select
                    Return sVal
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Changes the value for an existing setting name using the specified encryption type.
    ''' </summary>
    ''' <param name="SettingName">The name of the setting to be edited.</param>
    ''' <param name="SettingValue">The value of the setting to be edited.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function EditEncrypted(ByVal SettingName As String, ByVal SettingValue As String, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Dim eValue As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.TripleDES)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.DES)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.Rijndael)
                eValue = Encryption.Encrypt(SettingValue, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    lines.Remove(line)
                    lines.Add(eName & "|" & eValue)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Changes the value for an existing setting name using the specified encryption type.
    ''' </summary>
    ''' <param name="Setting">The setting object to be edited.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function EditEncrypted(ByVal Setting As SettingObject, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Dim eValue As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.TripleDES)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.DES)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.Rijndael)
                eValue = Encryption.Encrypt(Setting.Value, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption mode specified.")
        End Select

        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    lines.Remove(line)
                    lines.Add(eName & "|" & eValue)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a setting based on its encrypted value.
    ''' </summary>
    ''' <param name="SettingName">The name to be deleted.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function DeleteEncrypted(ByVal SettingName As String, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(SettingName, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption type specified.")
        End Select

        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    lines.Remove(line)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a setting based on its encrypted value.
    ''' </summary>
    ''' <param name="Setting">The setting object to be deleted.</param>
    ''' <param name="EncryptionType">The encryption type to be used.</param>
    ''' <returns>Boolean</returns>
    Public Overloads Shared Function DeleteEncrypted(ByVal Setting As SettingObject, ByVal EncryptionType As cEncryption.Type) As Boolean
        CheckLibSetup()
        Dim eName As String
        Select Case EncryptionType
            Case cEncryption.Type.TripleDES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.TripleDES)
            Case cEncryption.Type.DES
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.DES)
            Case cEncryption.Type.Rijndael
                eName = Encryption.Encrypt(Setting.Name, cEncryption.Type.Rijndael)
            Case Else
                Throw New Exception("Invalid encryption type specified.")
        End Select

        Try
            Dim lines As New List(Of String)
            Using sr As New StreamReader(SaveLoc)
                While sr.Peek() <> -1
                    lines.Add(sr.ReadLine())
                End While
                sr.Close()
            End Using
            For Each line As String In lines
                If line.Split(Convert.ToChar("|"))(0) = eName Then
                    lines.Remove(line)
                    Exit For
                End If
            Next

            Using sw As New StreamWriter(SaveLoc, False)
                For Each line As String In lines
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function
#End Region

#Region "Other"
    ''' <summary>
    ''' Deletes all settings in the saveloc file.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Shared Function DeleteAll() As Boolean
        CheckLibSetup()
        Try
            If File.Exists(SaveLoc) Then
                File.Delete(SaveLoc)
                File.Create(SaveLoc).Close()
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Checks to seee whether or not the library has been initialized with the INIT function.
    ''' </summary>
    ''' <returns>Setup Boolean</returns>
    Private Shared Function CheckLibSetup() As Boolean
        If Setup Then
            Return True
        Else
            Throw New Exception("You must call the Initialize function before calling any other functions.")
        End If
    End Function
#End Region

End Class
