Public Class SettingsTests
    ' Where the program's modules and frmConfig look for their settings.
    Private ReadOnly Config As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"

    Public Sub New()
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
            Assert.False(form.lChanged)
            form.txtCatalog.Text = "Invoices"
            Assert.True(form.lChanged)

            ' Closes the modal "Information saved..." box.
            Dim closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                                        If box IsNot Nothing Then box.Close()
                                    End Sub
            closer.Start()
            form.cmdSave.PerformClick()
            closer.Stop()

            Assert.False(form.lChanged)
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
            form.lChanged = False
            form.txtXMLLoadDirectory.Focus()
            Application.DoEvents()
            Assert.Equal("/hot\", form.txtXMLDirectory.Text)
            Assert.False(form.lChanged)
            form.txtCatalog.Focus()
            Application.DoEvents()
            Assert.Equal("/forms/new\", form.txtXMLLoadDirectory.Text)
            Assert.True(form.lChanged)
        End Using
    End Sub

    <Fact>
    Public Sub SplitSizeBreaksAtTheFirstSpaceAfterEachRunOfSize()
        Assert.Equal("hello" & vbCrLf & "world" & vbCrLf & "foo", SplitSize("hello world foo"))
        Assert.Equal("abcdefgh" & vbCrLf & "ij", SplitSize("abcdefgh ij"))
        Assert.Equal("short", SplitSize("short"))
    End Sub
End Class
