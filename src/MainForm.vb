' Uploads a user-chosen set of files to an instrument server's flash over VXI-11 link calls,
' taking the user from finding a server, through linking and building a file list, to saving and
' rebooting. Find Servers fills combSrvrs from findVXIserver; Link opens an interface or
' instrument link, reads the unit's identity reply and sets exactly one of Flash8kFlg or
' Flash9kFlg, which later picks both the size limit and the flash routine. Add File, Add All and
' userlist.txt each put names into lstFiles while HFileCtr and LoadSize track the row count and
' total bytes. Load Flash sends the listed names as one colon-separated, NUL-ended string, after
' which Reboot drops both link ids to -1 and a relink is needed. Timer2 polls whichever links are
' open, and every handler reports through txtResults and txtError.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class MainForm
	Inherits System.Windows.Forms.Form
	
	Dim CmdStr As String
	''' <summary>
	''' Filled with 80 spaces in MainForm_Load and copied into each reply buffer before
	''' findVXIserver, idnReply and device_read, so each of those calls gets an 80-character string
	''' and its reply is read back from that same variable and RTrimmed.
	''' </summary>
	Dim SPACE80S As String
	Dim SPACE20S As String
	Dim OutFlag As Short
	Dim server As String
	''' <summary>
	''' Receives the id from each create_link call on the linking path and is then copied into
	''' budlink or udlink, depending on which kind of link was opened.
	''' </summary>
	Public Linknum As Integer
	''' <summary>
	''' Holds the id of the short-lived link opened for each address probed in cmdLink_Click; each
	''' successful probe link is destroyed before the next address is tried.
	''' </summary>
	Public LinknumI As Integer
	Dim Del As Short
	Dim EnterFlg As Short
	Public activity As Short
	Public Rdg As String
	Public Cmd As String
	''' <summary>
	''' Declared with bounds 0 to 4; oconvIP fills only elements 0 through 3.
	''' </summary>
	Dim ip(4) As Byte
	''' <summary>
	''' Status of the most recent library call; the handlers treat 0 as success and show any other
	''' value in txtError.
	''' </summary>
	Public ErrorCode As Short
	Dim IC As Short
	Dim Icmd As Short
	Public Choice As String
	Public Cmdo As String
	Dim Num_Funct As Short
	Public Item As String
	Dim Changeflg As Short
	Dim Exitcount As Short
	Public Model As String
	
	''' <summary>
	''' Id of the link opened with the interface codes in cmdLink_Click, or -1 when none is open;
	''' every place that destroys it resets it to -1 so no id is closed twice.
	''' </summary>
	Public budlink As Integer
	''' <summary>
	''' Id of the instrument link opened at address 0 when the interface link fails, or -1; Timer2
	''' locks and unlocks it, and device_write/device_read use it for the identity query.
	''' </summary>
	Public udlink As Integer
	Dim AddrMode As Short
	Dim DModeFlg As Short
	Dim IntfcName As Short
	
	''' <summary>
	''' Set to vbCrLf at load and used to start each new line appended to txtResults and txtError.
	''' </summary>
	Public NL As String
    Public Sendlock As String
    Public Msg_Format As String
    Public Header As String
	''' <summary>
	''' Set to 1 at the end of each link attempt and cleared by every Timer2 tick, so the first tick
	''' after a link skips the lock/unlock exchange and later ticks perform it.
	''' </summary>
	Public MsgSentFlg As Short
	Public PrimaryAddress As Short
    Public SecondaryAddress As Short
	
	Dim Devlist(64) As Short
	Public Rev As String
	Public FoundFlg As Short
    ''' <summary>
    ''' Number of rows in lstFiles and the index where the next name is inserted, so names are
    ''' appended in order; every place that clears lstFiles resets it to 0.
    ''' </summary>
    Dim HFileCtr As Short
    ''' <summary>
    ''' Running byte total of the listed files, shown in txtLoadSize as kilobytes with two decimals;
    ''' for example 3072 bytes shows as 3.00.
    ''' </summary>
    Public LoadSize As Integer
    ''' <summary>
    ''' Size in bytes of the file most recently measured with FileLen; each add path adds it to
    ''' LoadSize once the name is accepted.
    ''' </summary>
    Public FileSize As Integer
    ''' <summary>
    ''' Set by cmdLink_Click when the unit is identified as a 9k model; picks flash_9k_websvc and
    ''' the 261120-byte limit.
    ''' </summary>
    Public Flash9kFlg As Boolean
    ''' <summary>
    ''' Set by cmdLink_Click when the unit is identified as an 8k model; picks flash_websvc and the
    ''' 64500-byte limit in Add All or 64512 elsewhere.
    ''' </summary>
    Public Flash8kFlg As Boolean

    ''' <summary>
    ''' Replaces lstFiles with every entry in fileBox, checking each name's length, spaces and
    ''' extension, and adding its size to a fresh LoadSize.
    ''' </summary>
    Private Sub cmdAddAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddAll.Click

        Dim Answer As Short
        Dim File As String
        Dim Err1 As Short
        Dim Linec As Short
        Dim Endfile As Integer

        txtError.Visible = False

        lstFiles.Items.Clear()
        HFileCtr = 0
        LoadSize = 0


        ' The Add All limit depends on the flag: 64500 bytes for 8k units, otherwise 40 * 61125 =
        ' 2445000 bytes.
        If Flash8kFlg = True Then
            Endfile = 64500
        Else
            Endfile = (40 * 61125)
        End If

        ' With fewer than three entries in fileBox nothing is listed; for example, a folder with
        ' two files gives the count message and leaves lstFiles empty.
        If fileBox.Items.Count < 3 Then
            Err1 = MsgBox("File count to low. Unable to load " & fileBox.Items.Count & "files.", MsgBoxStyle.OkOnly, "File count error")
            Exit Sub
        End If

        For Linec = 0 To fileBox.Items.Count - 1
            ' Selecting each row in turn makes fileBox.FileName return that entry, as a bare name
            ' resolved against the current directory that Dir1_Change keeps equal to fileBox.Path.
            fileBox.SelectedIndex = Linec
            File = fileBox.FileName
            If File = "" Then
                Err1 = MsgBox("File name missing. Unable to load the file.  Exiting the load procedure", MsgBoxStyle.OkOnly, "File name error")
                Exit For
            End If

            If File = "" Then
Next_Line:
                'This bypasses the blank lines
            Else
                ' A name of 31 characters or more ends the scan; only names up to 30 characters
                ' pass, and rows already added stay in lstFiles.
                If Len(File) >= 31 Then
                    Err1 = MsgBox("File name > 31 characters. Unable to load the file.  Exiting the load procedure", MsgBoxStyle.OkOnly, "File name error")
                    Exit For
                End If

                ' The size is read before the space test, but it only reaches LoadSize once the
                ' name has been accepted.
                FileSize = FileLen(File)

                'Test for imbedded spaces in the file name
                If InStr(File, " ") Then
                    Err1 = MsgBox("File name cannot contain spaces. Unable to load the file.  Exiting the load procedure", MsgBoxStyle.OkOnly, "File name error")
                    Exit For
                End If

                ' InStr matches the extension anywhere in the name and is case-sensitive, so
                ' "page.HTML" does not match here and falls through to the Load anyway prompt.
                If InStr(File, ".html") Then
                    'Set the list indicator and Add +1 to the counter
                    lstFiles.Items.Insert(HFileCtr, File)
                    HFileCtr = HFileCtr + 1
                    File = ""
                Else
                    If InStr(File, ".gif") Then
                        lstFiles.Items.Insert(HFileCtr, File)
                        HFileCtr = HFileCtr + 1
                        File = ""
                    Else
                        If InStr(File, ".jpg") Then
                            lstFiles.Items.Insert(HFileCtr, File)
                            HFileCtr = HFileCtr + 1
                            File = ""
                        Else
                            If InStr(File, ".png") Then
                                lstFiles.Items.Insert(HFileCtr, File)
                                HFileCtr = HFileCtr + 1
                                File = ""
                            Else
                                If InStr(File, ".hgl") Then
                                    lstFiles.Items.Insert(HFileCtr, File)
                                    HFileCtr = HFileCtr + 1
                                    File = ""
                                Else
                                    If InStr(File, ".xsd") Then
                                        lstFiles.Items.Insert(HFileCtr, File)
                                        HFileCtr = HFileCtr + 1
                                        File = ""
                                    Else
                                        If InStr(File, ".css") Then
                                            lstFiles.Items.Insert(HFileCtr, File)
                                            HFileCtr = HFileCtr + 1
                                            File = ""
                                        Else
                                            ' Any name that matches none of the seven extensions
                                            ' is listed only if the user answers Yes.
                                            Answer = MsgBox("Possible bad file type. Expecting .html, .css, .xsd, .gif, .hgl, .jpg or .png type files. Load anyway?", MsgBoxStyle.YesNo, "Questionable File Type")
                                            ' Answering No abandons the rest of the scan and keeps
                                            ' the files already listed.
                                            If Answer = MsgBoxResult.No Then
                                                Exit Sub
                                            Else
                                                lstFiles.Items.Insert(HFileCtr, File)
                                                HFileCtr = HFileCtr + 1
                                                File = ""
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                'Enable some buttons
                cmdClear.Enabled = True
                cmdLdList.Enabled = True
                ' Load Flash is re-enabled for each accepted file; because LoadSize only grows, a
                ' total already over the limit disables it again a few lines later.
                cmdLdFlash.Enabled = True

                File = ""

                ' Each accepted file adds its size before the limit test, so the file that crosses
                ' the limit is itself listed and counted.
                LoadSize = LoadSize + FileSize
                txtLoadSize.Text = (LoadSize / 1024).ToString("N2")
                txtLoadSize.Refresh()

                ' Going over the limit disables Load Flash but does not stop the loop, so later
                ' files are still listed and counted.
                If LoadSize > Endfile Then
                    Answer = MsgBox("Total file size exceeds directory limit.  Resize or delete some files. Quiting load routine", MsgBoxStyle.OkOnly, "Upload limit exceeded")
                    cmdLdFlash.Enabled = False
                    Beep()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends the one file selected in fileBox to lstFiles without clearing it, applying the same
    ''' name and extension checks as Add All, then rechecks the total against the unit's limit.
    ''' </summary>
    Private Sub cmdAddFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddFile.Click

        Dim File As String
        Dim Err1 As Short
        Dim Answer As Short

        txtError.Visible = False

        ' FileName is empty when no entry is selected, which ends the handler before any checks or
        ' limit test.
        File = fileBox.FileName 'Read user file names selected
        If File = "" Then
            txtError.Text = "No file selected - Select file and Retry"
            txtError.Visible = True
            Beep()
            Exit Sub
        End If

        If File = "" Then
            txtError.Text = "Missing a file name"
            txtError.Visible = True
            Beep()

        Else
            ' Names of 31 characters or more are refused; the GoTo skips the add but still runs
            ' the limit check at Next_Fileadd.
            If Len(File) >= 31 Then
                txtError.Text = "File name is too long. File name must not exceed 31 characters."
                txtError.Visible = True
                Beep()
                GoTo Next_Fileadd
            End If

            ' The size is read before the space test; a refused name leaves FileSize set but does
            ' not add it to LoadSize.
            FileSize = FileLen(File)

            'Test for imbedded spaces in the file name
            If InStr(File, " ") Then
                txtError.Text = "File name cannot contain spaces. Correct file name and html links."
                txtError.Visible = True
                Beep()
                GoTo Next_Fileadd
            End If

            If InStr(File, ".html") Then
                'Set the list indicator and Add +1 to the counter
                lstFiles.Items.Insert(HFileCtr, File)
                HFileCtr = HFileCtr + 1
                File = ""
            Else
                If InStr(File, ".gif") Then
                    'Set the list indicator and Add +1 to the counter
                    lstFiles.Items.Insert(HFileCtr, File)
                    HFileCtr = HFileCtr + 1
                    File = ""
                Else
                    If InStr(File, ".jpg") Then
                        'Set the list indicator and Add +1 to the counter
                        lstFiles.Items.Insert(HFileCtr, File)
                        HFileCtr = HFileCtr + 1
                        File = ""
                    Else
                        If InStr(File, ".png") Then
                            'Set the list indicator and Add +1 to the counter
                            lstFiles.Items.Insert(HFileCtr, File)
                            HFileCtr = HFileCtr + 1
                            File = ""
                        Else
                            If InStr(File, ".hgl") Then
                                'Set the list indicator and Add +1 to the counter
                                lstFiles.Items.Insert(HFileCtr, File)
                                HFileCtr = HFileCtr + 1
                                File = ""
                            Else
                                If InStr(File, ".xsd") Then
                                    'Set the list indicator and Add +1 to the counter
                                    lstFiles.Items.Insert(HFileCtr, File)
                                    HFileCtr = HFileCtr + 1
                                    File = ""
                                Else
                                    If InStr(File, ".css") Then
                                        'Set the list indicator and Add +1 to the counter
                                        lstFiles.Items.Insert(HFileCtr, File)
                                        HFileCtr = HFileCtr + 1
                                        File = ""
                                    Else
                                        ' An unrecognised extension is added only on Yes; No
                                        ' leaves the list and LoadSize unchanged and skips the
                                        ' limit check.
                                        Answer = MsgBox("File type not .html, .css, .xsd, .gif, .hgl, .jpg or .png type files.  Load anyway?", MsgBoxStyle.YesNo, "Unexpected file type")
                                        If Answer = MsgBoxResult.No Then
                                            Exit Sub
                                        Else
                                            lstFiles.Items.Insert(HFileCtr, File)
                                            HFileCtr = HFileCtr + 1
                                            File = ""
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'Enable some buttons
            cmdClear.Enabled = True
            cmdLdList.Enabled = True
            cmdLdFlash.Enabled = True
            File = ""

            ' The displayed total is refreshed at once so it stays current while the limit message
            ' box is open.
            LoadSize = LoadSize + FileSize
            txtLoadSize.Text = (LoadSize / 1024).ToString("N2")
            txtLoadSize.Refresh()
        End If

Next_Fileadd:
        ' 64512 = 63 × 1024 bytes, and 261120 = 255 × 1024 bytes for 9k units. This check runs on
        ' every path that reaches Next_Fileadd, including refused names, but not after Exit Sub.
        If LoadSize > 64512 And Not Flash9kFlg Then
            Err1 = MsgBox("Total file size exceeds 63K.  Resize or delete some files")
            cmdLdFlash.Enabled = False
            Beep()
        ElseIf LoadSize > 261120 Then
            Err1 = MsgBox("Total file size exceeds 255K.  Resize or delete some files")
            cmdLdFlash.Enabled = False
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Empties the list and resets HFileCtr and LoadSize together so the row count, insertion index
    ''' and total stay in step; button states are left as they are.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click


        'Clear the lstFiles
        lstFiles.Items.Clear()

        'Reset the counters
        HFileCtr = 0
        LoadSize = 0

        ' With LoadSize just set to 0 this shows 0.00.
        txtLoadSize.Text = (LoadSize / 1024).ToString("N2")
    End Sub

    ''' <summary>
    ''' Closes any open links, asks findVXIserver for the server count and first name, then fetches
    ''' each further name by index and fills combSrvrs.
    ''' </summary>
    Private Sub cmdFindSrvrs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFindSrvrs.Click

        Dim Srvrs As Short
        Dim InsertItemNum As Object

        txtError.Visible = False

        cmdLink.Enabled = False

        'Clear the combo box
        combSrvrs.Items.Clear()

        'Make sure the udlink had not previously been created
        If udlink <> -1 Then
            ' Old link ids are closed and reset to -1 before the search, so a later Link or Exit
            ' does not reuse an id that is no longer valid.
            destroy_link(udlink) : udlink = -1
        End If
        If budlink <> -1 Then
            destroy_link(budlink) : budlink = -1
        End If
        disconnectEth488()

        txtResults.Text = "FindServers: Wait while looking for VXI-11 Interfaces"
        txtResults.Refresh()

        ' Each findVXIserver call writes into server, so it is reset to an 80-space buffer first.
        server = SPACE80S

        'Find the VXI-11 servers
        Srvrs = findVXIserver(0, server)

        If Srvrs = -1 Then
            txtError.Text = "Find Server Error" & Str(ErrorCode) & " - Retry"
            txtError.Visible = True
            Beep()

        ElseIf Srvrs = 0 Then
            txtError.Text = "No Servers found"
            txtError.Visible = True
            Beep()

        Else
            ' The name already held in server is inserted before the next one is fetched; with two
            ' servers, pass 1 inserts the first name at row 0 and fetches index 1, and pass 2
            ' inserts that name at row 1 and ends the loop.
            For InsertItemNum = 1 To Srvrs
                combSrvrs.Items.Insert((InsertItemNum - 1), server)
                If InsertItemNum = Srvrs Then
                    If Srvrs = 1 Then
                        txtResults.Text = "FindServers: " & Str(Srvrs) & " server found"
                        ' With a single server it is also put in the combo text, so Create Link
                        ' can be pressed without opening the list.
                        combSrvrs.Text = Support.GetItemString(combSrvrs, 0)
                    Else
                        txtResults.Text = "FindServers: " & Str(Srvrs) & " servers found"
                    End If
                    txtResults.Text = txtResults.Text & NL & "Click pulldown arrow above to select a server and press Create Link"
                    Exit For
                End If

                FoundFlg = 1
                ErrorCode = findVXIserver(InsertItemNum, server)
                If ErrorCode = -1 Then
                    txtError.Text = "Find Server Fetch Error" & Str(ErrorCode) & " - Call Sam"
                    txtError.Visible = True
                    Beep()
                End If
            Next InsertItemNum
        End If

        ' Link is enabled whether or not any servers were found, so a name typed into combSrvrs
        ' can still be tried.
        cmdLink.Enabled = True

    End Sub

    ''' <summary>
    ''' Joins the listed names into one string and hands it to the flash routine that matches the
    ''' unit's flag, then offers a reboot once the save reports success.
    ''' </summary>
    Private Sub cmdLdFlash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLdFlash.Click

        Dim i As Short
        ' Local Rdg and Cmd hide the public fields of the same names, so the public Rdg is not
        ' changed by this handler.
        Dim Rdg As String
        Dim Cmd As String

        txtError.Visible = False

        txtResults.Text = "Please wait - Reading listed files"
        txtResults.Refresh()

        'Create a dummy delay
        ' Tdelay blocks the UI thread, so the status text is refreshed before the wait to
        ' stay visible during it.
        Call Tdelay(1)

        Cmd = ""
        Rdg = ""

        ' The names are joined with colons and the loop stops after the last row; with two rows
        ' "a.html" and "b.gif", pass 0 gives "a.html:" and pass 1 gives "a.html:b.gif" and exits.
        For i = 0 To HFileCtr
            Rdg = Rdg & Support.GetItemString(lstFiles, i)
            If i = HFileCtr - 1 Then
                Exit For
            End If

            Rdg = Rdg & ":"

        Next

        ' The NUL character ends the name string passed to the flash routine.
        Rdg = Rdg & Chr(0)

        txtResults.Text = "Files listed and checked"
        txtResults.Refresh()

        'Force a delay loop
        Call Tdelay(1)

        'Stream the file names to the load service
        If Flash8kFlg = True Then
            ' The flash routine follows whichever flag was set while linking.
            ErrorCode = flash_websvc(Rdg)
        ElseIf Flash9kFlg = True Then
            ErrorCode = flash_9k_websvc(Rdg)
        End If
        ' On a nonzero status the reboot button is left as it was and the list stays in place, so
        ' the load can be retried.
        If ErrorCode <> 0 Then
            txtResults.Text = ""
            txtError.Text = "Webservice flash save error" & Str(ErrorCode) & " - Retry"
            txtError.Visible = True
            Beep()
            Exit Sub
        End If

        txtResults.Text = "Listed files sucessfully saved in flash"
        txtResults.Text = txtResults.Text & NL & "Reboot now to use the new files"

        ' Reboot is offered only after a successful flash save.
        cmdReboot.Enabled = True
        Exit Sub

    End Sub

    ''' <summary>
    ''' Rebuilds lstFiles from the names read out of userlist.txt in the current directory, checking
    ''' each one like the other add paths, and tests the total against the limit for the linked
    ''' unit's flag.
    ''' </summary>
    Private Sub cmdLdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLdList.Click

        Dim Cmd As String
        Dim File As String
        Dim Err1 As Short
        Dim Answer As Short

        ' Any runtime error, such as a missing userlist.txt or a listed name FileLen cannot find,
        ' jumps to Bad_list, which closes channel 1 and names the last name read.
        On Error GoTo Bad_list

        'Read file names from userlist.txt and load the list box with the data
        lstFiles.Items.Clear()
        HFileCtr = 0

        txtError.Visible = False
        LoadSize = 0

        'Read through the file names listed in userlist.txt and check for file size and invalid file names
        FileOpen(1, "userlist.txt", OpenMode.Input)

        'Read the file names in userlist.txt and add to the list box
        Do Until EOF(1)
            ' Input reads comma-delimited fields, so a line such as "a.html,b.gif" yields two
            ' names, one per pass of the loop.
            Input(1, Cmd) 'Read user file names listed in userlist.txt
            File = Cmd
            If File = "" Then
Next_Fileadd:
                'This bypasses the blank lines
            Else
                ' Over-long names are reported in txtError and skipped, while the loop goes on
                ' with the rest of the file.
                If Len(File) >= 31 Then
                    txtError.Text = "File name is too long. File name must not exceed 31 characters."
                    txtError.Visible = True
                    Beep()
                Else

                    FileSize = FileLen(File)

                    If InStr(File, ".html") Then
                        'Set the list indicator and Add +1 to the counter
                        lstFiles.Items.Insert(HFileCtr, File)
                        HFileCtr = HFileCtr + 1
                        File = ""
                    Else
                        If InStr(File, ".gif") Then
                            lstFiles.Items.Insert(HFileCtr, File)
                            HFileCtr = HFileCtr + 1
                            File = ""
                        Else
                            If InStr(File, ".jpg") Then
                                lstFiles.Items.Insert(HFileCtr, File)
                                HFileCtr = HFileCtr + 1
                                File = ""
                            Else
                                If InStr(File, ".png") Then
                                    lstFiles.Items.Insert(HFileCtr, File)
                                    HFileCtr = HFileCtr + 1
                                    File = ""
                                Else
                                    If InStr(File, ".hgl") Then
                                        lstFiles.Items.Insert(HFileCtr, File)
                                        HFileCtr = HFileCtr + 1
                                        File = ""
                                    Else
                                        If InStr(File, ".xsd") Then
                                            lstFiles.Items.Insert(HFileCtr, File)
                                            HFileCtr = HFileCtr + 1
                                            File = ""
                                        Else
                                            If InStr(File, ".css") Then
                                                lstFiles.Items.Insert(HFileCtr, File)
                                                HFileCtr = HFileCtr + 1
                                                File = ""
                                            Else
                                                Answer = MsgBox("File type not .html, .css, .xsd, .gif, .hgl, .jpg or .png type files.  Load anyway?", MsgBoxStyle.YesNo, "Unexpected file type")
                                                If Answer = MsgBoxResult.No Then
                                                    ' Channel 1 is closed before leaving, because Exit
                                                    ' Sub skips the FileClose after the loop.
                                                    FileClose(1)
                                                    Exit Sub
                                                Else
                                                    lstFiles.Items.Insert(HFileCtr, File)
                                                    HFileCtr = HFileCtr + 1
                                                    File = ""
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    'Enable some buttons
                    cmdClear.Enabled = True
                    cmdLdList.Enabled = True
                    cmdLdFlash.Enabled = True
                    File = ""

                    LoadSize = LoadSize + FileSize
                    txtLoadSize.Text = (LoadSize / 1024).ToString("N2")
                    txtLoadSize.Refresh()
                End If
            End If
        Loop

        FileClose(1)

        ' The limit test runs once after the whole list is read: 64512 bytes for 8k units, 261120
        ' for 9k units, and no test when neither flag is set.
        If Flash8kFlg = True Then
            If LoadSize > 64512 Then
                Err1 = MsgBox("Total file size exceeds 63K.  Resize or delete some files")
                cmdLdFlash.Enabled = False
                Beep()
            End If
        ElseIf Flash9kFlg = True Then
            If LoadSize > 261120 Then
                Err1 = MsgBox("Total file size exceeds 255K.  Resize or delete some files")
                cmdLdFlash.Enabled = False
                Beep()
            End If
        End If
        ' Exit Sub keeps the normal path from falling into the Bad_list error handler.
        Exit Sub

Bad_list:

        FileClose(1)
        ' When userlist.txt itself cannot be opened no name has been read yet, so the message
        ' begins with " does not exist".
        Err1 = MsgBox(File & " does not exist" & vbCrLf & " Check your userlist.txt")

    End Sub

    ''' <summary>
    ''' Opens a link to the selected server, works out the unit's model through either the interface
    ''' or the instrument path, sets the flash flags and enables the file buttons, and finally
    ''' recomputes LoadSize for the rows still in lstFiles.
    ''' </summary>
    Private Sub cmdLink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLink.Click

        Dim Wbuf, Rbuf As String
        Dim numbytes As Integer
        Dim Bytecmd As Integer
        Dim endstr As Short
        Dim ReadDelay As Short
        Dim IntfcName As String
        Dim Inst As String

        Dim ServerName As String
        Dim bstats As Integer
        Dim i As Short
        Dim Intfc As Short
        Dim FirstComma As Short
        Dim SecondComma As Short
        Dim chhere As Short
        Dim modelN As String

        Dim File As String

        txtError.Visible = False
        txtError.Refresh()
        txtResults.Text = "Please wait - Attempting to link to server"
        txtResults.Refresh()

        ' Existing links are closed first so each attempt starts with both ids at -1.
        If udlink <> -1 Then
            destroy_link(udlink) : udlink = -1
        End If
        If budlink <> -1 Then
            destroy_link(budlink) : budlink = -1
        End If
        disconnectEth488()

        'If server was left blank on the setup screen then take the first server in the combo box
        If combSrvrs.Text = "" Then combSrvrs.Text = Support.GetItemString(combSrvrs, 0)
        ServerName = combSrvrs.Text

        'Make sure a server was selected fromt the pulldown list
        If ServerName = "" Then
            txtError.Text = "No server selected - Select server and Retry"
            txtError.Visible = True
            Beep()
        Else

            ErrorCode = initEth488(ServerName)
            ' A 19-space buffer for interface_name, whose reply is cut at its first NUL further
            ' down.
            IntfcName = "                   "

            ErrorCode = interface_name(0, IntfcName)
            If ErrorCode = 0 Then
                ' A "gpib0" interface is linked with the interface code and identified through
                ' idnReply; status 4 is handled as an unknown instrument rather than a failure.
                If InStr(IntfcName, "gpib0") Then
                    Intfc = 1
                    ErrorCode = create_link(ServerName, 32, 0, 0, Linknum)
                    If ErrorCode Then
                        txtError.Text = "Create interface link error to gpib0" & Str(ErrorCode) & " - Retry"
                        txtError.Visible = True
                        Beep()
                    Else

                        budlink = Linknum
                        txtResults.Text = "Link created to gpib0 server " & ServerName
                        'Parse the returned server name and set it to the first word
                        endstr = InStr(IntfcName, Chr(0))
                        If endstr = 0 Then endstr = Len(IntfcName) + 1
                        server = Strings.Left(IntfcName, endstr - 1)

                        Rbuf = SPACE80S
                        ErrorCode = idnReply(Rbuf)
                        If ErrorCode <> 0 And Not (ErrorCode = 4) Then
                            txtResults.Text = txtResults.Text & NL & "idnReply failed.  Restart program"
                            Beep()
                        ElseIf ErrorCode = 4 Then
                            'Here if an unknown instrument was detected
                            txtResults.Text = txtResults.Text & NL & "Found an unknown gpib Server"
                            Beep()
                        Else
                            ' The model is the text between the first and second commas: for
                            ' "MAKER, 8065, 12, 1.0" the commas are at 6 and 12, Mid(Rbuf, 7, 5)
                            ' gives " 8065", and LTrim leaves "8065".
                            FirstComma = InStr(1, Rbuf, ",")
                            SecondComma = InStr(FirstComma + 1, Rbuf, ",")
                            Model = Mid(Rbuf, FirstComma + 1, SecondComma - FirstComma - 1)
                            Model = LTrim(Model)
                            If Val(Model) = 8065 Then
                                txtResults.Text = txtResults.Text & NL & "Found a Contoso 8065 Server"
                                txtResults.Text = txtResults.Text & NL & RTrim(Rbuf)
                                txtError.Visible = False
                                cmdClear.Enabled = True
                                cmdAddFile.Enabled = True
                                cmdAddAll.Enabled = True
                                cmdLdList.Enabled = True
                                Flash8kFlg = True
                                Flash9kFlg = False

                            ElseIf Val(Model) = 9065 Then
                                txtResults.Text = txtResults.Text & NL & "Found a Contoso 9065 Server"
                                txtResults.Text = txtResults.Text & NL & RTrim(Rbuf)
                                txtError.Visible = False
                                cmdClear.Enabled = True
                                cmdAddFile.Enabled = True
                                cmdAddAll.Enabled = True
                                cmdLdList.Enabled = True
                                Flash8kFlg = False
                                Flash9kFlg = True
                            Else

                                ' This fallback runs when the model field is neither 8065 nor
                                ' 9065. Only the first character of the model field is tested: "9"
                                ' selects the 9k flash routine and anything else the 8k routine.
                                Model = Mid(Model, 1, 1)
                                If Val(Model) = 9 Then
                                    'Could be a 9055
                                    txtResults.Text = txtResults.Text & NL & "Found an unknown 9k Contoso Server, Model " & Model
                                    Flash8kFlg = False
                                    Flash9kFlg = True
                                Else
                                    'Could be a newer server or an 8055
                                    txtResults.Text = txtResults.Text & NL & "Found an unknown 8k Contoso Server, Model " & Model
                                    Flash8kFlg = True
                                    Flash9kFlg = False
                                End If
                            End If
                        End If
                    End If

                ElseIf InStr(IntfcName, "inst") Then
                    ErrorCode = create_link(ServerName, 33, 0, 0, Linknum)
                    If ErrorCode = 0 Then
                        budlink = Linknum
                        'A GPIB Controller based inst0 interface was detected
                        txtResults.Text = "Found a GPIB Server"

                        'Check to see if a 8055 or the 9055 is active
                        ErrorCode = activate8055(0, bstats)
                        If ErrorCode = 0 Then
                            Select Case bstats
                                Case 0
                                    txtResults.Text = txtResults.Text & NL & "CAUTION - The 8055/9055 is not active and cannot be configured"
                                Case 1
                                    'Search for the 8055 IDN to identify the model 8055
                                    '(Should be a 9055)
                                    Rbuf = SPACE80S
                                    ErrorCode = idnReply(Rbuf)
                                    If ErrorCode = 0 Then
                                        'Check for an an active instrument
                                        txtError.Visible = False
                                        'Check for any legacy 8055 (Should not exist)
                                        If InStr(Rbuf, "8055") Then
                                            txtResults.Text = txtResults.Text & NL & "Found a Model 8055"
                                            Model = "8055"
                                            Flash8kFlg = True
                                            Flash9kFlg = False

                                            'Parse the returned server name and set it to the first word
                                            endstr = InStr(IntfcName, Chr(0))
                                            If endstr = 0 Then endstr = Len(IntfcName) + 1
                                            server = Strings.Left(IntfcName, endstr - 1)

                                            txtResults.Text = txtResults.Text & NL & RTrim(Rbuf)
                                            txtError.Visible = False
                                            cmdClear.Enabled = True
                                            cmdAddFile.Enabled = True
                                            cmdAddAll.Enabled = True
                                            cmdLdList.Enabled = True

                                        ElseIf InStr(Rbuf, "9055") Then
                                            txtResults.Text = txtResults.Text & NL & "Found a Model 9055"
                                            'Check for any legacy 9055 model numbers and set the system flags
                                            Model = "9055"
                                            Flash8kFlg = False
                                            Flash9kFlg = True

                                            'Parse the returned server name and set it to the first word
                                            endstr = InStr(IntfcName, Chr(0))
                                            If endstr = 0 Then endstr = Len(IntfcName) + 1
                                            server = Strings.Left(IntfcName, endstr - 1)

                                            txtResults.Text = txtResults.Text & NL & RTrim(Rbuf)
                                            txtError.Visible = False
                                            cmdClear.Enabled = True
                                            cmdAddFile.Enabled = True
                                            cmdAddAll.Enabled = True
                                            cmdLdList.Enabled = True
                                        Else
                                            txtResults.Text = txtResults.Text & NL & "CAUTION - This is not a Contoso " & Model & " and cannot be configured"
                                        End If
                                    Else
                                        ' Model is a form field, so messages on this path show
                                        ' whatever an earlier identification left in it, or
                                        ' nothing if none has run.
                                        txtResults.Text = txtResults.Text & NL & Model & " failed to respond to 'idnreply' query, Er%=" & Str(ErrorCode)
                                    End If
                                Case 2
                                    txtResults.Text = txtResults.Text & NL & Model & " detected another GPIB Controller. Fix GPIB bus and power cycle the " & Model
                                Case Else
                                    txtResults.Text = txtResults.Text & NL & "CAUTION - Unexpected bool& value.  bool& = " & Str(bstats)
                            End Select
                        Else
                            txtError.Text = Model & " did not respond to activate status query"
                            txtError.Visible = True
                            Beep()
                        End If


                    Else
                        'Create an instrument link.  This could be 9055 using USBTMC and sub-address 0
                        ErrorCode = create_link(ServerName, 0, 0, 0, Linknum)
                        If ErrorCode Then
                            txtError.Text = "Create interface link error to inst0" & Str(ErrorCode) & " - Retry"
                            txtError.Visible = True
                            Beep()
                        Else
                            udlink = Linknum

                            'Parse the returned server name and set it to the first word
                            endstr = InStr(IntfcName, Chr(0))
                            If endstr = 0 Then endstr = Len(IntfcName) + 1
                            server = Strings.Left(IntfcName, endstr - 1)

                            txtResults.Text = "Found an inst Server"

                            'Search for instruments at pad 0..30 implying sad=0
                            For i = 0 To 30
                                PrimaryAddress = i
                                SecondaryAddress = 0
                                ErrorCode = create_link(ServerName, PrimaryAddress, SecondaryAddress, 0, LinknumI)
                                If ErrorCode Then Exit For
                                destroy_link(LinknumI)
                            Next
                            txtResults.Text = txtResults.Text & NL & Str(i) & " instruments found"

                            'Now test if this is an 8065, 8055 or 9055
                            'Query for the instrument ID
                            Wbuf = "*IDN?" & Chr(10)
                            Bytecmd = 8 'SEND_CMD_EOI
                            ErrorCode = device_write(udlink, Bytecmd, Wbuf)
                            If ErrorCode Then
                                txtError.Text = "Device write Error" & Str(ErrorCode)
                                txtError.Visible = True
                                Beep()
                            Else

                                ReadDelay = 10 ' delay in milliseconds
                                Bytecmd = 128
                                Rbuf = SPACE80S
                                ' The read is capped at the 80 characters of the buffer.
                                numbytes = Len(Rbuf) 'NUMBYTES
                                ' Str(10) gives " 10" with a leading space, which is the form
                                ' passed as the delay argument.
                                ErrorCode = device_read(udlink, Bytecmd, Rbuf, numbytes, Str(ReadDelay))
                                If ErrorCode Then
                                    txtError.Text = "Device Read Error" & Str(ErrorCode)
                                    txtError.Visible = True
                                    Beep()
                                Else
                                    txtResults.Text = txtResults.Text & NL & RTrim(Rbuf)
                                    txtError.Visible = False

                                    ' Each pass cuts the reply at its next comma, storing field 1
                                    ' in Inst and field 2 in modelN; Mid from chhere + 2 skips the
                                    ' comma and one following character, so "MAKER, 9055, SN1"
                                    ' yields Inst "MAKER" and modelN "9055".
                                    For i = 1 To 4
                                        endstr = Len(Rbuf)
                                        chhere = InStr(Rbuf, ",")
                                        If chhere Then
                                            If i = 1 Then Inst = Strings.Left(Rbuf, chhere - 1)
                                            If i = 2 Then modelN = Strings.Left(Rbuf, chhere - 1)
                                            Rbuf = Mid(Rbuf, chhere + 2, endstr - chhere + 1)
                                        End If
                                    Next
                                    Model = modelN
                                    ' Only the first character of the model decides the flags; a
                                    ' reply with fewer than two commas leaves modelN empty and
                                    ' reaches the error branch.
                                    If Strings.Left(modelN, 1) = "8" Then
                                        'Set flags for any 8065 or 8055 controller connected as inst
                                        Flash8kFlg = True
                                        Flash9kFlg = False
                                        cmdClear.Enabled = True
                                        cmdAddFile.Enabled = True
                                        cmdAddAll.Enabled = True
                                        cmdLdList.Enabled = True

                                    ElseIf Strings.Left(modelN, 1) = "9" Then
                                        'Set flags for any 9055 controller connected as inst
                                        Flash9kFlg = True
                                        Flash8kFlg = False
                                        cmdClear.Enabled = True
                                        cmdAddFile.Enabled = True
                                        cmdAddAll.Enabled = True
                                        cmdLdList.Enabled = True

                                    Else
                                        txtError.Text = "Unable to resolve Model number"
                                        txtError.Visible = True
                                        Beep()
                                    End If
                                End If
                            End If
                        End If
                    End If

                Else
                    txtError.Text = "Interface name " & IntfcName & " not recognized"
                    txtError.Visible = True
                    Beep()
                End If
            Else
                txtError.Text = "Interface name query error" & Str(ErrorCode) & " - Retry"
                txtError.Visible = True
                Beep()
            End If 'End of interfacename test
        End If

        ' LoadSize is recomputed after every link attempt because lstFiles keeps its rows across
        ' relinking. FileLen resolves each bare name against the current directory, so a listed
        ' file that is not there adds nothing to the total.
        LoadSize = 0
        ' Each row is measured again, so LoadSize reflects the current files whatever the outcome
        ' of the link attempt.
        If lstFiles.Items.Count >= 1 Then
            For i = 0 To lstFiles.Items.Count - 1
                File = Support.GetItemString(lstFiles, i)
                If Dir(File) <> "" Then FileSize = FileLen(File) Else FileSize = 0
                LoadSize = LoadSize + FileSize
            Next
        End If

        txtLoadSize.Text = (LoadSize / 1024).ToString("N2")

        ' Marks the link attempt as traffic so the next Timer2 tick skips its lock/unlock
        ' exchange.
        MsgSentFlg = 1
    End Sub

    ''' <summary>
    ''' After asking the unit to reboot, disables every action except Exit, resets the status fields
    ''' and forgets both link ids.
    ''' </summary>
    Private Sub cmdReboot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReboot.Click

        'Reboots the unit

        ErrorCode = reboot()

        'Update the GUI Status
        cmdReboot.Enabled = False
        cmdAddFile.Enabled = False
        cmdAddAll.Enabled = False
        cmdLdFlash.Enabled = False
        cmdClear.Enabled = False
        cmdLdList.Enabled = False
        ' Link stays disabled until Find Servers runs or combSrvrs is changed, either of which
        ' re-enables it.
        cmdLink.Enabled = False
        cmdExit.Enabled = True

        txtResults.Text = ""
        txtRev.Text = Rev
        txtError.Text = ""

        txtResults.Text = "Find Server and re-link when reboot is complete or Exit the load program"

        OutFlag = 0

        txtError.Enabled = False
        Changeflg = 0
        Exitcount = 0

        ' The ids are set to -1 without destroy_link, so later handlers will not try to close
        ' links that ended with the reboot.
        udlink = -1
        budlink = -1

    End Sub

    ''' <summary>
    ''' Any edit, selection or drop-down in combSrvrs re-enables Link, so a new server choice can be
    ''' linked.
    ''' </summary>
    Private Sub combSrvrs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combSrvrs.TextChanged
        cmdLink.Enabled = True
    End Sub

    Private Sub combSrvrs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combSrvrs.SelectedIndexChanged
        cmdLink.Enabled = True
    End Sub

    Private Sub combSrvrs_Dblclick()
        cmdLink.Enabled = True
    End Sub

    Private Sub combSrvrs_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combSrvrs.DropDown
        cmdLink.Enabled = True
    End Sub

    ''' <summary>
    ''' This sleeps in 10 ms steps until delaytime seconds have passed, or until Timer goes back to 0
    ''' at midnight. No messages are processed meanwhile, so the form neither repaints nor reacts to
    ''' input.
    ''' </summary>
    Private Sub Tdelay(ByRef delaytime As Object)
        Dim StartTime As Integer
        ' StartTime is an Integer, so Timer's fractional seconds are rounded on assignment; with
        ' Timer at 100.7, StartTime becomes 101 and a 1-second call waits until 102, about 1.3 s.
        StartTime = DateAndTime.Timer
        Do Until DateAndTime.Timer >= StartTime + delaytime Or DateAndTime.Timer + 1 < StartTime
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' The first press after Changeflg is set to 1 only shows a warning and arms Exitcount; the
    ''' second press closes any open links and the form.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click

        'Check for a change in a drop down list box that has not been executed
        If Changeflg = 1 And Exitcount = 0 Then
            Exitcount = 1
            txtError.Text = "Item changed" & NL & "Press Exit again to exit"
            txtError.Visible = True
            Exit Sub
        End If

        'Release the GPIB/Linet Link and exit the program
        Exitcount = 0
        ' Open links are destroyed before the form closes; ids of -1 are skipped.
        If udlink <> -1 Then destroy_link(udlink)
        If budlink <> -1 Then destroy_link(budlink)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the help file by a bare name, so it is looked up relative to the current directory,
    ''' which Dir1_Change can move.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        Dim HWND As Integer
        Dim Opt, tRet As Integer
        Dim helpfile As String

        helpfile = "VXI-11HTML_help.chm"
        'Opens the Html help file
        HWND = Me.Handle.ToInt32
        tRet = HtmlHelp(HWND, helpfile, Opt, 0)

    End Sub

    Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change
        'Update the file box when the directory changes
        ChDir(Dir1.Path)
        fileBox.Path = Dir1.Path
    End Sub

    Private Sub fileBox_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fileBox.DoubleClick
        'Refresh the file and directory list boxes
        Dir1.Refresh()
        fileBox.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the start state: only Exit and the server search are usable, both link ids are -1, the
    ''' buffers are built and the file list is empty.
    ''' </summary>
    Private Sub MainForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Rev = "Revised 12-23-2019"

        'Disable the Link Buttons
        cmdLink.Enabled = False
        cmdExit.Enabled = True
        cmdReboot.Enabled = False
        cmdAddFile.Enabled = False
        cmdAddAll.Enabled = False
        cmdLdFlash.Enabled = False
        cmdClear.Enabled = False
        cmdLdList.Enabled = False

        'Clear the field listed
        lstFiles.Items.Clear()

        'Set some strings
        SPACE80S = Space(80)
        SPACE20S = Space(20)
        NL = vbCrLf

        txtRev.Text = Rev
        txtError.Text = ""
        OutFlag = 0

        FoundFlg = 0
        txtError.Enabled = False
        Changeflg = 0
        Exitcount = 0

        'Reset a counter
        HFileCtr = 0
        udlink = -1 'Start with no GPIB Link
        budlink = -1 'Start with no GPIB Link

        LoadSize = 0
        txtLoadSize.Text = "0"

    End Sub

    ''' <summary>
    ''' On each tick, if nothing was sent since the previous tick and an instrument link exists,
    ''' locks and releases it; then queries bus status on any interface link and clears MsgSentFlg.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick
        Dim bstats As Integer

        'Send a check
        If MsgSentFlg = 0 Then
            If udlink <> -1 Then
                ' The unlock runs only when the lock returns 0.
                ErrorCode = device_lock(udlink, 1, 100)
                If ErrorCode = 0 Then
                    ErrorCode = device_unlock(udlink)
                End If
            End If
        End If

        'Query the bus status
        If budlink <> -1 Then ErrorCode = queryBusStatus(budlink, 1, bstats)

        MsgSentFlg = 0

    End Sub

    ''' <summary>
    ''' Splits a dotted string into ip(0) to ip(3): each of three passes takes the text before the
    ''' first dot, converts it with Val and drops it from Cmdo, and what remains becomes ip(3);
    ''' three dots are expected.
    ''' </summary>
    Public Function oconvIP(ByRef Cmdo As String)

        'Convert the string in Cmdo into a IP address ip(4)
        Dim Cntr As Short
        Dim StartLoc, Tempi, Testlen As Short
        Dim IP_seg As String


        StartLoc = 1
        ' Cmdo is ByRef, so the caller's string is trimmed and consumed here; on return it holds
        ' only the last segment.
        Cmdo = RTrim(Cmdo)
        Testlen = Len(Cmdo)
        Cntr = 0

        Do
            Tempi = InStr(Cmdo, ".")
            IP_seg = Mid(Cmdo, StartLoc, Tempi - 1)
            ip(Cntr) = Val(IP_seg)
            Cmdo = Mid(Cmdo, Tempi + 1, Testlen - Tempi)
            Cntr = Cntr + 1
        Loop While Cntr <= 2
        IP_seg = Cmdo
        ip(3) = Val(IP_seg)

    End Function

    ''' <summary>
    ''' Builds Item as the name, then tabs, then Rdg, with fewer tabs for longer names so the Rdg
    ''' column lines up in tab stops.
    ''' </summary>
    Sub PrepItem(ByRef Instring1 As Object, ByRef Rdg As String)

        Dim Tabspace As String
        Dim Stdpos As Short
        Dim Rawlen As Short

        ' Thresholds step down by 9 from 39: 39 or more gets 1 tab, 30 to 38 gets 2, 21 to 29 gets
        ' 3 and 20 or fewer gets 4; a 25-character name gets 3 tabs.
        Stdpos = 39
        Rawlen = Len(Instring1)

        If (Rawlen >= Stdpos) Then
            Tabspace = Chr(9)
        Else
            If (Rawlen >= Stdpos - 9) Then
                Tabspace = Chr(9) & Chr(9)
            Else
                If (Rawlen >= Stdpos - 18) Then
                    Tabspace = Chr(9) & Chr(9) & Chr(9)
                Else
                    Tabspace = Chr(9) & Chr(9) & Chr(9) & Chr(9)
                End If
            End If
        End If

        ' The result goes into the public Item field; the ByRef Rdg parameter hides the public Rdg
        ' field and is only read.
        Item = Instring1 & Tabspace & Rdg

    End Sub
End Class
