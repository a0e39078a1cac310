' Stand-in for Windows' HTML Help (HtmlHelp of hhctrl.ocx), which can't be had here. It opens the
' help file in xchm, Debian's CHM viewer.
Module HtmlHelpViewer
    ''' <summary>
    ''' Looks for the bare file name in the current folder, then beside the program, since Dir1
    ''' moves the current folder. Returns non-zero once the viewer is started, and 0 when the file
    ''' isn't found or the viewer can't start.
    ''' </summary>
    Function HtmlHelp(ByVal CallerWindow As Integer, ByVal HelpFile As String, ByVal Command As Integer, ByVal Data As Integer) As Integer
        Dim found As String = IO.Path.GetFullPath(HelpFile)
        If Not IO.File.Exists(found) Then found = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, HelpFile)
        If Not IO.File.Exists(found) Then Return 0
        Try
            Process.Start("xchm", """" & found & """")
            Return 1
        Catch ex As ComponentModel.Win32Exception
            Return 0
        End Try
    End Function
End Module
