''' <summary>
''' Reorders the pages of a PDF for duplex printing by running the external qpdf tool, one command
''' line per step. A button picks a file. fReorderPDFFile then checks its name and makes a working
''' copy, decrypted by qpdf when a password is typed and plainly copied otherwise. It counts pages
''' with extractPageNumber, builds a page list with getDuplexOrderString, hands that list to
''' fReorderFile and can encrypt the result again. Every qpdf call goes through fRunQpdf, which
''' blocks the UI thread until qpdf exits. Label4 shows both progress messages and, through Timer1,
''' the clock, so the timer overwrites a status on its next tick.
''' </summary>
Public Class Startformular

    ''' <summary>
    ''' Subfolder bin of the folder returned by file_functions.path(); qpdf.exe is expected there.
    ''' </summary>
    Private bin As String = file_functions.path() & "bin\"
    ''' <summary>
    ''' Ends with a space so it can be put straight before the arguments in the log line; fRunQpdf
    ''' trims it before starting the process.
    ''' </summary>
    Private qpdf As String = bin & "qpdf.exe "
    ''' <summary>
    ''' A single double-quote character, wrapped around paths and passwords so that spaces survive
    ''' on the qpdf command line.
    ''' </summary>
    Private Const CITE As String = """"
    ''' <summary>
    ''' Page count from the last extractPageNumber call; -1 means not yet counted or qpdf failed.
    ''' </summary>
    Private intTotalPages As Integer = -1

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dlgFileOpen As New OpenFileDialog
        dlgFileOpen.Filter = "PDF-Dokument |*.pdf"
        dlgFileOpen.Title = "Bitte wählen Sie ein PDF Dokument aus"
        If dlgFileOpen.ShowDialog() = DialogResult.OK Then
            fReorderPDFFile(dlgFileOpen.FileName)
        End If
    End Sub

    Private Sub Startformular_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim debugFile As String = file_functions.path() & "debug.txt"
        ' Debug mode is switched on only by the presence of debug.txt in that folder; its content
        ' is not read.
        If System.IO.File.Exists(debugFile) Then
            gDebug = True
            writeLog(DateTime.Now & " -------------------------------------------------")
            Call openFile(tmp_folder)
        End If
    End Sub

    Private Sub Startformular_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        fKill(System.IO.Path.GetTempPath & "mirarel_logfile.txt")
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Label4.Text = Date.Now.ToString()
    End Sub

    ''' <summary>
    ''' Error messages turn red and hide PictureBox2, which fReorderPDFFile shows while working;
    ''' normal messages leave PictureBox2 as it is.
    ''' </summary>
    Sub setInfoLabel(strText As String, Optional bolError As Boolean = False)
        If bolError Then
            Label4.ForeColor = Color.Red
            PictureBox2.Visible = False
        Else
            Label4.ForeColor = Color.Black
        End If
        Label4.Text = strText
    End Sub

    Public Function fReorderPDFFile(ByVal strInputFile As String)
        Dim intPages, intPagesToSort, intError As Integer
        Dim strOrderedPDFFile, strOutOfOrderPDFFile, strPassword As String
        strPassword = ""
        intPages = -1
        fReorderPDFFile = False
        Call setInfoLabel("")

        ' Only names ending in lower-case .pdf that contain "4 Seiten" and not "Duplexdruck" pass.
        ' The last test rejects files this method wrote itself, since their names start with
        ' "Duplexdruck optimiert - ".
        If Len(Nz(strInputFile, "")) = 0 Or Strings.Right(Nz(strInputFile, ""), 4) <> ".pdf" Or InStr(strInputFile, "Duplexdruck") > 0 Or InStr(strInputFile, "4 Seiten") = 0 Then
            MsgBox("Keine gültige PDF-Datei, kein 4-Seitiges Dokument oder bereits für den Duplexdruck optimiert!")
            Call setInfoLabel("Abbruch, ungültige Datei!", True)
            Exit Function
        End If

        ' Cancel and an empty answer both give an empty string, and both mean no password.
        strPassword = InputBox("Wenn Sie ein Dokumentenpasswort vergeben haben, geben Sie es im Eingabefeld ein." & vbNewLine & "Falls nicht, lassen Sie das Eingabfeld leer und klicken Sie OK oder Abbrechen!" & vbNewLine & vbNewLine & "Datei:" & vbNewLine & IO.Path.GetFileNameWithoutExtension(strInputFile), "Dokumentenpasswort eingeben", "")

        ' All qpdf work runs on this sibling copy, so the input file is only read.
        strOutOfOrderPDFFile = strInputFile & "_reorder_tmp"

        PictureBox2.Visible = True

        If strPassword <> "" Then
            Call setInfoLabel("Datei wird entschlüsselt...")
            ' Lets the label repaint before the blocking qpdf call.
            Application.DoEvents()
            If fDecryptFile(strInputFile, strOutOfOrderPDFFile, strPassword) = False Then
                Call setInfoLabel("Fehler beim Entschlüssseln des PDF-Dokumentes." & vbNewLine & "Haben Sie das korrekte Dokumentenpasswort eingetragen?", True)
                Exit Function
            End If
        Else
            If fileCopy(strInputFile, strOutOfOrderPDFFile) = False Then
                Call setInfoLabel("Fehler beim Kopieren des PDF-Dokumentes.", True)
                Exit Function
            End If
        End If

        Call setInfoLabel("Seitenzahl wird ermittelt...")
        ' intError receives the number of trailing pages without content, which are left out of
        ' the sorting.
        intPages = extractPageNumber(strOutOfOrderPDFFile, intError)

        If intPages = -1 Then
            Call setInfoLabel("Beim Analysieren des Dokumentes ist ein Fehler aufgetreten." & vbNewLine & "Haben Sie das korrekte Dokumentenpasswort eingetragen?", True)
            Call fKill(strOutOfOrderPDFFile)
            Exit Function
        Else
            Call setInfoLabel("Seitenzahl: " & intPages)
        End If

        ' Example: 10 pages with the last 2 empty give 8 pages to sort, which passes the check
        ' below.
        intPagesToSort = intPages - intError

        If (intPagesToSort Mod 4) > 0 Then
            Call setInfoLabel("Die Seitenzahl muss durch 4 teilbar sein, die Seitenzahl in diesem Dokument beträgt " & intPagesToSort, True)
            Call fKill(strOutOfOrderPDFFile)
            Exit Function
        End If

        strOrderedPDFFile = IO.Path.Combine(IO.Path.GetDirectoryName(strInputFile), "Duplexdruck optimiert - " & IO.Path.GetFileName(strInputFile))
        ' For the 10-page example this gives "4,1,2,3,8,5,6,7,9,10".
        Dim strSortierungsCode As String = getDuplexOrderString(intError, 4, intPages)

        Call setInfoLabel("Seiten werden neu angeordnet - " & intPagesToSort & " Seite(n)")

        If fReorderFile(strOutOfOrderPDFFile, strOrderedPDFFile, strSortierungsCode) Then
            Call fKill(strOutOfOrderPDFFile)

            ' Re-encryption needs both a password given at the start and CheckBox1; otherwise the
            ' result stays unencrypted.
            If Len(Nz(strPassword, "")) > 0 And CheckBox1.Checked Then
                Call setInfoLabel("Die Datei wird erneut verschlüsselt")
                ' qpdf writes to a separate file, which is then copied over the ordered file and
                ' deleted.
                Dim strOrderedPDFFileTmp As String = strOrderedPDFFile & "_tmp"

                If fEncryptFile(strOrderedPDFFile, strOrderedPDFFileTmp, strPassword) AndAlso fileCopy(strOrderedPDFFileTmp, strOrderedPDFFile) Then
                    Call fKill(strOrderedPDFFileTmp)
                Else
                    Call setInfoLabel("Beim finalen Verschlüsseln ist ein Problem aufgetreten!", True)
                    Exit Function
                End If
            End If
        Else
            Call setInfoLabel("Es ist ein Fehler beim Umsortieren aufgetreten", True)
            Call fKill(strOutOfOrderPDFFile)
            Exit Function
        End If

        Call fKill(strOutOfOrderPDFFile)
        Call setInfoLabel("Fertig!", False)
        PictureBox2.Visible = False

        Call openFile(strOrderedPDFFile)

        fReorderPDFFile = True

    End Function

    ''' <summary>
    ''' Runs qpdf hidden and waits for it; command line and answer go to the log. Exit code 2 is an
    ''' error, 3 means warnings only.
    ''' </summary>
    Private Function fRunQpdf(ByVal strArguments As String, Optional ByRef strOutput As String = "") As Boolean
        ' Trim removes the trailing space that the qpdf field keeps for logging.
        Dim psiQpdf As New ProcessStartInfo(Trim(qpdf), strArguments)
        psiQpdf.UseShellExecute = False
        psiQpdf.CreateNoWindow = True
        psiQpdf.RedirectStandardOutput = True
        psiQpdf.RedirectStandardError = True
        Using prcQpdf As Process = Process.Start(psiQpdf)
            ' Both pipes are read at once, so that a long warning list cannot block qpdf.
            Dim tskErrors As Task(Of String) = prcQpdf.StandardError.ReadToEndAsync()
            strOutput = prcQpdf.StandardOutput.ReadToEnd()
            Dim strErrors As String = tskErrors.Result
            prcQpdf.WaitForExit()
            Call writeLog(qpdf & strArguments & vbNewLine & strOutput & strErrors)
            ' A run with warnings only therefore still lets the caller go on to the next step.
            fRunQpdf = (prcQpdf.ExitCode <> 2)
        End Using
    End Function

    Function fDecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal strPassword As String) As Boolean
        ' The decrypted copy goes to strOutputFile; with a wrong password qpdf exits with an
        ' error, which the caller reports.
        fDecryptFile = fRunQpdf("--password=" & CITE & strPassword & CITE & " --decrypt " & CITE & strInputFile & CITE & " " & CITE & strOutputFile & CITE)
    End Function

    Function fEncryptFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal strPassword As String) As Boolean
        ' The same password is given as user and owner password, with a 256-bit key; "--" ends
        ' qpdf's encryption options.
        fEncryptFile = fRunQpdf("--encrypt " & CITE & strPassword & CITE & " " & CITE & strPassword & CITE & " 256 -- " & CITE & strInputFile & CITE & " " & CITE & strOutputFile & CITE)
    End Function

    ''' <summary>
    ''' Returns the page count, or -1 where qpdf cannot read the file. intError gives the blank pages
    ''' (no content stream) at the end of the document.
    ''' </summary>
    Function extractPageNumber(ByVal strInputFile As String, ByRef intError As Integer) As Integer
        Dim strPages As String = ""
        intError = 0
        ' Reset first so that a failed qpdf run returns -1.
        intTotalPages = -1
        If fRunQpdf("--show-pages " & CITE & strInputFile & CITE, strPages) = False Then Return intTotalPages

        ' Each page is listed as "page N: ..." and followed by its content streams, if it has any.
        intTotalPages = 0
        ' Carriage returns are dropped so that splitting on line feeds works for both line
        ' endings. intError counts the pages since the last indented content-stream line. Pages 1
        ' and 2 with streams and pages 3 and 4 without give 2, while a stream under page 4 would
        ' reset it to 0.
        For Each strLine As String In Split(strPages.Replace(vbCr, ""), vbLf)
            If strLine.StartsWith("page ") Then
                intTotalPages = intTotalPages + 1
                intError = intError + 1
            ElseIf strLine.StartsWith("    ") Then
                intError = 0
            End If
        Next
        Return intTotalPages
    End Function

    ''' <summary>
    ''' Lists the pages in booklet order, block by block (for a block of 4: 4,1,2,3), then the
    ''' intError pages at the end in their own order.
    ''' </summary>
    Function getDuplexOrderString(ByVal intError As Integer, ByVal intBlock As Integer, ByVal intPages As Integer) As String
        Dim lstPages As New List(Of Integer)
        ' Each step covers one block. intPages - intError must be a multiple of intBlock, which
        ' fReorderPDFFile checks, or the last block would name pages past the end.
        For intStart As Integer = 1 To intPages - intError Step intBlock
            ' The last page of the block comes first, then the rest of the block in order.
            lstPages.Add(intStart + intBlock - 1)
            For intPage As Integer = intStart To intStart + intBlock - 2
                lstPages.Add(intPage)
            Next
        Next
        ' Trailing empty pages are appended unsorted; with intError 0 this loop does not run.
        For intPage As Integer = intPages - intError + 1 To intPages
            lstPages.Add(intPage)
        Next
        Return String.Join(",", lstPages)
    End Function

    Function fReorderFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal strCode As String) As Boolean
        ' The input serves both as the base file and as the page source, so document-level data
        ' comes from it while the page order follows strCode.
        fReorderFile = fRunQpdf(CITE & strInputFile & CITE & " --pages " & CITE & strInputFile & CITE & " " & strCode & " -- " & CITE & strOutputFile & CITE)
    End Function

End Class
