' Shared helpers for a program configured from config.ini: the module loads that file once into an
' Ini object whose sections and keys it keeps in memory, and other helpers read it, such as
' SplitSize reading the tooltip width. The rest are standalone routines: RC4 encryption paired
' with hex dump conversion, text and date formatting, folder creation and cleanup, XML escaping,
' GUID brace stripping and sending SMTP mail with attachments. Fl must be assigned before GetINI
' is built, and an Ini instance must be constructed from an existing file before any of its get,
' set or save calls are made.
Option Explicit On

Imports System.Diagnostics
Imports System.Net
Imports System.Net.Mail

Module Functions
   ''' <summary>
   ''' Path of config.ini in the application's base directory, next to the executable.
   ''' </summary>
   Public Fl As String = System.AppDomain.CurrentDomain.BaseDirectory + "config.ini"
   ''' <summary>
   ''' Built when the module is first used; the Ini constructor throws if config.ini is missing, so
   ''' that first use fails.
   ''' </summary>
   Public GetINI As New Ini(Fl)
   Public cForm As String
   ''' <summary>
   ''' Bounds are upper indexes, so this holds 1025 by 3 untyped elements.
   ''' </summary>
   Public aFieldsWithValue(1024, 2)
   Public args(4)
   Public ADODBObjects(10, 2)
   Public aryFormFieldName(1024)


   ''' <summary>
   ''' Picks cb characters from a 62-character alphabet of lowercase letters, uppercase letters and
   ''' digits; cb of zero or less returns an empty string.
   ''' </summary>
   Public Function RandomString(ByVal cb As Integer) As String
      ' This generates a random sequence of cb characters
      ' length.
      '
      Dim sChrs As String
      Dim sRet As String
      Dim i As Long
      ' Seeds Rnd from the system timer so each call starts a different sequence.
      Randomize()
      sRet = ""
      sChrs = "abcdefghijklmnopqrstuvwxyz"
      sChrs = sChrs & UCase(sChrs) & "0123456789"
      For i = 1 To cb
         ' Rnd() * 62 + 1 truncated by Int gives a position from 1 to 62, so every character in
         ' sChrs can be chosen.
         sRet = sRet & Mid(sChrs, Int(Rnd() * Len(sChrs) + 1), 1)
      Next
      RandomString = sRet
   End Function
   ''' <summary>
   ''' RC4 stream cipher; the same call both encrypts and decrypts, because XOR with the same
   ''' keystream undoes itself.
   ''' </summary>
   Public Function CryptRC4(ByVal sText As String, ByVal sKey As String) As String
      ' encoding/decoding happens in place with identical
      ' source code; note that this function will work
      ' both with a string or just a simple array of Byte
      '
      ' arrays must be sized 0 - 255
      Dim SBox(0 To 255) As Byte, KBox(0 To 255) As Byte
      Dim l_Cnt As Long, l_Loop As Long, l_tmp As Byte
      Dim lJ As Long, sC As String

      CryptRC4 = ""
      ' init the key/permutation boxes
      For l_Cnt = 0 To 255
         SBox(l_Cnt) = l_Cnt
         ' Repeats the key cyclically across 256 slots; Mod binds tighter than +, so with key
         ' "abc" slot 4 takes character 1 + (4 Mod 3) = 2, "b". The key must be non-empty because
         ' its length is the Mod divisor.
         KBox(l_Cnt) = Asc(Mid$(sKey, 1 + l_Cnt Mod Len(sKey), 1))
      Next
      lJ = 0
      ' Key scheduling: swaps SBox entries driven by the key so the permutation depends on it.
      For l_Cnt = 0 To 255
         lJ = (lJ + SBox(l_Cnt) + KBox(l_Cnt)) Mod 256
         l_tmp = SBox(l_Cnt)
         SBox(l_Cnt) = SBox(lJ)
         SBox(lJ) = l_tmp
      Next

      l_Cnt = 0
      lJ = 0
      ' Keystream generation: each step advances both indexes, swaps, and uses the byte at
      ' (SBox(i) + SBox(j)) Mod 256 to combine with one character.
      For l_Loop = 1 To Len(sText)
         l_Cnt = (l_Cnt + 1) Mod 256
         lJ = (lJ + SBox(l_Cnt)) Mod 256
         l_tmp = SBox(l_Cnt)
         SBox(l_Cnt) = SBox(lJ)
         SBox(lJ) = l_tmp
         CryptRC4 = CryptRC4 & Chr(pvCryptXor(SBox((SBox(l_Cnt) + SBox(lJ)) Mod 256), Asc(Mid$(sText, l_Loop, 1))))
      Next
   End Function
   ''' <summary>
   ''' XORs the two values, except that when they are equal it returns the value unchanged instead
   ''' of zero.
   ''' </summary>
   Private Function pvCryptXor(lI As Long, lJ As Long) As Long
      If lI = lJ Then pvCryptXor = lJ Else pvCryptXor = lI Xor lJ
   End Function
   Public Function CheckDirectory(ByVal cFolder As String) As String

      ' Creates the folder only when missing; an existing folder is left untouched.
      If Not My.Computer.FileSystem.DirectoryExists(cFolder) Then
         Try
            My.Computer.FileSystem.CreateDirectory(cFolder)
         Catch ex As Exception
            ' Logs the failure as critical, and End then stops the whole application, so callers
            ' never see a failed return.
            My.Application.Log.WriteEntry("Trying to create Path: " & cFolder & vbCrLf &
                                 "Description: " & Err.Description & vbCrLf & "Error level: " & Err.Erl & vbCrLf &
                                 "LastDLL Error: " & Err.LastDllError & vbCrLf & "Number: " & Err.Number &
                                 vbCrLf & "Source: " & Err.Source & vbCrLf, TraceEventType.Critical)
            End
         End Try
      End If

      Return vbTrue
   End Function
   ''' <summary>
   ''' Turns each character code into two uppercase hex digits; "A" (65) gives "41", and code 10
   ''' gives "0A" through the leading-zero pad.
   ''' </summary>
   Public Function ToHexDump(ByVal sText As String) As String
      Dim lC As Long
      ToHexDump = ""
      For lC = 1 To Len(sText)
         ' Right(..., 2) keeps only the last two digits, so the round trip through FromHexDump
         ' holds for codes 0 to 255.
         ToHexDump = ToHexDump & Right("0" & Hex(Asc(Mid$(sText, lC, 1))), 2)
      Next
   End Function
   ''' <summary>
   ''' Inverse of ToHexDump: reads two hex digits at a time, so "4142" gives "AB".
   ''' </summary>
   Public Function FromHexDump(ByVal sText As String) As String
      Dim lC As Long
      FromHexDump = ""
      For lC = 1 To Len(sText) Step 2
         FromHexDump = FromHexDump & Chr(CLng("&H" & Mid$(sText, lC, 2)))
      Next
   End Function
   Public Function DeleteAllFiles(ByVal FolderName)
      ' Searches all subfolders too, deleting files but leaving the folders themselves in place.
      For Each FileToDelete In My.Computer.FileSystem.GetFiles(FolderName, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
         ' Failures on single files are skipped so the loop goes on with the rest.
         On Error Resume Next
         My.Computer.FileSystem.DeleteFile(FileToDelete)
      Next
      Return True
   End Function
   ''' <summary>
   ''' Wraps text for tooltips by turning the first space after every run of width characters into a
   ''' line break.
   ''' </summary>
   Public Function SplitSize(ByVal cValue As String)
      Dim i, nLen, nCnt As Integer
      Dim FinalString As String

      nCnt = 0
      ' A missing key gives Nothing, which CInt turns into 0, so the default width of 40 applies.
      i = CInt(GetINI.GetValue("ToolTipSize", "Size"))
      FinalString = ""
      If i = 0 Then i = 40
      If i < Len(cValue) Then
         For nLen = 1 To Len(cValue)
            ' Once the width is reached, keeps copying up to the next space; that space is
            ' replaced by the line break because the For step moves past it. With width 5, "hello
            ' world foo" becomes "hello", "world", "foo" on three lines.
            If nCnt = i Then
               While Mid(cValue, nLen, 1) <> " "
                  FinalString = FinalString + Mid(cValue, nLen, 1)
                  nLen = nLen + 1
                  ' No space remains, so the rest of the text is kept and no trailing break is
                  ' added.
                  If nLen > Len(cValue) Then Exit For
               End While
               FinalString = FinalString + vbCrLf
               nCnt = 0
            Else
               FinalString = FinalString + Mid(cValue, nLen, 1)
               nCnt = nCnt + 1
            End If
         Next
      Else
         ' Text no longer than the width is returned unchanged.
         FinalString = cValue
      End If
      Return FinalString
   End Function
   ''' <summary>
   ''' Opens Windows Explorer on the given folder through the shell.
   ''' </summary>
   Public Function BrowseToWindow(ByRef OutPutFolder As String)
      Dim ExplorerProcess As New Process
      Dim ExplorerStart As New ProcessStartInfo

      ExplorerStart.FileName = "explorer.exe "
      ExplorerStart.Arguments = OutPutFolder
      ExplorerStart.WorkingDirectory = OutPutFolder
      ExplorerStart.WindowStyle = ProcessWindowStyle.Normal
      ExplorerStart.UseShellExecute = True
      ExplorerStart.CreateNoWindow = False
      ExplorerProcess.StartInfo = ExplorerStart
      ExplorerProcess.Start()
      Return vbTrue
   End Function
   ''' <summary>
   ''' Reformats a field value by format code; with ckFormatField False, or an unknown code, the
   ''' value is returned as is.
   ''' </summary>
   Public Function FormatField(ByVal FormatFieldType As String, ByVal FieldValue As String, ByVal ckFormatField As Boolean)
      Dim FinalResult As String
      FinalResult = ""
      If ckFormatField Then
         Select Case FormatFieldType
            Case Is = "##" ' This will convert the Month Number or Name to the month number even it has a "'"
               ' A last character that is not a digit means a month name, such as "Jan", which
               ' RetrieveDate turns into "01"; otherwise the first two characters are kept. An
               ' empty value fails here, as index -1 does not exist.
               If Not (Char.IsDigit(FieldValue(Len(FieldValue) - 1))) Then
                  FinalResult = RetrieveDate(FieldValue)
               Else
                  FinalResult = Mid(FieldValue, 1, 2)
               End If
            Case Is = "####" ' This will convert the year value even it has a "'"
               FinalResult = Mid(FieldValue, 1, 4)
            Case Is = "ABC"
               FinalResult = FieldValue
            Case Is = "M/d/yyyy" ' Converts day 1-9 to single digit
               ' DateTime.Parse uses the current culture; on en-US, "03/05/2013" becomes
               ' "3/5/2013" here and stays "03/05/2013" in the next case.
               FinalResult = Format(DateTime.Parse(FieldValue), "M/d/yyyy")
            Case Is = "MM/dd/yyyy"
               FinalResult = Format(DateTime.Parse(FieldValue), "MM/dd/yyyy")
            Case Else
               FinalResult = FieldValue
         End Select
      Else
         FinalResult = FieldValue
      End If

      Return FinalResult
   End Function
   Public Function RetrieveDate(ByVal sDate As String)
      Dim t As String


      If LTrim(RTrim(sDate)) = "" Then
         t = ""
      Else
         ' Only the first three letters are used, with a fixed year added so CDate can parse them;
         ' "March" becomes "Mar 2013", giving month 3.
         t = Month(CDate(Left(sDate, 3) + " 2013"))
         ' Left-pads to two digits: 3 gives "03", while 12 takes zero characters from "00" and
         ' stays "12".
         t = Mid("00", 1, 2 - Len(Trim(t))) + Trim(t)
      End If
      Return t
   End Function
   ''' <summary>
   ''' Database nulls become seven spaces; any other value is returned converted to a string.
   ''' </summary>
   Public Function checkNull(ByVal CheckIfNull) As String


      If IsDBNull(CheckIfNull) Then
         Return "       "
      End If

      Return CheckIfNull

   End Function

   ''' <summary>
   ''' In-memory INI store: sections and keys are uppercased, so lookups ignore case, while values
   ''' keep their case.
   ''' </summary>
   Public Class Ini
      Private _Sections As New System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of String, String))
      Private _FileName As String

      Public Sub New(ByVal IniFileName As String)
         Dim CurrentSection As System.Collections.Generic.Dictionary(Of String, String) = Nothing
         _FileName = IniFileName

         If Not System.IO.File.Exists(IniFileName) Then Throw New System.IO.FileLoadException(String.Format("The file {0} is not found", IniFileName))
         Dim reader As New System.IO.StreamReader(IniFileName)
         Dim contents As String = reader.ReadToEnd
         reader.Close()
         reader.Dispose()
         reader = Nothing

         ' Splits on carriage return only; the line feed left at the start of each next line is
         ' removed by Trim.
         For Each line As String In contents.Split(New Char() {Chr(13)})
            Dim newLine As String = line.Trim
            ' Lines of two characters or fewer are skipped, as are lines starting with a quote or
            ' "REM" in any case, so a key such as "Remote=1" is skipped too. The length test runs
            ' first, which keeps Substring(0, 3) in range.
            If newLine.Length <= 2 OrElse newLine.Substring(0, 1) = "'" OrElse (newLine.Substring(0, 3).ToUpper = "REM") Then
               ' Ignore comments
               Continue For
            ElseIf (newLine.IndexOf("[") = 0) AndAlso (newLine.IndexOf("]") = newLine.Length - 1) Then
               ' Is section
               Dim SectionName As String = newLine.Replace("]", String.Empty).Replace("[", String.Empty).Trim.ToUpper
               CurrentSection = New System.Collections.Generic.Dictionary(Of String, String)
               ' A repeated section name makes Dictionary.Add throw, failing the whole load.
               _Sections.Add(SectionName.ToUpper, CurrentSection)
            ElseIf (newLine.IndexOf("=") > 0) AndAlso (CurrentSection IsNot Nothing) Then
               ' Is key/value pair
               Dim Key As String = newLine.Substring(0, newLine.IndexOf("=")).Trim
               Dim Value As String
               If newLine.IndexOf("=") = newLine.Length - 1 Then
                  ' Handle empty value
                  Value = String.Empty
               Else
                  Value = newLine.Substring(newLine.IndexOf("=") + 1, newLine.Length - (newLine.IndexOf("=") + 1)).Trim
               End If
               ' A repeated key within one section makes Add throw.
               CurrentSection.Add(Key.ToUpper, Value)
            End If
         Next
      End Sub

      ''' <summary>
      ''' Returns Nothing when the section or key is missing; unlike the setters, the names are not
      ''' trimmed.
      ''' </summary>
      Public Function GetValue(ByVal Section As String, ByVal Name As String) As String
         If _Sections.ContainsKey(Section.ToUpper) Then
            Dim cSection As System.Collections.Generic.Dictionary(Of String, String) = Nothing
            cSection = _Sections.Item(Section.ToUpper)
            If cSection.ContainsKey(Name.ToUpper) Then
               Return cSection.Item(Name.ToUpper)
            End If
         End If
         Return Nothing
      End Function

      ''' <summary>
      ''' Replaces an existing key or creates the section as needed; memory only, unless Save
      ''' rewrites the file.
      ''' </summary>
      Public Function SetValue(ByVal Section As String, ByVal Name As String, ByVal Value As String, Optional ByVal Save As Boolean = False) As Boolean
         Dim cSection As System.Collections.Generic.Dictionary(Of String, String) = Nothing
         Name = Name.ToUpper.Trim
         Section = Section.ToUpper.Trim
         If _Sections.ContainsKey(Section) Then
            cSection = _Sections.Item(Section)
            If cSection.ContainsKey(Name) Then
               cSection.Remove(Name)
            End If
            cSection.Add(Name, Value)
         Else
            cSection = New System.Collections.Generic.Dictionary(Of String, String)
            _Sections.Add(Section, cSection)
            cSection.Add(Name, Value)
         End If
         If Save Then
            Return SaveIniFile()
         Else
            Return True
         End If
      End Function

      ''' <summary>
      ''' Rewrites the whole file from memory, so comments and original name casing are lost; when
      ''' the folder is missing nothing is written and True is still returned.
      ''' </summary>
      Public Function SaveIniFile() As Boolean
         Dim Folder As String = System.IO.Path.GetDirectoryName(_FileName)
         If System.IO.Directory.Exists(Folder) Then
            Dim nWrite As New System.IO.StreamWriter(_FileName, False)
            nWrite.NewLine = vbCrLf
            For Each kvp As System.Collections.Generic.KeyValuePair(Of String, System.Collections.Generic.Dictionary(Of String, String)) In _Sections
               nWrite.WriteLine("[" & kvp.Key & "]")
               If kvp.Value IsNot Nothing Then
                  For Each keyV As System.Collections.Generic.KeyValuePair(Of String, String) In kvp.Value
                     nWrite.WriteLine(keyV.Key & "=" & keyV.Value)
                  Next
               End If
            Next
            nWrite.WriteLine("")
            nWrite.Flush()
            nWrite.Close()
            nWrite.Dispose()
            nWrite = Nothing
            Return True
         Else
            Return True
         End If
      End Function

      ''' <summary>
      ''' A missing section or key is ignored and still counts as success.
      ''' </summary>
      Public Function DeleteValue(ByVal Section As String, ByVal Name As String, Optional ByVal Save As Boolean = False) As Boolean
         Dim cSection As System.Collections.Generic.Dictionary(Of String, String) = Nothing
         Name = Name.ToUpper.Trim
         Section = Section.ToUpper.Trim
         If _Sections.ContainsKey(Section) Then
            cSection = _Sections.Item(Section)
            If cSection.ContainsKey(Name) Then
               cSection.Remove(Name)
            End If
         End If
         If Save Then
            Return SaveIniFile()
         Else
            Return True
         End If
      End Function

      ''' <summary>
      ''' Removes the section with all its keys; a missing section is ignored.
      ''' </summary>
      Public Function DeleteSection(ByVal Section As String, Optional ByVal Save As Boolean = False) As Boolean
         Dim cSection As System.Collections.Generic.Dictionary(Of String, String) = Nothing
         Section = Section.ToUpper.Trim
         If _Sections.ContainsKey(Section) Then
            _Sections.Remove(Section)
         End If
         If Save Then
            Return SaveIniFile()
         Else
            Return True
         End If
      End Function
   End Class
   Public Function ReplaceCharctersXML(ByVal cValue As String)
      ' "&" is escaped first so the ampersands added by the later entities are not escaped again;
      ' "a<b&c" becomes "a&lt;b&amp;c".
      cValue = Replace(cValue, "&", "&amp;")
      cValue = Replace(cValue, "'", "&apos;")
      cValue = Replace(cValue, "<", "&lt;")
      cValue = Replace(cValue, ">", "&gt;")
      Return cValue
   End Function
   ''' <summary>
   ''' Sends one plain message through SMTP with login credentials, then deletes every attached
   ''' file; any error is logged, not rethrown.
   ''' </summary>
   Public Function CreateEmail(ByVal Subject As String,
                               ByVal Body As String,
                               ByVal FromName As String,
                               ByVal FromAddress As String,
                               ByVal SMTP As String,
                               ByVal Port As Integer,
                               ByVal SSL As Boolean,
                               ByVal UserName As String,
                               ByVal UserPassword As String,
                               ByVal ToEmailAddress As String,
                               Optional ByVal AttachmentFile As Collection = Nothing)

      Dim VEmail As MailMessage
      Dim VSmtp As SmtpClient
      Dim VAttachment As System.Net.Mail.Attachment

      ' Adding a try catch statement which will help when anonymous starts this procedure all the
      ' Errors will be logged so we can determine what is going on when anonymous start
      ' sending out pdf files.
      Try
         VEmail = New System.Net.Mail.MailMessage(FromAddress, ToEmailAddress)
         VEmail.Subject = Subject
         VEmail.Body = Body

         If AttachmentFile IsNot Nothing Then
            ' Each collection entry is a file path, opened as an attachment.
            For Each Attach As String In AttachmentFile
               Dim MailAttachment As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(Attach)
               VEmail.Attachments.Add(MailAttachment)
            Next

            For Each Item As System.Net.Mail.Attachment In VEmail.Attachments
               Item.TransferEncoding = System.Net.Mime.TransferEncoding.Base64
            Next

         End If

         VSmtp = New SmtpClient(SMTP, Port)
         VSmtp.Credentials = New NetworkCredential(UserName, UserPassword)
         VSmtp.EnableSsl = SSL
         VSmtp.DeliveryMethod = SmtpDeliveryMethod.Network
         VSmtp.Send(VEmail)


         ' Disposing the attachments releases their file handles, which Kill needs to delete the
         ' files below.
         VEmail.Attachments.Dispose()
         VSmtp = Nothing
         VEmail = Nothing

         ' Deletion runs only after a successful Send, so the files remain when sending throws.
         If AttachmentFile IsNot Nothing Then
            For Each Attach As String In AttachmentFile
               Kill(Attach)
            Next
         End If
      Catch ex As Exception
         My.Application.Log.WriteEntry("Problem with Sending/Deleteing Email: " & ex.Message & vbCrLf &
                                       "Description: " & Err.Description & vbCrLf & "Error level: " & Err.Erl & vbCrLf &
                                       "LastDLL Error: " & Err.LastDllError & vbCrLf & "Number: " & Err.Number &
                                       vbCrLf & "Source: " & Err.Source & vbCrLf, TraceEventType.Critical)
      End Try
   End Function
   ''' <summary>
   ''' Strips braces only; "{A1-B2}" gives "A1-B2".
   ''' </summary>
   Public Function GUID(ByVal Field As String)
      Dim GuidString As String
      GuidString = Replace(Field, "{", "")
      GuidString = Replace(GuidString, "}", "")
      Return GuidString
   End Function
   ''' <summary>
   ''' Also removes hyphens, so a braced standard GUID becomes 32 hex digits.
   ''' </summary>
   Public Function GUIDString(ByVal Field As String)
      Dim sGuidString As String
      sGuidString = Replace(Field, "{", "")
      sGuidString = Replace(sGuidString, "}", "")
      sGuidString = Replace(sGuidString, "-", "")
      Return sGuidString
   End Function

   Public Function GetSerialNumber()
      ' Hex-decodes the first constant and passes it through CryptRC4 with the second constant as
      ' key; as RC4 is symmetric, encrypting the result with the same key returns the decoded
      ' bytes.
      Return CryptRC4(FromHexDump("CE93E133B693B103F9BFC53069CB5F5FA1AD25B6D3BAB8600FB124F0F492BC2D546DB41346"), _
                                  "13B22D05EA3AF06ABFD115BD95DD5E451C54724628C99A")
   End Function

End Module
