''' <summary>
''' Runs the built converter end to end and tests two of its helpers directly. The end-to-end test
''' builds three folders under a per-instance temporary root: a program folder holding the copied
''' executable, its zip library and a config.ini; an input folder of forms, a PDF and a zip; and a
''' hot folder that already holds a photo.jpg. It runs the program under Mono and checks the XML,
''' CSV and image files it writes, plus the renamed inputs. Dispose removes the whole root, so each
''' test leaves nothing behind.
''' </summary>
Public Class ConversionTests
    Implements IDisposable
    ''' <summary>
    ''' The "N" GUID format gives 32 hex digits with no hyphens, so each instance gets its own
    ''' folder.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "CreateXML" & System.Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The check is needed because a test may fail before creating Root, and Directory.Delete
        ' throws on a missing folder.
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub

    <Fact>
    Public Sub RunWithoutArgumentsConvertsEachFormIntoTheHotFolder()
        Dim app As String = Path.Combine(Root, "app"), nf As String = Path.Combine(Root, "in"), hot As String = Path.Combine(Root, "hot")
        Directory.CreateDirectory(Path.Combine(nf, "SALES"))
        Directory.CreateDirectory(app)
        Directory.CreateDirectory(hot)
        For Each built As String In {"CreateXML.exe", "DotNetZip.dll"}
            ' The program runs from app as its working directory, so the exe and the library must
            ' sit there beside config.ini.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, built), Path.Combine(app, built))
        Next
        ' Both folder paths end in "/", which the hot-folder paths asserted below repeat. The
        ' ampersand in cCatalog checks escaping. The section named after the form's relative path
        ' sends its output into hot/Sales.
        File.WriteAllText(Path.Combine(app, "config.ini"), String.Join(vbCrLf,
            "[Settings]", "cXMLDirectory=" & hot & "/", "cXMLLoadDirectory=" & nf & "/", "cCatalog=Orders & Co", "cDocType=Order",
            "CatalogForImages=Pictures", "DocTypeForImages=Photo", "[SALES/ORDER1.XML]", "FolderName=Sales", ""))
        ' The name and number give the output name Order_42. The comma and the escaped characters
        ' are read back in the CSV and XML checks.
        File.WriteAllText(Path.Combine(nf, "SALES", "ORDER1.XML"),
            "<root><name>Order</name><number>42</number><templateId>7</templateId><templateName>Order form</templateName>" &
            "<values><value>Smith, John</value><fieldName>Customer</fieldName></values>" &
            "<values><value>Tom &amp; Jerry's &lt;shop&gt;</value><fieldName>Shop</fieldName></values></root>")
        ' TOP.XML is converted first, and its root fields outnumber ORDER1's.
        File.WriteAllText(Path.Combine(nf, "TOP.XML"), "<root><name>Top</name><submitterEmail>a@b.c</submitterEmail><customerNumber>9</customerNumber>" &
            "<templateName>T</templateName><customerName>Ann</customerName><values><value>x</value><fieldName>F</fieldName></values></root>")
        ' A PDF with the same base name as the form becomes its electronicFile.
        File.WriteAllText(Path.Combine(nf, "SALES", "ORDER1.pdf"), "pdf")
        Using zip As New Ionic.Zip.ZipFile()
            ' photo.jpg clashes with the file written to hot below, while plan.png does not.
            zip.AddEntry("photo.jpg", "new photo")
            zip.AddEntry("plan.png", "plan")
            zip.Save(Path.Combine(nf, "SALES", "ORDER1.zip"))
        End Using
        File.WriteAllText(Path.Combine(hot, "photo.jpg"), "old photo")

        Dim start As New Diagnostics.ProcessStartInfo("mono", "CreateXML.exe") With {.WorkingDirectory = app, .UseShellExecute = False}
        ' MONO_IOMAP=all makes Mono ignore case and map backslashes in paths, so SALES and Sales
        ' resolve alike.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using run As Diagnostics.Process = Diagnostics.Process.Start(start)
            ' Fails if the program is still running after 60 seconds.
            Assert.True(run.WaitForExit(60000))
        End Using

        Dim order As String = File.ReadAllText(Path.Combine(hot, "Sales", "Order_42.xml"))
        Assert.Contains("<electronicFile>" & Path.Combine(nf, "SALES", "ORDER1.pdf") & "</electronicFile>", order)
        Assert.Contains("<catalog documentType=""Order"">Orders &amp; Co</catalog>", order)
        ' The apostrophe comes out as &apos;, while the already-escaped & < > stay escaped.
        Assert.Contains("<field name=""Shop"">Tom &amp; Jerry&apos;s &lt;shop&gt;</field>", order)
        Assert.Contains("<field name=""number"">42</field>", order)
        ' TOP.XML's extra root field must not carry over into the next form's output.
        Assert.DoesNotContain("customerName", order)
        ' A value with a comma is quoted, but the others are written unescaped. The CSV lands in
        ' the hot root, while its XML goes to Sales.
        Assert.Equal("$TEMPLATEID,$DOCUMENTNAME,Customer,Shop" & vbCrLf & "7,Order form,""Smith, John"",Tom & Jerry's <shop>" & vbCrLf,
                     File.ReadAllText(Path.Combine(hot, "Order_42-csv.csv")))
        Assert.Contains("<electronicFile>" & hot & "/Order_42-csv.csv</electronicFile>", File.ReadAllText(Path.Combine(hot, "Sales", "Order_42-csv.xml")))
        Assert.Equal("old photo", File.ReadAllText(Path.Combine(hot, "photo.jpg")))
        ' The clashing photo gets 0001 added before its extension, and the old photo is untouched.
        Assert.Equal("new photo", File.ReadAllText(Path.Combine(hot, "photo0001.jpg")))
        Assert.Equal("plan", File.ReadAllText(Path.Combine(hot, "plan.png")))
        Dim photo As String = File.ReadAllText(Path.Combine(hot, "Sales", "photo0001.xml"))
        Assert.Contains("<electronicFile>" & hot & "/photo0001.jpg</electronicFile>", photo)
        Assert.Contains("<catalog documentType=""Photo"">Pictures</catalog>", photo)
        Assert.True(File.Exists(Path.Combine(hot, "Sales", "plan.xml")))
        ' TOP.XML has no section in config.ini, so its output stays in the hot root.
        Assert.Contains("<field name=""F"">x</field>", File.ReadAllText(Path.Combine(hot, "Top.xml")))
        Assert.True(File.Exists(Path.Combine(nf, "SALES", "ORDER1.XML.imported")))
        Assert.True(File.Exists(Path.Combine(nf, "TOP.XML.imported")))
        ' Each converted form is renamed with .imported rather than copied.
        Assert.False(File.Exists(Path.Combine(nf, "TOP.XML")))
    End Sub

    <Fact>
    Public Sub IniReaderKeepsSectionsAndKeysInAnyCaseAndSkipsCommentsAndShortLines()
        Directory.CreateDirectory(Root)
        Dim file As String = Path.Combine(Root, "test.ini")
        ' "Lone" sits before any section. The quote and REM lines are comments. "a=" is too short
        ' to keep, unlike "Empty=". "Url=a=b " splits at the first "=" and loses its trailing
        ' space.
        IO.File.WriteAllText(file, String.Join(vbCrLf, "Lone=before", "[Settings]", "' cCatalog=quoted", "REM cDocType=remark",
            "a=", "Empty=", "Url=a=b ", "[sales/order1.xml]", "FolderName=Sales", ""))
        Dim ini As New Ini(file)
        Assert.Equal("a=b", ini.GetValue("SETTINGS", "url"))
        Assert.Equal("", ini.GetValue("settings", "EMPTY"))
        Assert.Equal("Sales", ini.GetValue("SALES/ORDER1.XML", "foldername"))
        ' "a=" yields Nothing while "Empty=" yields an empty string.
        Assert.Null(ini.GetValue("Settings", "a"))
        Assert.Null(ini.GetValue("Settings", "' cCatalog"))
        Assert.Null(ini.GetValue("Settings", "REM cDocType"))
        Assert.Null(ini.GetValue("Settings", "Lone"))
        Assert.Null(ini.GetValue("Missing", "Url"))
    End Sub

    <Fact>
    Public Sub FileSearchFindsMatchingFilesInEverySubFolder()
        Directory.CreateDirectory(Path.Combine(Root, "a", "b"))
        File.WriteAllText(Path.Combine(Root, "TOP.XML"), "")
        File.WriteAllText(Path.Combine(Root, "a", "b", "DEEP.XML"), "")
        File.WriteAllText(Path.Combine(Root, "a", "DEEP.pdf"), "")
        Dim found As List(Of String) = FileHelper.GetFilesRecursive(Root, "*.XML")
        ' The sort is needed because the search order is not fixed. The PDF shows that the pattern
        ' filters by extension.
        found.Sort()
        Assert.Equal({Path.Combine(Root, "a", "b", "DEEP.XML"), Path.Combine(Root, "TOP.XML")}, found)
    End Sub
End Class
