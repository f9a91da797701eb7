Module file_functions

    Public gDebug As Boolean = False
    Public tmp_folder As String = IO.Path.GetTempPath

    ''' <summary>
    ''' The program's own folder, ending in a path separator.
    ''' </summary>
    Public Function path() As String
        path = AppDomain.CurrentDomain.BaseDirectory
        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then path = path & IO.Path.DirectorySeparatorChar
    End Function

    Public Sub fKill(ByVal strFile As String)
        If IO.File.Exists(strFile) Then IO.File.Delete(strFile)
    End Sub

    ''' <summary>
    ''' Copies the file, overwriting the target. Returns False where copying fails.
    ''' </summary>
    Public Function fileCopy(ByVal strSource As String, ByVal strTarget As String) As Boolean
        fileCopy = False
        Try
            IO.File.Copy(strSource, strTarget, True)
        Catch ex As Exception
            Exit Function
        End Try
        fileCopy = True
    End Function

    Public Function Nz(ByVal value As Object, ByVal valueIfNull As Object) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return valueIfNull
        Return value
    End Function

    ''' <summary>
    ''' Opens a file or folder with the desktop's opener. Mono 6.8 does not hand it on to xdg-open itself.
    ''' </summary>
    Public Sub openFile(ByVal strFile As String)
        Try
            Process.Start(strFile)
        Catch ex As System.ComponentModel.Win32Exception
            Process.Start("xdg-open", """" & strFile & """")
        End Try
    End Sub

    ''' <summary>
    ''' Appends a line to the log file in the temp folder while debug mode is on.
    ''' </summary>
    Public Sub writeLog(ByVal strText As String)
        If gDebug Then IO.File.AppendAllText(tmp_folder & "mirarel_logfile.txt", strText & vbNewLine)
    End Sub

End Module
