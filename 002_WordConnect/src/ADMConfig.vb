Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Act.Framework.MutableEntities

''' <summary>
''' Typed collection of ActField entries that resolves field values by their real name for contacts,
''' companies, opportunities and opportunity products, using the ActManager passed to the
''' constructor to reach the framework's field descriptors.
''' </summary>
Public Class ActFields
    Inherits System.Collections.CollectionBase

    Private AM As ActManager

    Public Sub New(ByVal ActManager As ActManager)
        AM = ActManager
    End Sub

    Public Function Add(ByVal Value As ActField) As Integer
        Return List.Add(Value)
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As ActField
        Get
            Return CType(List.Item(index), ActField)
        End Get
    End Property

    ''' <summary>
    ''' Removes only the first entry that is the same object as Value (reference comparison, not
    ''' equal contents); if Value is not in the list, nothing happens.
    ''' </summary>
    Public Sub Remove(ByVal Value As ActField)
        Dim i As Integer

        For i = 0 To Count - 1
            If Item(i) Is Value Then
                RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search by RealName that returns the first match; when nothing matches, it returns a
    ''' fresh ActField instead of Nothing, so callers such as GetDisplayName can read its members
    ''' without a null check.
    ''' </summary>
    Public Function GetActField(ByVal RealName As String) As ActField
        For Each Field As ActField In List
            If Field.RealName = RealName Then
                Return Field
            End If
        Next
        Return New ActField
    End Function

    Public Function GetDisplayName(ByVal RealName As String) As String
        Return GetActField(RealName).DisplayName
    End Function

    ''' <summary>
    ''' Each GetValue overload turns any failure, such as an unknown field name or a descriptor
    ''' error, into an empty string, so a bad field name yields "" instead of an exception.
    ''' </summary>
    Public Function GetValue(ByVal Contact As Act.Framework.Contacts.Contact, ByVal RealName As String) As Object
        Try
            Dim propDesc As MutableEntityFieldDescriptor = AM.AppFramework.Contacts.GetContactFieldDescriptor(RealName, True)
            Return propDesc.GetValue(Contact)
        Catch
            Return ""
        End Try
    End Function

    Public Function GetValue(ByVal Company As Act.Framework.Companies.Company, ByVal RealName As String) As Object
        Try
            Dim propDesc As MutableEntityFieldDescriptor = AM.AppFramework.Companies.GetCompanyFieldDescriptor(RealName, True)
            Return propDesc.GetValue(Company)
        Catch
            Return ""
        End Try
    End Function

    Public Function GetValue(ByVal Opportunity As Act.Framework.Opportunities.Opportunity, ByVal RealName As String) As Object
        ' This name has no framework descriptor; it is answered from the quote number held by the
        ' ActManager.
        If RealName = "EXCELCONNECT.QUOTENO" Then
            Return AM.QuoteNo
        Else
            Try
                ' The opportunity descriptor lookup expects the bare field name, so the table
                ' prefix is stripped first; for example "TBL_OPPORTUNITY.NAME" is looked up as
                ' "NAME".
                Dim propDesc As PropertyDescriptor = AM.AppFramework.Opportunities.GetFieldDescriptor(RealName.Replace("TBL_OPPORTUNITY.", ""))
                Return propDesc.GetValue(Opportunity)
            Catch
                Return ""
            End Try
        End If
    End Function

    Public Function GetValue(ByVal Product As Act.Framework.Opportunities.Product, ByVal RealName As String) As Object
        Try
            Dim oppProdFieldDescs() As Act.Framework.ComponentModel.DBFieldDescriptor = AM.AppFramework.Products.GetOpportunityProductFieldDescriptors()
            Dim OPProduct As Act.Framework.ComponentModel.DBFieldDescriptor
            For Each OPProduct In oppProdFieldDescs
                ' The product field is matched by the combined "TABLE.COLUMN" form of each
                ' descriptor; if no descriptor matches, the loop ends and the function returns
                ' Nothing rather than "".
                If OPProduct.TableName & "." & OPProduct.ColumnName = RealName Then
                    If OPProduct.ColumnName = "UNITDISCOUNT" Then
                        ' For UNITDISCOUNT, the raw value is passed through AM.nz with 0 and then
                        ' multiplied by 100, so a stored 0.15 is returned as 15.
                        Return AM.nz((CType(OPProduct, PropertyDescriptor).GetValue(Product)), 0) * 100
                    Else
                        Return CType(OPProduct, PropertyDescriptor).GetValue(Product)
                    End If
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class

''' <summary>
''' Holds the plug-in settings read from an INI file in the application's PlugIns folder, and stores
''' per-user passwords there, keyed by database and user name.
''' </summary>
Public Class Config

    Private AM As ActManager
    Private INIFile As String
    Public ShowTemplateDialog As Boolean
    Public StandardTemplatePath As String
    Public OptContacts As Integer
    Public WithHistory As Boolean
    Public Attached As Boolean
    Public WithInquiry As Boolean
    Public TXTMode As Integer
    Public UseXOR As Boolean
    Public Log As Boolean
    ''' <summary>
    ''' TreeLimit and TakeNormalFramework are not loaded by ReadConfig, so they keep these initial
    ''' values.
    ''' </summary>
    Public TreeLimit As Integer = 100
    Public ReImportVBA As Boolean
    Public RenderHeaderAndFooter As Boolean
    Public WithoutCountryCode As Boolean
    Public TakeNormalFramework As Boolean = True
    Public KeyStart As Boolean = False
    ''' <summary>
    ''' ReadConfig overwrites this initial True: when the SaveAsDocX key is absent, it falls back to
    ''' "0", which gives False.
    ''' </summary>
    Public SaveAsDocX As Boolean = True
    Public PreStartOnStartUp As Boolean = False
    Public PreStartWord As Boolean = False
    Public AlwaysVisible As Boolean = False
    Public PreStartWordPath As String
    Public PreStartWordWait As Integer
    Public TrueLabel As String = ""
    Public FalseLabel As String = ""

    Public Sub New(ByVal ActManager As ActManager)
        AM = ActManager
        INIFile = Application.StartupPath & "\PlugIns\WordConnect.ini"
    End Sub

    ''' <summary>
    ''' Scans the numbered entries Username1, Username2, … until it reaches the first empty one. An
    ''' entry matches when it equals "CurrentDatabase\User", and the Password entry with the same
    ''' index is then decrypted. If no entry matches, the result is "".
    ''' </summary>
    Public Function ReadUserPassword(ByVal User As String) As String
        Dim i As Integer
        Dim C As Encrypter
        Dim Key As String
        ' The key must be built the same way as in WriteUserPassword, and UseXOR must have the
        ' same value as when the password was written. Otherwise the decrypted text will not match
        ' the original.
        If UseXOR Then
            Key = "KEY" & User.ToUpper
            C = New Encrypter(Key)
        Else
            ' In this branch the key is built from the hash code of the upper-cased name, not from
            ' the name itself.
            Key = "KEY" & User.ToUpper.GetHashCode
            C = New Encrypter(Key)
        End If

        i = 1
        While INIRead("Users", "Username" & i, "") <> ""
            If AM.AppFramework.CurrentDatabase & "\" & User = INIRead("Users", "Username" & i, "") Then
                If UseXOR Then
                    Return C.XORDecrypt(INIRead("Users", "Password" & i, ""))
                Else
                    Return C.Decrypt(INIRead("Users", "Password" & i, ""))
                End If

            End If
            i = i + 1
        End While

        Return ""
    End Function

    ''' <summary>
    ''' Encrypts the password first. It then overwrites the Password entry of an existing
    ''' "CurrentDatabase\User" entry, or appends a new pair at the first free index. For example,
    ''' with Username1 and Username2 present and no match, the new entry becomes Username3 and
    ''' Password3.
    ''' </summary>
    Public Sub WriteUserPassword(ByVal User As String, ByVal Password As String)
        Dim i As Integer
        Dim Key As String
        Dim Crypted As String
        If UseXOR Then
            Key = "KEY" & User.ToUpper
            Dim C2 As New Encrypter(Key)
            Crypted = C2.XOREncrypt(Password)
        Else
            Key = "KEY" & User.ToUpper.GetHashCode
            Dim C2 As New Encrypter(Key)
            Crypted = C2.Encrypt(Password)
        End If

        i = 1
        While INIRead("Users", "Username" & i, "") <> ""
            If INIRead("Users", "Username" & i, "") = AM.AppFramework.CurrentDatabase & "\" & User Then
                INIWrite("Users", "Password" & i, Crypted)
                Exit Sub
            End If
            i = i + 1
        End While
        ' At this point i is the first index whose Username entry is empty.
        INIWrite("Users", "Username" & i, AM.AppFramework.CurrentDatabase & "\" & User)
        INIWrite("Users", "Password" & i, Crypted)
    End Sub

    ''' <summary>
    ''' Each flag is true only when its key reads exactly "1". The third argument of INIRead is the
    ''' value used when the key is missing, which sets each setting's default.
    ''' </summary>
    Public Sub ReadConfig()
        AlwaysVisible = IIf(INIRead("Config", "AlwaysVisible", "0") = "1", True, False)
        ShowTemplateDialog = IIf(INIRead("Config", "ShowTemplateDialog", "1") = "1", True, False)
        StandardTemplatePath = INIRead("Config", "StandardTemplatePath", "")
        OptContacts = Val(INIRead("Config", "OptContacts", "0"))
        WithHistory = IIf(INIRead("Config", "WithHistory", "1") = "1", True, False)
        ReImportVBA = IIf(INIRead("Config", "ReImportVBA", "0") = "1", True, False)
        Attached = IIf(INIRead("Config", "Attached", "1") = "1", True, False)
        WithInquiry = IIf(INIRead("Config", "WithInquiry", "1") = "1", True, False)
        TXTMode = Val(INIRead("Config", "TXTMode", "0"))
        ' UseXOR is loaded from the INI key "NewCrypt", so the key name and the field name differ.
        UseXOR = IIf(INIRead("Config", "NewCrypt", "0") = "1", True, False)
        Log = IIf(INIRead("Config", "Log", "0") = "1", True, False)
        RenderHeaderAndFooter = IIf(INIRead("Config", "RenderHeaderAndFooter", "0") = "1", True, False)
        WithoutCountryCode = IIf(INIRead("Config", "WithoutCountryCode", "0") = "1", True, False)
        KeyStart = IIf(INIRead("Config", "KeyStart", "0") = "1", True, False)
        SaveAsDocX = IIf(INIRead("Config", "SaveAsDocX", "0") = "1", True, False)
        PreStartOnStartUp = IIf(INIRead("Config", "PreStartOnStartUp", "0") = "1", True, False)
        PreStartWord = IIf(INIRead("Config", "PreStartWord", "0") = "1", True, False)
        PreStartWordPath = INIRead("Config", "PreStartWordPath", "")
        PreStartWordWait = Val(INIRead("Config", "PreStartWordWait", "5"))
        ' Wraps the path in double quotes unless it already starts and ends with one. Then a
        ' doubled quote caused by a one-sided quote is collapsed. For example, a value that only
        ' starts with a quote first gets two quotes at the front, and the Replace reduces them to
        ' one.
        If PreStartWordPath.Trim <> "" Then
            If Not (PreStartWordPath.StartsWith(Chr(34)) And PreStartWordPath.EndsWith(Chr(34))) Then
                PreStartWordPath = Chr(34) & PreStartWordPath & Chr(34)
                PreStartWordPath = PreStartWordPath.Replace(Chr(34) & Chr(34), Chr(34))
            End If
        End If

        ' The default labels for true and false depend on the language reported by the ActManager.
        ' Values set in the INI file override them in either language.
        If AM.GetLanguage = enumActVersion.German Then
            TrueLabel = INIRead("Config", "True", "Ja")
            FalseLabel = INIRead("Config", "False", "Nein")
        Else
            TrueLabel = INIRead("Config", "True", "Yes")
            FalseLabel = INIRead("Config", "False", "No")
        End If

    End Sub

    ''' <summary>
    ''' Only these four settings are written back; all other settings are read-only from this
    ''' class's point of view.
    ''' </summary>
    Public Sub WriteConfig()
        INIWrite("Config", "OptContacts", OptContacts)
        INIWrite("Config", "WithHistory", IIf(WithHistory, 1, 0))
        INIWrite("Config", "Attached", IIf(Attached, 1, 0))
        INIWrite("Config", "WithInquiry", IIf(WithInquiry, 1, 0))
    End Sub


#Region " ini Funktionen "

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Reads into a 1024-character buffer and keeps only the number of characters the API reports
    ''' as copied. Longer values are therefore cut off at the buffer size.
    ''' </summary>
    Private Function INIRead(ByVal Section As String, ByVal Title As String, ByVal Standard As String) As String
        Dim lLaenge As Integer
        Dim sRet As String = Space(1024)
        lLaenge = GetPrivateProfileString(Section, Title, Standard, sRet, 1024, INIFile)
        Return sRet.Substring(0, lLaenge)
    End Function

    Private Sub INIWrite(ByVal Section As String, ByVal Title As String, ByVal Value As String)
        WritePrivateProfileString(Section, Title, Value, INIFile)
    End Sub

    ''' <summary>
    ''' Like INIRead, but the caller chooses the file and the buffer size. The buffer has Laenge+1
    ''' characters, while only Laenge is passed to the API as the size.
    ''' </summary>
    Public Function IniReadString(ByVal Sektion As String, _
                                ByVal Titel As String, _
                                ByVal Vorgabe As String, _
                                ByVal Laenge As Short, _
                                ByVal Datei As String) As String

        Dim lLaenge As Integer
        Dim sRet As String = Space(Laenge + 1)

        lLaenge = GetPrivateProfileString(Sektion, Titel, Vorgabe, sRet, Laenge, Datei)

        Return sRet.Substring(0, lLaenge)
    End Function
    ''' <summary>
    ''' Returns the API's result directly: nonzero means the write succeeded, zero means it failed.
    ''' </summary>
    Public Function IniWriteString(ByVal Sektion As String, _
                                ByVal Titel As String, _
                                ByVal Inhalt As String, _
                                ByVal Datei As String) As Integer

        Dim lRet As Integer

        lRet = WritePrivateProfileString(Sektion, Titel, Inhalt, Datei)

        Return lRet
    End Function


#End Region


End Class

''' <summary>
''' Turns a text key into two reversible string ciphers: AES with a random IV and Base64 output, and
''' a character-wise XOR with hex output. A decrypt call must use the same key string as the
''' matching encrypt call.
''' </summary>
Public Class Encrypter
    Private CryptKey As String

    Public Sub New(ByVal [Key] As String)
        CryptKey = [Key]
    End Sub
    ''' <summary>
    ''' The MD5 hash of the UTF-8 key gives 16 bytes, which sets a 128-bit AES key. A new random IV
    ''' is written at the start of the stream, in front of the ciphertext, so each call gives
    ''' different output for the same text. For example, a 5-character ASCII password becomes 16 IV
    ''' bytes plus one 16-byte padded block, which Base64-encodes to 44 characters.
    ''' </summary>
    Public Function Encrypt(ByVal Text As String) As String
        Dim RM As New System.Security.Cryptography.RijndaelManaged
        Dim MD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim KBy() As Byte = MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(CryptKey))
        MD5.Clear()
        RM.Key = KBy
        RM.GenerateIV()
        Dim RetVal As String
        Dim FV() As Byte = RM.IV
        Dim MS As New System.IO.MemoryStream
        MS.Write(FV, 0, FV.Length)
        Dim CrS As New System.Security.Cryptography.CryptoStream(MS, RM.CreateEncryptor, System.Security.Cryptography.CryptoStreamMode.Write)
        Dim ByIn() As Byte = System.Text.Encoding.UTF8.GetBytes(Text)
        CrS.Write(ByIn, 0, ByIn.Length)
        CrS.FlushFinalBlock()
        RetVal = Convert.ToBase64String(MS.ToArray)
        CrS.Close()
        RM.Clear()
        Encrypt = RetVal
    End Function

    ''' <summary>
    ''' Reverses Encrypt. It takes the first 16 bytes as the IV, and the CryptoStream decrypts the
    ''' rest. The output buffer is sized from the remaining length; a VB array bound of n gives n+1
    ''' elements. Only the BRd bytes actually read are decoded as UTF-8.
    ''' </summary>
    Public Function Decrypt(ByVal Text As String) As String
        Dim RM As New System.Security.Cryptography.RijndaelManaged
        Dim CIVSize As Integer = 16
        Dim MD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim KBy() As Byte = MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(CryptKey))
        MD5.Clear()
        Dim NText() As Byte = Convert.FromBase64String(Text)
        Dim MS As New System.IO.MemoryStream(NText)
        Dim FV(15) As Byte
        MS.Read(FV, 0, CIVSize)
        RM.IV = FV
        RM.Key = KBy
        Dim CS As New System.Security.Cryptography.CryptoStream(MS, RM.CreateDecryptor, System.Security.Cryptography.CryptoStreamMode.Read)
        Dim ByOut(MS.Length - CIVSize) As Byte
        Dim BRd As Integer = CS.Read(ByOut, 0, ByOut.Length)
        Dim RetVal As String = System.Text.Encoding.UTF8.GetString(ByOut, 0, BRd)
        CS.Close()
        RM.Clear()
        Return RetVal
    End Function
    ''' <summary>
    ''' Combines each character with a key character using XOR. The key index is (I Mod Len(Key))+1,
    ''' so with a 5-character key, characters 1 to 4 use key positions 2 to 5 and character 5 uses
    ''' position 1. Because XOR undoes itself, applying the function twice with the same key returns
    ''' the original text, which XORDecrypt relies on.
    ''' </summary>
    Private Function XOREncryption(ByVal DataIn As String) As String
        Dim I As Long
        Dim DataOut As String
        Dim lCrypt As Integer
        Dim lData As Integer
        Dim Key As String = CryptKey

        For I = 1 To Len(DataIn)
            lData = Asc(Mid$(DataIn, I, 1))
            lCrypt = Asc(Mid$(Key, (I Mod Len(Key)) + 1, 1))
            DataOut = DataOut & Chr(lData Xor lCrypt)
        Next I
        Return DataOut
    End Function

    ''' <summary>
    ''' Writes each XORed character as exactly two hex digits, padding with a zero when needed (code
    ''' 10 becomes "0A"). This lets XORDecrypt split the text into fixed pairs.
    ''' </summary>
    Public Function XOREncrypt(ByVal Data As String) As String
        Dim CryptText As String = ""

        Dim DataOut As String = XOREncryption(Data)
        Dim i As Integer
        Dim c As String
        For i = 1 To Len(DataOut)
            c = Hex(Asc(Mid(DataOut, i, 1)))
            If Len(c) = 1 Then
                c = "0" & c
            End If

            CryptText = CryptText & c
        Next
        Return CryptText
    End Function

    ''' <summary>
    ''' Reads the hex text two digits at a time back into characters. It then runs the same XOR step
    ''' again to recover the original string.
    ''' </summary>
    Public Function XORDecrypt(ByVal Data As String) As String
        Dim DeCrypted As String = ""
        Dim i As Integer
        For i = 1 To Len(Data) Step 2
            DeCrypted = DeCrypted & Chr(CLng("&H" & Mid(Data, i, 2)))
        Next

        Return XOREncryption(DeCrypted)
    End Function
End Class
