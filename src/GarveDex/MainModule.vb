' Holds shared state and helpers for a desktop program that stores its data in a Firebird
' database. OpenDB reads the documents folder from a per-user XML settings file through getXml,
' decrypts the database password from the local-machine registry with Decrypt, and builds the
' connection string on the shared fbcon. OpenConnection and CloseConnection then open and close
' that one connection, and Max_ID and getMax query it for the next free key. OpenDB must run
' first, since fbcon stays Nothing until it does. Most helpers swallow exceptions and return
' defaults, but Max_ID, getMax and OpenConnection rethrow.
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.io
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Imports Microsoft.Win32

Module MainModule
    ''' <summary>
    ''' The one connection used by every query here; OpenDB creates it but does not open it.
    ''' </summary>
    Public fbcon As FbConnection
    Public intProfileId As Integer
    
    Public arrProperty As ArrayList
    Public arrPro As ArrayList
    Public intProId As Integer
    Public strDesc As String
    Public strVerNote As String
    Public blnCancel As Boolean
    Public blnRefresh As Boolean = False
    Public strFileName As String = Nothing
    Public strDPETitle As String = "Melranex Professional"
    Public blnFlnComp As Boolean = False
    Public strMsg As String = String.Empty
    Public strVN As String = String.Empty
    Public FileId As String = Nothing
    Public myMailSafe As Redemption.SafeMailItem

    Public msgForm As XtraMessageBox
    #Region "Function"
    Public Function OpenDB()

        Try

            ' Set before the connection string is built because the database file lives under this
            ' folder; a missing tag leaves it Nothing, and the path then begins at "\Tab".
            strDestPath = getXml("docslocation")
            fbcon = New FbConnection()
            ' If the registry key is absent, OpenSubKey returns Nothing and this line throws, so
            ' the catch leaves fbcon created but with no connection string.
            dbPwd = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DBpwd"), String)
            dbPwd = Decrypt(dbPwd, "<PASS_PHRASE>", "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192)
            fbcon.ConnectionString = "Local Server='" & System.Environment.MachineName & "';Database=" & strDestPath & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
        Catch ex As Exception

        End Try
        
    End Function
    ''' <summary>
    ''' Derives the key from the pass phrase and ASCII salt with PasswordDeriveBytes, using the
    ''' named hash and iteration count, then decrypts Base64 text with Rijndael in CBC mode and
    ''' returns it as UTF-8; any failure returns Nothing.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()

            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)
            Dim cipherTextBytes As Byte()
            cipherTextBytes = Convert.FromBase64String(cipherText)
            Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            ' keySize is in bits, so 192 gives a 24-byte key.
            Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
            Dim symmetricKey As New RijndaelManaged()
            symmetricKey.Mode = CipherMode.CBC
            ' The ASCII IV bytes must match the 16-byte default block size, or CreateDecryptor
            ' throws and Decrypt returns Nothing.
            Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
            Dim memoryStream As New MemoryStream(cipherTextBytes)
            Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}
            Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)
            memoryStream.Close()
            cryptoStream.Close()
            Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
            Return plainText
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Reloads the settings file on every call and returns the text of the first element named by
    ''' the lower-cased tag; a missing file or tag returns Nothing.
    ''' </summary>
    Public Function getXml(ByVal tag As String) As String
        Dim strValue As String
        Dim doc As New XmlDocument
        ' With no resolver, external DTDs and entities in the settings file are not fetched.
        doc.XmlResolver = Nothing
        Try
            Dim DvpXmlPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml"
            doc.Load(DvpXmlPath)
            Dim nodes As XmlNodeList = doc.GetElementsByTagName(tag.ToLower)
            strValue = nodes.Item(0).InnerText
        Catch ex As Exception

        End Try
        Return strValue
    End Function

    ''' <summary>
    ''' Always appends a new element under the root, even when the tag exists; since getXml reads
    ''' only the first match, adding an existing tag again does not change what getXml returns.
    ''' </summary>
    Public Sub addXml(ByVal tagname As String, ByVal value As String, Optional ByVal fileName As String = Nothing)
        Dim xdoc As XmlDocument
        Dim xe As XmlElement
        Dim xml As XmlNode
        Try
            xdoc = New XmlDocument
            xdoc.XmlResolver = Nothing

            xdoc.Load(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")

            xml = xdoc.DocumentElement
            xe = xdoc.CreateElement(tagname.ToLower)
            xe.InnerText = value
            xml.AppendChild(xe)
            xdoc.Save(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both names must look like plain identifiers before the query runs, so "ruleid" passes while
    ''' "rule id" or "a;b" is rejected without executing.
    ''' </summary>
    Public Function Max_ID(ByVal fieldname As String, ByVal tabname As String) As Long
        Dim strQry As String = "Select max(" & fieldname & ") From " & tabname
        Dim cmd As New FbCommand(strQry, fbcon)
        Dim lngid As Long

        Try
            If Regex.IsMatch(fieldname & "", "^[A-Za-z_][A-Za-z0-9_$]*$") AndAlso Regex.IsMatch(tabname & "", "^[A-Za-z_][A-Za-z0-9_$]*$") Then
                Dim objMax As Object = cmd.ExecuteScalar
                If Not objMax Is DBNull.Value Then
                    lngid = CType(objMax, Long)
                End If
            End If
        Catch ex As Exception
            Throw
        Finally
            cmd.Dispose()
            ' An empty table (MAX gives NULL) or a rejected name returns 1, while a failed query
            ' is passed to the caller. A maximum of 41 returns 42.
            Max_ID = lngid + 1
        End Try
    End Function

    ''' <summary>
    ''' Passing fbTran runs the read inside that transaction, so it sees rows the transaction has
    ''' written but not committed. An empty rulemaster gives 1, and a highest ruleid of 7 gives 8.
    ''' </summary>
    Public Function getMax(Optional ByVal fbTran As FbTransaction = Nothing) As Integer
        ' Any exception is passed to the caller. The loop ends after one read.
        While (True)
            Dim cmd As FbCommand
            Dim intNo As Integer
            Try
                If fbTran Is Nothing Then
                    cmd = New FbCommand("select  max(ruleid)  from rulemaster", fbcon)
                Else
                    cmd = New FbCommand("select  max(ruleid)  from rulemaster", fbcon, fbTran)
                End If
                If (cmd.ExecuteScalar Is (DBNull.Value)) Then
                    intNo = 0
                Else
                    ' ExecuteScalar is run a second time here to read the value.
                    intNo = CType(cmd.ExecuteScalar, Integer)
                End If
                getMax = intNo + 1
            Catch ex As Exception
                Throw
            Finally
                If cmd IsNot Nothing Then cmd.Dispose()
            End Try
            Exit While
        End While
    End Function

    Public Sub OpenConnection()
        Try
            ' Needs OpenDB to have created fbcon; any state other than Closed is left unchanged,
            ' so repeated calls are harmless.
            If fbcon.State = ConnectionState.Closed Then
                fbcon.Open()
            End If
        
        Catch ex As Exception
            Throw

        End Try
    End Sub

    Public Sub CloseConnection()
        Try
            If fbcon.State = ConnectionState.Open Then
                fbcon.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean

    Public Sub optimizeMemory()
        Try
            ' Passing -1 for both sizes asks Windows to trim the process working set; failures are
            ' ignored.
            SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Check special character in string
    ''' </summary>
    ''' <param name="StrValue">string value to be checked</param>
    ''' <param name="Pattern">character present in string</param>
    ''' <returns>true if special character exists otherwise false</returns>
    Public Function Checkstring(ByVal StrValue As String, ByVal Pattern As String) As Boolean
        Try
            ' Returns True when StrValue contains any character listed in Pattern. "]" and "+" are
            ' checked here directly because both are stripped from the character class below; for
            ' example, "a+b" with Pattern "+" returns True at this point.
            If (InStr(StrValue, "]") > 0 And InStr(Pattern, "]") > 0) Or (InStr(StrValue, "+") > 0 And InStr(Pattern, "+") > 0) Then
                Return True
            End If

            Pattern = Pattern.Replace("]", "")
            Pattern = Pattern.Replace("\", "\\")
            Pattern = Pattern.Replace(")", "))")
            Pattern = Pattern.Replace("(", "((")
            Pattern = Pattern.Replace("{", "{{")
            Pattern = Pattern.Replace("}", "}}")
            Pattern = Pattern.Replace("^", "\^")
            Pattern = Pattern.Replace("+", "")
            Pattern = Pattern.Replace("""", """""")
            ' Pattern "x!" becomes "([x!])", so "abc" gives False; an exception, such as a Nothing
            ' StrValue, also yields False.
            Pattern = "([" & Pattern & "])"
            If Regex.Match(StrValue, Pattern).Success Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        End Try
    End Function


#End Region
    #Region "Public Variables"
    Public blnVersion As Boolean
    Public strMaxVersion As String
    ''' <summary>
    ''' Filled by OpenDB from the "docslocation" setting.
    ''' </summary>
    Public strDestPath As String
    ''' <summary>
    ''' Holds the decrypted database password once OpenDB has run.
    ''' </summary>
    Public dbPwd As String
#End Region
End Module
