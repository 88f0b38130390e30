Imports System.Xml
Imports System.IO

Module ParsingUsingXmlTextReader
    Public aFields(1024, 3)
    Public aFieldsRoot(1024, 1)
    Public Fl As String = System.AppDomain.CurrentDomain.BaseDirectory & "config.ini"
    Public GetINI As Functions.Ini = New Functions.Ini(Fl)
    Public cXMLLoadDirectory As String = GetINI.GetValue("Settings", "cXMLLoadDirectory")
    Public cXMLDirectory As String = GetINI.GetValue("Settings", "cXMLDirectory")
    Dim Lanratra_Fields(20)
    Dim SpecialRules(100, 3)
    Dim CC_Fields(20)
    Dim CC_Fields_format(20)

    Sub Main()

        Dim cPDFName As String = ""
        Dim cZIPName As String = ""
        Dim ReturnEXE As Boolean
        Dim TitleDescription As String = ""
        Dim LOG_Information(20)
        Dim xmlDoc As New XmlDocument()
        Dim fileEntries As List(Of String) = FileHelper.GetFilesRecursive(cXMLLoadDirectory, "*.XML")
        Dim FileName2 As String = ""
        Dim Catalog As String
        Dim DocType As String
        Dim DirectoryName As String
        Dim CatalogForImages As String
        Dim DocTypeForImages As String
        Dim FieldNout As String
        Dim FieldValuesOut As String
        For Each fileName As String In fileEntries
            Dim fop As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(fileName)
            Dim DirName As String = fop.DirectoryName
            FileName2 = fop.Name
            Dim NotSeq As Boolean = False
            Try
                xmlDoc.Load(fileName)
                'Values node should be a child note of root node
                Dim NodesValue As XmlNodeList = xmlDoc.SelectNodes("/root/values")
                Dim RootNode As XmlNodeList = xmlDoc.SelectNodes("/root")

                Catalog = GetINI.GetValue("Settings", "cCatalog")
                DocType = GetINI.GetValue("Settings", "cDocType")
                CatalogForImages = GetINI.GetValue("Settings", "CatalogForImages")
                DocTypeForImages = GetINI.GetValue("Settings", "DocTypeForImages")
                FieldNout = ""
                FieldValuesOut = ""
                Dim INIFileSection As String = UCase(Mid(fileName, Len(cXMLLoadDirectory) + 1))

                DirectoryName = GetINI.GetValue(INIFileSection, "FolderName")
                TitleDescription = ""

                ' Root Fields And Values
                Dim n As Integer = 0
                For Each inode As XmlNode In RootNode
                    'CHECK IF WANT INFO
                    For i = 0 To inode.ChildNodes.Count - 1

                        Select Case UCase(inode.ChildNodes.Item(i).Name)
                            Case "NUMBER"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                TitleDescription &= "_" & inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "SUBMITTEREMAIL"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "CUSTOMERNUMBER"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "CUSTOMERNAME"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "TEMPLATENAME"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "NAME"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                TitleDescription = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "TEMPLATEID"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                n += 1
                            Case "DEVICEHASH"
                                aFieldsRoot(n, 0) = inode.ChildNodes.Item(i).Name
                                aFieldsRoot(n, 1) = inode.ChildNodes.Item(i).InnerText
                                TitleDescription &= "_" & inode.ChildNodes.Item(i).InnerText
                                n += 1

                        End Select

                    Next
                Next

                'ROOT ITEMS VALUES
                n = 0
                For Each inode As XmlNode In NodesValue
                    'CHECK IF WANT INFO
                    For i = 0 To inode.ChildNodes.Count - 1

                        Select Case UCase(inode.ChildNodes.Item(i).Name)
                            Case "VALUE"
                                aFields(n, 0) = inode.ChildNodes.Item(i).Name
                                aFields(n, 1) = inode.ChildNodes.Item(i).InnerText
                            Case "FIELDNAME"
                                aFields(n, 2) = inode.ChildNodes.Item(i).Name
                                aFields(n, 3) = inode.ChildNodes.Item(i).InnerText
                        End Select

                    Next
                    n += 1
                Next


                '*************************************************************************************************

            Catch ex As System.Exception

            End Try

            cPDFName = Mid(fileName, 1, Len(fileName) - 3) & "pdf"
            cZIPName = Mid(fileName, 1, Len(fileName) - 3) & "zip"
            Dim ICJimages As New List(Of String)()
            ''''''''''EXTRACT ZIP FILE IF EXISTS
            If File.Exists(cZIPName) Then
                Using z As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(cZIPName)
                    For Each e As Ionic.Zip.ZipEntry In z

                        Dim fImagefile As String = cXMLDirectory & e.FileName
                        Dim bImagefile As String
                        Dim cExt As String

                        'GET NEW FILENAME IF IMAGE EXISTS NOT TO CREATE ERROR
                        If System.IO.File.Exists(fImagefile) Then
                            Dim Indexer As Integer = 1
                            Dim cIndexer As String
                            While Indexer < 1000
                                bImagefile = System.IO.Path.GetFileNameWithoutExtension(fImagefile)
                                cExt = System.IO.Path.GetExtension(fImagefile)
                                cIndexer = Indexer.ToString("0000")
                                fImagefile = cXMLDirectory & bImagefile & cIndexer & cExt
                                If System.IO.File.Exists(fImagefile) = False Then
                                    Exit While
                                End If

                                Indexer = Indexer + 1
                            End While
                        End If
                        ICJimages.Add(fImagefile)
                        Dim s As System.IO.FileStream = System.IO.File.Create(fImagefile)
                        e.Extract(s)
                        s.Close()
                    Next
                End Using
            End If
            ''''''''''''END EXTRACT ZIP FILES
            ReturnEXE = CreateXML(IIf(FieldNout = "", Catalog, FieldNout), IIf(FieldValuesOut = "", DocType, FieldValuesOut), TitleDescription, cPDFName, DirectoryName)
            cPDFName = cXMLDirectory & TitleDescription & "-csv.csv"

            TitleDescription = TitleDescription & "-csv"
            ReturnEXE = CreateCSVFile(cXMLDirectory & TitleDescription & ".csv")
            ReturnEXE = CreateXML(IIf(FieldNout = "", Catalog, FieldNout), IIf(FieldValuesOut = "", DocType, FieldValuesOut), TitleDescription, cPDFName, DirectoryName)

            If Not ICJimages Is Nothing Then
                For Each s In ICJimages
                    ReturnEXE = CreateXML(CatalogForImages, DocTypeForImages, Path.GetFileNameWithoutExtension(s), s, DirectoryName)
                Next
            End If

            My.Computer.FileSystem.RenameFile(fileName, My.Computer.FileSystem.GetName(fileName) & ".imported")
            ReDim aFields(1024, 5)
            ReDim aFieldsRoot(1024, 1)
        Next


    End Sub
    Public Function CreateXML(ByVal Catalog As String, ByVal DocType As String, ByVal XMLFileName As String, ByVal ElectronicFile As String, ByVal Folder As String)
        CheckDirectory(cXMLDirectory & Folder)
        Dim cFilename As String = cXMLDirectory & Folder & "\" & XMLFileName & ".xml"
        Dim n As Integer
        Dim AttributeOut As String
        Dim FieldValueOut As String
        Dim FieldNOut As String
        AttributeOut = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & " standalone=" & Chr(34) & "yes" & Chr(34) & "?>" & vbNewLine
        AttributeOut = AttributeOut & "<document xmlns=" & Chr(34) & "http://www.ademero.com/XmlSchemas/ContentCentral/XmlCaptureDescriptorV1.2" & Chr(34) & ">" & vbNewLine
        AttributeOut = AttributeOut & "<electronicFile>" & ReplaceCharctersXML(ElectronicFile) & "</electronicFile>" & vbNewLine
        AttributeOut = AttributeOut & "<destination>" & vbNewLine
        AttributeOut = AttributeOut & Chr(9) & "<catalog documentType=" & Chr(34) & ReplaceCharctersXML(DocType) & Chr(34) & ">" & ReplaceCharctersXML(Catalog) & "</catalog>" & vbNewLine
        AttributeOut = AttributeOut & "</destination>" & vbNewLine
        AttributeOut = AttributeOut & Chr(9) & "<fields>" & vbNewLine
        'LINES AND PAGES
        FieldValueOut = ""
        FieldNOut = ""
        For n = 0 To UBound(aFields) - 1
            If aFields(n, 3) <> "" Then
                AttributeOut = AttributeOut & Chr(9) & Chr(9) & "<field name=" & Chr(34) & ReplaceCharctersXML(aFields(n, 3)) & Chr(34) & ">" & ReplaceCharctersXML(aFields(n, 1)) & "</field>" & vbNewLine
                FieldValueOut = ""
                FieldNOut = ""
            End If
        Next
        FieldValueOut = ""
        FieldNOut = ""
        'MANDATORY FIELDS
        n = 0
        For n = 0 To UBound(aFieldsRoot) - 1
            If aFieldsRoot(n, 0) <> "" Then
                AttributeOut = AttributeOut & Chr(9) & Chr(9) & "<field name=" & Chr(34) & aFieldsRoot(n, 0) & Chr(34) & ">" & ReplaceCharctersXML(aFieldsRoot(n, 1)) & "</field>" & vbNewLine
                FieldValueOut = ""
                FieldNOut = ""
            End If
        Next
        AttributeOut = AttributeOut & Chr(9) & "</fields>" & vbNewLine
        AttributeOut = AttributeOut & "</document>" & vbNewLine
        My.Computer.FileSystem.WriteAllText(cFilename, AttributeOut, False)
        Return vbTrue
    End Function
    Public Function CreateCSVFile(ByVal CSVName As String)
        Dim First As Boolean = True
        Dim cText As String = Chr(34)
        Dim CSVText As String = ""
        CSVText = "$TEMPLATEID,$DOCUMENTNAME,"
        Dim a, b, c, d As Integer
        '***************FIELDS*****************
        For a = 0 To UBound(aFields) - 1
            If aFields(a, 3) <> "" Then
                CSVText = CSVText & aFields(a, 3) & ","
            End If
        Next
        CSVText = Mid(CSVText, 1, Len(CSVText) - 1) & vbNewLine

        For b = 0 To UBound(aFieldsRoot) - 1
            If aFieldsRoot(b, 0) = "templateId" Then
                CSVText = CSVText & aFieldsRoot(b, 1) & ","
                First = False
                Exit For
            End If
        Next
        For c = 0 To UBound(aFieldsRoot) - 1
            If aFieldsRoot(c, 0) = "templateName" Then
                CSVText = CSVText & aFieldsRoot(c, 1) & ","
                First = False
                Exit For
            End If
        Next

        For d = 0 To UBound(aFields) - 1
            If aFields(d, 3) <> "" Then
                If aFields(d, 1).Contains(",") Then
                    CSVText = CSVText & cText & aFields(d, 1) & cText & ","
                Else
                    CSVText = CSVText & aFields(d, 1) & ","
                End If
            End If
        Next

        'CHANGE LAST ROW CHARACTER FROM , TO BLANK
        CSVText = Mid(CSVText, 1, Len(CSVText) - 1) & vbNewLine
        My.Computer.FileSystem.WriteAllText(CSVName, CSVText, False)
        Return vbTrue
    End Function
    Public Function CheckDirectory(ByVal cFolder As String) As String
        ' Create the folder if it dosent exist ...
        If My.Computer.FileSystem.DirectoryExists(cFolder) = False Then
            My.Computer.FileSystem.CreateDirectory(cFolder)
        End If
        Return vbTrue
    End Function
    Public Function ReplaceCharctersXML(ByVal cValue As String)
        cValue = Replace(cValue, "&", "&amp;")
        cValue = Replace(cValue, "'", "&apos;")
        cValue = Replace(cValue, "<", "&lt;")
        cValue = Replace(cValue, ">", "&gt;")
        Return cValue
    End Function
    Public Function RandomString(ByVal cb As Integer) As String
        Dim cc As Long
        Dim randString As String = ""

        Dim ssValidCharacters As String ' all caracters you want to use '
        Randomize()
        ssValidCharacters = ""
        ssValidCharacters = "abcdefghijklmnopqrstuvwxyz"
        ssValidCharacters &= UCase(ssValidCharacters) & "0123456789"

        For cc = 1 To cb
            randString = randString & Mid(ssValidCharacters, CInt(Int((Rnd() * Len(ssValidCharacters)) + 1)), 1)
        Next
        Return randString
    End Function
    Public Function WriteLogFile(ByRef PDFInformation As Array)
        Dim LogLocation As String = System.AppDomain.CurrentDomain.BaseDirectory & "LogFile_" & DateTime.Today.ToString("dd-MMM-yyyy") & ".csv"
        Dim LogFile As System.IO.StreamWriter
        Dim cTextString As String
        Dim n As Integer
        Dim m As Integer

        Do
            cTextString = ""
            Try
                If Not System.IO.File.Exists(LogLocation) Then
                    ' Create the file and start adding onto it.
                    LogFile = System.IO.File.CreateText(LogLocation)
                    For n = 0 To UBound(PDFInformation) - 1
                        cTextString = cTextString + Chr(34) + PDFInformation(n, 0) + Chr(34) + ","
                    Next
                    cTextString = Mid(cTextString, 1, Len(cTextString) - 1)
                    LogFile.WriteLine(cTextString)
                Else
                    LogFile = System.IO.File.AppendText(LogLocation)
                End If

                cTextString = ""
                For m = 0 To UBound(PDFInformation) - 1
                    cTextString = cTextString + Chr(34) + PDFInformation(m, 1) + Chr(34) + ","
                Next
                cTextString = Mid(cTextString, 1, Len(cTextString) - 1)
                LogFile.WriteLine(cTextString)
                LogFile.Close()

            Catch Ex As System.IO.IOException

                LogLocation = System.AppDomain.CurrentDomain.BaseDirectory & "LogFile_Log_was_in_use" & DateTime.Today.ToString("dd-MMM-yyyy") & ".csv"
                Continue Do

            End Try
            Exit Do
        Loop
        Return vbTrue
    End Function

End Module
