''' <summary>
''' Tests the settings window, the tooltip text splitter and e-mail sending against a config.ini
''' placed in the test output folder. The constructor rewrites that file before each test. One test
''' edits and saves settings through the window, and another drives a folder box's leave handler
''' with focus changes and DoEvents. The splitter is checked on fixed strings. The e-mail test
''' starts a minimal local SMTP responder on a background thread and records which command the
''' client sends once STARTTLS is offered.
''' </summary>
Public Class SettingsTests
    ' Where the program's modules and frmConfig look for their settings.
    Private ReadOnly Config As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"

    Public Sub New()
        ' The folder values already end in a backslash. The ToolTipSize section has no box in the
        ' window, so the save test checks that it survives.
        File.WriteAllText(Config, String.Join(vbCrLf, "[Settings]", "cXMLDirectory=/hot\", "cXMLLoadDirectory=/forms\", "cCatalog=Orders",
            "cDocType=Order", "CatalogForImages=Pictures", "DocTypeForImages=Photo", "[ToolTipSize]", "Size=5", ""))
    End Sub

    <Fact>
    Public Sub WindowShowsTheSettingsAndSaveWritesWhatReadsBack()
        Using form As New frmConfig()
            form.Show()
            Assert.Equal({"/hot\", "/forms\", "Orders", "Order", "Pictures", "Photo"},
                         {form.txtXMLDirectory.Text, form.txtXMLLoadDirectory.Text, form.txtCatalog.Text,
                          form.txtDocType.Text, form.txtImageCatalog.Text, form.txtImageDocType.Text})
            ' Loading the boxes must not count as a change, but editing one must.
            Assert.False(form.lChanged)
            form.txtCatalog.Text = "Invoices"
            Assert.True(form.lChanged)

            ' Closes the modal "Information saved..." box.
            Dim closer As New Timer With {.Interval = 200}
            ' A WinForms timer still ticks inside the modal box's message loop, so closing any
            ' form other than the settings window lets PerformClick return.
            AddHandler closer.Tick, Sub()
                                        Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                                        If box IsNot Nothing Then box.Close()
                                    End Sub
            closer.Start()
            form.cmdSave.PerformClick()
            closer.Stop()

            Assert.False(form.lChanged)
            ' Rereading the file shows that an edited value, an unedited folder and another
            ' section all survive the save.
            Dim saved As New Ini(Config)
            Assert.Equal("Invoices", saved.GetValue("Settings", "cCatalog"))
            Assert.Equal("/forms\", saved.GetValue("Settings", "cXMLLoadDirectory"))
            Assert.Equal("5", saved.GetValue("ToolTipSize", "Size"))
        End Using
    End Sub

    <Fact>
    Public Sub LeavingAFolderBoxAddsTheMissingBackslashOnly()
        Using form As New frmConfig()
            form.Show()
            form.txtXMLDirectory.Focus()
            form.txtXMLLoadDirectory.Text = " /forms/new "
            ' Clearing the flag after editing text means only the leave handler can set it again.
            form.lChanged = False
            form.txtXMLLoadDirectory.Focus()
            Application.DoEvents()
            ' The first box already ended in a backslash, so leaving it changes neither its text
            ' nor the flag.
            Assert.Equal("/hot\", form.txtXMLDirectory.Text)
            Assert.False(form.lChanged)
            form.txtCatalog.Focus()
            Application.DoEvents()
            ' The spaces are trimmed and one backslash is added after the forward slash.
            Assert.Equal("/forms/new\", form.txtXMLLoadDirectory.Text)
            Assert.True(form.lChanged)
        End Using
    End Sub

    <Fact>
    Public Sub SplitSizeBreaksAtTheFirstSpaceAfterEachRunOfSize()
        ' Each case fits a run of five characters, the Size the constructor writes: "abcdefgh ij"
        ' has no space until after eight characters, so it breaks there, and "short" has no space
        ' and stays whole.
        Assert.Equal("hello" & vbCrLf & "world" & vbCrLf & "foo", SplitSize("hello world foo"))
        Assert.Equal("abcdefgh" & vbCrLf & "ij", SplitSize("abcdefgh ij"))
        Assert.Equal("short", SplitSize("short"))
    End Sub

    <Fact>
    Public Sub EmailWithSslAsksTheServerForEncryption()
        ' Port 0 takes any free port, which is read back for CreateEmail.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Dim command As String = Nothing
        listener.Start()
        ' A mail server on this machine that offers STARTTLS and notes the command after EHLO.
        Dim server As New Threading.Thread(Sub()
                                               Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                                                   Dim reader As New StreamReader(client.GetStream())
                                                   Dim writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True}
                                                   writer.Write("220 ready" & vbCrLf)
                                                   reader.ReadLine()
                                                   writer.Write("250-localhost" & vbCrLf & "250 STARTTLS" & vbCrLf)
                                                   command = reader.ReadLine()
                                               End Using
                                           End Sub) With {.IsBackground = True}
        server.Start()
        ' The True argument turns on SSL, which is what should make the client ask for STARTTLS.
        CreateEmail("Subject", "Body", "Sender", "from@example.com", "127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port,
                    True, "user", "secret", "to@example.com")
        ' Waits up to ten seconds for the responder to finish before its captured command is read.
        Assert.True(server.Join(10000))
        listener.Stop()
        Assert.Equal("STARTTLS", command)
    End Sub
End Class
