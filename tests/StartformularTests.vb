''' <summary>
''' These tests hand-write small PDFs, run the form's page counting, duplex reordering, encryption
''' and decryption on them, and check the outcome by asking qpdf for each page's "Seite N" text in
''' page order. All files go into one shared folder under the temp folder and are never removed, so
''' a repeated name simply overwrites. The qpdf program must be on the PATH. Password dialogs are
''' answered by a timer armed before the blocking call. The debug flag is module-wide and is
''' switched back off in a Finally.
''' </summary>
Public Class StartformularTests

    ''' <summary>
    ''' CreateDirectory also returns an existing folder, so every run and every test reuses the same
    ''' folder.
    ''' </summary>
    Private Shared ReadOnly strFolder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "fennerio-tests")).FullName

    ''' <summary>
    ''' Writes a PDF whose pages show "Seite N"; with bolBlankLast the last page has no content stream.
    ''' It has no xref table, so qpdf rebuilds it and answers with warnings only (exit code 3).
    ''' </summary>
    Private Shared Function makePdf(strName As String, intPages As Integer, Optional bolBlankLast As Boolean = False) As String
        Dim strFile As String = IO.Path.Combine(strFolder, strName)
        Dim strObjects As String = ""
        Dim strKids As String = ""
        For intPage As Integer = 1 To intPages
            ' Page N is object 10+2N and its content stream is 11+2N. For 3 pages that gives pages
            ' 12, 14, 16 and streams 13, 15, 17, so the trailer's Size of 12+2*3 = 18 is one past
            ' the highest object.
            strKids &= (10 + 2 * intPage) & " 0 R "
            If bolBlankLast And intPage = intPages Then
                ' With no /Contents this page carries no "Seite" text, so pageOrder never lists
                ' it.
                strObjects &= (10 + 2 * intPage) & " 0 obj << /Type /Page /Parent 2 0 R >> endobj" & vbLf
            Else
                ' The text is plain ASCII, so its character count equals the byte count that
                ' /Length needs.
                Dim strContent As String = "BT /F1 24 Tf 20 100 Td (Seite " & intPage & ") Tj ET"
                strObjects &= (10 + 2 * intPage) & " 0 obj << /Type /Page /Parent 2 0 R /Contents " & (11 + 2 * intPage) & " 0 R >> endobj" & vbLf &
                    (11 + 2 * intPage) & " 0 obj << /Length " & strContent.Length & " >> stream" & vbLf & strContent & vbLf & "endstream endobj" & vbLf
            End If
        Next
        IO.File.WriteAllText(strFile, "%PDF-1.4" & vbLf & "1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf &
            "2 0 obj << /Type /Pages /MediaBox [0 0 200 200] /Kids [" & strKids & "] /Count " & intPages & " >> endobj" & vbLf &
            strObjects & "trailer << /Size " & (12 + 2 * intPages) & " /Root 1 0 R >>" & vbLf & "%%EOF" & vbLf)
        Return strFile
    End Function

    ''' <summary>
    ''' The numbers that the pages of the file show, in their order, read from qpdf's uncompressed QDF form.
    ''' </summary>
    Private Shared Function pageOrder(strFile As String) As String
        ' The trailing "-" makes qpdf write the QDF form to standard output, which is read below.
        Dim psiQpdf As New ProcessStartInfo("qpdf", "--qdf """ & strFile & """ -")
        psiQpdf.UseShellExecute = False
        psiQpdf.RedirectStandardOutput = True
        Using prcQpdf As Process = Process.Start(psiQpdf)
            Dim strQdf As String = prcQpdf.StandardOutput.ReadToEnd()
            ' Each match yields one page number, so eight text pages give e.g. "4,1,2,3,8,5,6,7".
            Return String.Join(",", From m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(strQdf, "Seite (\d+)") Select m.Groups(1).Value)
        End Using
    End Function

    <Theory>
    <InlineData(8, False, 0, "4,1,2,3,8,5,6,7")>
    <InlineData(9, True, 1, "4,1,2,3,8,5,6,7,9")>
    Public Sub ReordersTheBlocksOf4AndKeepsATrailingBlankPageLast(intPages As Integer, bolBlankLast As Boolean, intBlank As Integer, strCode As String)
        Dim frm As New Startformular
        Dim strInput As String = makePdf("Brief 4 Seiten.pdf", intPages, bolBlankLast)
        Dim strOutput As String = IO.Path.Combine(strFolder, "Duplexdruck optimiert - Brief 4 Seiten.pdf")
        Dim intError As Integer

        ' The second case expects intError to come back as 1, matching the single blank page.
        Assert.Equal(intPages, frm.extractPageNumber(strInput, intError))
        Assert.Equal(intBlank, intError)
        ' Each block of four a,b,c,d becomes d,a,b,c. With 9 pages, page 9 stays at the end:
        ' "4,1,2,3,8,5,6,7,9".
        Assert.Equal(strCode, frm.getDuplexOrderString(intError, 4, intPages))
        Assert.True(frm.fReorderFile(strInput, strOutput, strCode))

        ' Both cases expect the same string, because the blank page 9 shows no number.
        Assert.Equal("4,1,2,3,8,5,6,7", pageOrder(strOutput))
        Assert.Equal(intPages, frm.extractPageNumber(strOutput, intError))
        Assert.Equal(intBlank, intError)
    End Sub

    <Fact>
    Public Sub DecryptsOnlyWithTheRightPasswordWhatItEncrypted()
        Dim frm As New Startformular
        Dim strPlain As String = makePdf("Geheim 4 Seiten.pdf", 4)
        Dim strEncrypted As String = strPlain & "_tmp"
        Dim strDecrypted As String = strPlain & "_reorder_tmp"
        Dim intError As Integer

        Assert.True(frm.fEncryptFile(strPlain, strEncrypted, "geheim wort"))
        ' Without a password the encrypted copy is expected to count as -1 pages.
        Assert.Equal(-1, frm.extractPageNumber(strEncrypted, intError))
        Assert.False(frm.fDecryptFile(strEncrypted, strDecrypted, "falsch"))
        Assert.True(frm.fDecryptFile(strEncrypted, strDecrypted, "geheim wort"))
        ' The right password must restore the pages in their original order.
        Assert.Equal("1,2,3,4", pageOrder(strDecrypted))
    End Sub

    ''' <summary>
    ''' Enters strPassword in the password dialog as soon as it opens.
    ''' </summary>
    Private Shared Sub answerPassword(strPassword As String)
        ' A Forms timer ticks only while a message loop runs, such as the loop of a modal dialog.
        Dim tmrAnswer As New Timer With {.Interval = 200}
        AddHandler tmrAnswer.Tick, Sub()
                                       For Each frmOpen As Form In Application.OpenForms
                                           If frmOpen.Text = "Dokumentenpasswort eingeben" Then
                                               ' The timer is stopped first so that a later tick
                                               ' cannot answer a second time.
                                               tmrAnswer.Stop()
                                               For Each txtBox As TextBox In frmOpen.Controls.OfType(Of TextBox)()
                                                   txtBox.Text = strPassword
                                               Next
                                               ' This relies on the dialog having an AcceptButton
                                               ' set.
                                               frmOpen.AcceptButton.PerformClick()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
        tmrAnswer.Start()
    End Sub

    <Theory>
    <InlineData(6, False)>
    <InlineData(4, True)>
    Public Sub LeavesNoDecryptedCopyWhenItStopsAtThePageCountOrTheReordering(intPages As Integer, bolOutputBlocked As Boolean)
        Dim frm As New Startformular
        Dim strPlain As String = makePdf("Abbruch.pdf", intPages)
        ' The 6-page case exercises the page-count stop and the 4-page case the reordering stop.
        ' Both names end in "4 Seiten.pdf".
        Dim strInput As String = IO.Path.Combine(strFolder, "Abbruch " & intPages & " 4 Seiten.pdf")
        Dim strOutput As String = IO.Path.Combine(strFolder, "Duplexdruck optimiert - " & IO.Path.GetFileName(strInput))
        Assert.True(frm.fEncryptFile(strPlain, strInput, "pw"))
        ' A folder under the output's name makes the reordering fail.
        If bolOutputBlocked Then IO.Directory.CreateDirectory(strOutput)

        ' The answer is armed before the call, because the call blocks while its dialog is open.
        answerPassword("pw")
        Assert.False(frm.fReorderPDFFile(strInput))
        ' Whichever way it stops, no "_reorder_tmp" copy may remain.
        Assert.False(IO.File.Exists(strInput & "_reorder_tmp"))
    End Sub

    <Fact>
    Public Sub CountsNoPagesInAFileThatIsNoPdf()
        Dim strFile As String = IO.Path.Combine(strFolder, "Notiz 4 Seiten.pdf")
        IO.File.WriteAllText(strFile, "kein PDF")

        ' A literal passed ByRef is only a temporary copy, so any error count written back is
        ' discarded.
        Assert.Equal(-1, New Startformular().extractPageNumber(strFile, 0))
    End Sub

    <Fact>
    Public Sub LogsEachQpdfCallInDebugModeUntilTheWindowCloses()
        ' This is the same path that writeLog appends to.
        Dim strLog As String = tmp_folder & "mirarel_logfile.txt"
        Dim frm As New Startformular
        gDebug = True
        Try
            frm.extractPageNumber(makePdf("Log 4 Seiten.pdf", 4), 0)
        Finally
            ' Debug mode is reset even on failure, so later tests write no log.
            gDebug = False
        End Try
        Assert.Contains("--show-pages", IO.File.ReadAllText(strLog))

        ' The form is shown before it is closed, and closing it is expected to delete the log.
        frm.Show()
        frm.Close()
        Assert.False(IO.File.Exists(strLog))
    End Sub

End Class
