''' <summary>
''' Lets the user view and edit six values in the Settings section of config.ini, kept in the
''' application's base directory, and acts as the program's entry point for that purpose only when
''' it is started with command-line arguments. Load fills the text boxes from the shared GetINI
''' reader, then builds tooltips from those values. The TextChanged and LostFocus handlers and the
''' two folder buttons set lChanged when a field drifts from the stored value or is rewritten. Save
''' writes all six fields and clears lChanged, and Close asks for confirmation only while lChanged
''' is True.
''' </summary>
Public Class frmConfig

    ''' <summary>
    ''' With no arguments the form closes, the XML parsing routine runs instead, and End stops the
    ''' process, so nothing below is reached. The text boxes fill after the field initializers have
    ''' built GetINI, so each TextChanged handler sees its stored value and lChanged stays False.
    ''' </summary>
    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If My.Application.CommandLineArgs.Count = 0 Then
            Me.Close()
            ParsingUsingXmlTextReader.Main()
            End
        End If
        txtXMLDirectory.Text = GetINI.GetValue("Settings", "cXMLDirectory")
        txtXMLLoadDirectory.Text = GetINI.GetValue("Settings", "cXMLLoadDirectory")
        txtCatalog.Text = GetINI.GetValue("Settings", "cCatalog")
        txtDocType.Text = GetINI.GetValue("Settings", "cDocType")
        txtImageCatalog.Text = GetINI.GetValue("Settings", "CatalogForImages")
        txtImageDocType.Text = GetINI.GetValue("Settings", "DocTypeForImages")
        ' Tooltips are built after loading so they show the stored values; they are not rebuilt
        ' when the text changes later.
        Call BuildToolTips()
    End Sub

#Region "cmdSave_Click"
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' A fresh Ini object on the same path is used for writing, separate from the GetINI field
        ' the TextChanged handlers compare against.
        Dim fl As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"
        Dim GetINI As New Ini(fl)

        GetINI.SetValue("Settings", "cXMLDirectory", txtXMLDirectory.Text, True)
        GetINI.SetValue("Settings", "cXMLLoadDirectory", txtXMLLoadDirectory.Text, True)
        GetINI.SetValue("Settings", "cCatalog", txtCatalog.Text, True)
        GetINI.SetValue("Settings", "cDocType", txtDocType.Text, True)
        GetINI.SetValue("Settings", "CatalogForImages", txtImageCatalog.Text, True)
        GetINI.SetValue("Settings", "DocTypeForImages", txtImageDocType.Text, True)
        MsgBox("Information saved...")
        ' Saving is the only place lChanged goes back to False.
        lChanged = False
    End Sub
#End Region

#Region "btnDirectory_Click"
    Private Sub btnDirectory_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirectory.Click
        Try
            With FolderBrowserDialog1
                ' FolderBrowserDialog1 is shared with the load-directory button, so Reset clears
                ' whatever that button left in it.
                .Reset()
                .Description = "Location of Content Central HotFolder"
                .ShowNewFolderButton = False
                .SelectedPath = txtXMLDirectory.Text

                Dim DialogResult As String
                ' The loop runs once whichever way the dialog closes; only OK changes the text.
                Do While True
                    DialogResult = .ShowDialog()
                    If DialogResult = vbOK Then
                        ' SelectedPath has no trailing backslash, so one is added, e.g. "C:\Hot"
                        ' becomes "C:\Hot\", matching what the LostFocus handler enforces.
                        txtXMLDirectory.Text = .SelectedPath & "\"
                        lChanged = True
                        Exit Do
                    End If
                    Exit Do
                Loop
                .Dispose()
            End With

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "btnClose_Click"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' With unsaved changes, Yes closes the form and No leaves it open; with none, the form
        ' closes and End ends the process at once.
        If lChanged Then
            If MessageBox.Show("Changes have not been saved. " & vbCrLf & _
                               "Do you still want to exit?", _
                               "Warning..", MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            Else
                Exit Sub
            End If
        Else
            Me.Close()
            End
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Each tooltip puts the field's current value on the first line, followed by the help text
    ''' passed through SplitSize.
    ''' </summary>
    Private Sub BuildToolTips()
        ccToolTip.IsBalloon = True
        ccToolTip.ShowAlways = True

        ccToolTip.SetToolTip(txtXMLDirectory, _
                             txtXMLDirectory.Text & vbCrLf & SplitSize("Location of Content Central's HotFolder."))

        ccToolTip.SetToolTip(txtXMLLoadDirectory, _
                             txtXMLLoadDirectory.Text & vbCrLf & SplitSize("Location of where Natural Forms OutPut folder."))

        ccToolTip.SetToolTip(txtCatalog, _
                             txtCatalog.Text & vbCrLf & SplitSize("What is the Content Central Catalog Name to use."))

        ccToolTip.SetToolTip(txtDocType, _
                             txtDocType.Text & vbCrLf & SplitSize("What is the Content Central DocType Name to use."))

        ccToolTip.SetToolTip(txtImageCatalog, _
                             txtImageCatalog.Text & vbCrLf & SplitSize("What is the Content Central Catalog Name to use for images."))

        ccToolTip.SetToolTip(txtImageDocType, _
                             txtImageDocType.Text & vbCrLf & SplitSize("What is the Content Central DocType Name to use for images."))

    End Sub

#Region "btnXMLLoadDirectory_Click"
    Private Sub btnXMLLoadDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXMLLoadDirectory.Click
        Try
            With FolderBrowserDialog1
                .Reset()
                .Description = "Location of Natural Forms OutPut"
                .ShowNewFolderButton = False
                .SelectedPath = txtXMLLoadDirectory.Text

                Dim DialogResult As String
                Do While True
                    DialogResult = .ShowDialog()
                    If DialogResult = vbOK Then
                        txtXMLLoadDirectory.Text = .SelectedPath & "\"
                        lChanged = True
                        Exit Do
                    End If
                    Exit Do
                Loop
                .Dispose()
            End With

        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub txtXMLDirectory_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXMLDirectory.LostFocus
        ' The text is left alone when it is blank or already ends in a backslash, spaces aside;
        ' otherwise it is trimmed and a backslash is added, e.g. "C:\Out" (last "\" at 3, length 6)
        ' becomes "C:\Out\".
        If InStrRev(LTrim(RTrim(txtXMLDirectory.Text)), "\") = Len(LTrim(RTrim(txtXMLDirectory.Text))) Then
        Else
            txtXMLDirectory.Text = LTrim(RTrim(txtXMLDirectory.Text)) & "\"
            lChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Each TextChanged handler sets lChanged only when the text differs from the value in the INI
    ''' file. It never clears the flag, so typing a value and then restoring it still counts as a
    ''' change.
    ''' </summary>
    Private Sub txtXMLDirectory_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXMLDirectory.TextChanged
        If Not txtXMLDirectory.Text = GetINI.GetValue("Settings", "cXMLDirectory") Then
            lChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rule as the XML directory handler above: trimmed text is left unchanged if it
    ''' is blank or already ends in a backslash, and otherwise gets one appended.
    ''' </summary>
    Private Sub txtXMLLoadDirectory_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXMLLoadDirectory.LostFocus
        If InStrRev(LTrim(RTrim(txtXMLLoadDirectory.Text)), "\") = Len(LTrim(RTrim(txtXMLLoadDirectory.Text))) Then
        Else
            txtXMLLoadDirectory.Text = LTrim(RTrim(txtXMLLoadDirectory.Text)) & "\"
            lChanged = True
        End If
    End Sub

    Private Sub txtXMLLoadDirectory_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXMLLoadDirectory.TextChanged
        If Not txtXMLLoadDirectory.Text = GetINI.GetValue("Settings", "cXMLLoadDirectory") Then
            lChanged = True
        End If
    End Sub

    Private Sub txtCatalog_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCatalog.TextChanged
        If Not txtCatalog.Text = GetINI.GetValue("Settings", "cCatalog") Then
            lChanged = True
        End If
    End Sub

    Private Sub txtDocType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDocType.TextChanged
        If Not txtDocType.Text = GetINI.GetValue("Settings", "cDocType") Then
            lChanged = True
        End If
    End Sub

    Private Sub txtImageCatalog_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageCatalog.TextChanged
        If Not txtImageCatalog.Text = GetINI.GetValue("Settings", "CatalogForImages") Then
            lChanged = True
        End If
    End Sub

    Private Sub txtImageDocType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageDocType.TextChanged
        If Not txtImageDocType.Text = GetINI.GetValue("Settings", "DocTypeForImages") Then
            lChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Public and set by every edit path in this form, and checked by btnClose_Click before
    ''' closing.
    ''' </summary>
    Public lChanged As Boolean = False
    Private Fl As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"
    ''' <summary>
    ''' Built from Fl during field initialization, before Load runs, so the Load and TextChanged
    ''' handlers can read from it right away.
    ''' </summary>
    Private GetINI As New Ini(Fl)

End Class
