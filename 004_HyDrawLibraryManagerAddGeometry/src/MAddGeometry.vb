' Shared helpers for the geometry add-in: SQL connection settings cached from the utility class,
' quoting and boolean conversion for query text, process and registry checks, symmetric text
' encryption, and a check that a SQL Server database exists. GetUtility must run before code
' relies on the cached settings. SetEncryptor must run before EncryptText or DecryptText, which
' reuse its shared transforms.
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Module MAddGeometry
    Public outility As HyDrawLibraryManager_Utility.CUtility
    Public UseSQLLibrary As Boolean
    Public SQLServerName As String
    Public SQLUserName As String
    Public SQLPassword As String

#Region "Settings for Quote Character"
    ''' <summary>
    ''' Wraps the text in single quotes for SQL text, so abc becomes 'abc'.
    ''' </summary>
    Public Function AddQuotes(ByVal oStr As String) As String
        Return "'" + oStr + "'"
    End Function
#End Region

#Region "Settings for Checking 32/64bit Operating System"

    ' check the process bit.
    Public ReadOnly Property is64BitProcess() As Boolean
        Get
            ' IntPtr is 8 bytes in a 64-bit process, so 8 * 8 = 64 gives True, while 4 bytes gives
            ' 32 and False.
            If (System.Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8) = 64 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region "Settings for finding data folder path"

    Public ReadOnly Property DataFodlerPath() As String
        Get
            Return (New HyDrawLibraryManager_Utility.CUtility().DataPath.ToString())
        End Get
    End Property

#End Region

#Region "Settings for non-data reader type use"

    ' Get the utility
    Public Sub GetUtility()
        ' The Nothing check keeps the first values read, so later calls change nothing.
        If outility Is Nothing Then
            outility = New HyDrawLibraryManager_Utility.CUtility()
            UseSQLLibrary = outility.UseSQLLibrary
            SQLServerName = outility.SQLServerName
            SQLUserName = outility.SQLUserName
            SQLPassword = outility.SQLPassword
        End If
    End Sub

    ''' <summary>
    ''' False maps to 0 everywhere, and True maps to 1 for the SQL library and -1 otherwise.
    ''' UseSQLLibrary is only set by GetUtility, so call that first.
    ''' </summary>
    Public Function GetBooleanValue(ByVal Value As Boolean) As Integer
        If Not Value Then
            Return 0
        ElseIf UseSQLLibrary Then
            Return 1
        Else
            Return -1
        End If
    End Function

#End Region


#Region "Performance Settings for SQL Connection"

    Public ConnErrorMsgShown As Boolean = False
    Public Function Is32BitAccess() As Boolean
        ' Check Access 32bit or 64bit
        Dim RegKey64Bit As String = "SOFTWARE\WOW6432Node\Microsoft\Office\14.0\Access"

        Dim Is32bit As Boolean = False
        Dim oKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' Only the key's presence is tested. Finally closes any opened key, while an exception
            ' from opening still propagates to the caller.
            oKey = My.Computer.Registry.LocalMachine.OpenSubKey(RegKey64Bit)
            If oKey IsNot Nothing Then
                Is32bit = True 'Location has 64 bit mapping
            End If
        Finally
            If oKey IsNot Nothing Then oKey.Close()
        End Try
        Return Is32bit

    End Function
#End Region

#Region "Encryption & Decryption"
    Dim enc As UTF8Encoding = Nothing
    Dim encryptor As ICryptoTransform
    Dim decryptor As ICryptoTransform

    ' set the enc
    Friend Sub SetEncryptor()
        ' enc doubles as the initialized flag, so the transforms are built once and shared by
        ' later calls.
        If enc Is Nothing Then
            ' placeholder: supply the real 32-byte key and 16-byte IV
            Dim secretKey() As Byte = New Byte(31) {}
            Dim key() As Byte = New Byte(15) {}

            Dim cipher As RijndaelManaged

            cipher = New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            enc = New UTF8Encoding()
            encryptor = cipher.CreateEncryptor(secretKey, key)
            decryptor = cipher.CreateDecryptor(secretKey, key)

        End If
    End Sub


    ' encrypt
    Friend Function EncryptText(ByVal sPlainText As String) As String
        Dim stream As New MemoryStream()
        Dim CryptStream As New CryptoStream(stream, encryptor, CryptoStreamMode.Write)
        Dim plainBytes() As Byte = enc.GetBytes(sPlainText)
        CryptStream.Write(plainBytes, 0, plainBytes.Length)
        ' FlushFinalBlock writes the padded last block, so 5 UTF-8 bytes become one 16-byte block,
        ' which Base64 turns into 24 characters.
        CryptStream.FlushFinalBlock()

        Dim bytes() As Byte = stream.ToArray()
        Dim encryptedpassword As String = Convert.ToBase64String(bytes)
        stream.Close()
        CryptStream.Close()
        Return encryptedpassword
    End Function

    ' decrypt 
    Friend Function DecryptText(ByVal sCipherText As String) As String
        Dim cipher() As Byte = Convert.FromBase64String(sCipherText)
        Dim stream As New MemoryStream(cipher)
        Dim CryptStream As New CryptoStream(stream, decryptor, CryptoStreamMode.Read)
        ' An upper bound of cipher.Length gives cipher.Length + 1 bytes, which is enough because
        ' the unpadded plain text is shorter than the cipher text.
        Dim tmp() As Byte = New Byte(cipher.Length + 0) {}
        Dim len As Integer = CryptStream.Read(tmp, 0, tmp.Length)

        stream.Close()
        CryptStream.Close()
        Return enc.GetString(tmp, 0, len)
    End Function

#End Region

#Region "SQL library"

    ''' <summary>
    ''' Tells whether the database dbName exists on the SQL server SQLServerName, asking the
    ''' server's master database; tells the user when it does not.
    ''' </summary>
    Public Function CheckDBExistence(ByVal dbName As String, ByVal userName As String, ByVal password As String) As Boolean
        Try
            Using oConn As New OleDbConnection("Provider=MSOLEDBSQL;Data Source=" & SQLServerName & ";Initial Catalog=master;User id=" & userName & ";Password=" & password & ";")
                oConn.Open()
                ' OLE DB uses positional ? markers, so the parameter below binds by order, not by
                ' name.
                Dim oCmd As New OleDbCommand("Select Count(*) From sys.databases Where name = ?", oConn)
                oCmd.Parameters.Add(New OleDbParameter("name", dbName))
                If Convert.ToInt32(oCmd.ExecuteScalar()) > 0 Then Return True
            End Using
        Catch ex As Exception
        End Try
        ' Reached when the count is zero or any step above throws, because the empty Catch
        ' swallows errors. The user then sees the message and the function returns False.
        MsgBox(dbName & " " & New VestLocalization.ResManager().GetString("DoesNotExist"), MsgBoxStyle.OkOnly, "HyDraw Data Manager")
        Return False
    End Function

#End Region

End Module
