' Stand-in for the controller maker's VXI-11 interface library, a Windows DLL, and for the units
' it reaches. The network is the plain file vxi11-units.txt beside the program, or the file that
' the environment variable VXI11_UNITS names; it is read again at each findVXIserver and
' initEth488. Each line is one unit: its name, its interface name (gpib0 or inst0), the addresses
' that accept a link as a comma list, its activate state (0 inactive, 1 active, 2 another
' controller on the bus) and, as the rest of the line, its *IDN? reply. "#" starts a comment.
' An upload is written to flash/<unit name>/ beside that file. Every function returns 0 for no
' error; 3, 4, 11, 12 and 15 are the VXI-11 codes their comments name.
Module Vxi11

    Private Class Unit
        Public Name, Intfc, Reply As String
        Public Addresses As String()
        Public State As Integer
    End Class

    Private units As New List(Of Unit)
    Private current As Unit
    Private links As New Dictionary(Of Integer, Unit)
    Private pending As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' The link that holds each locked unit, by unit name.
    ''' </summary>
    Private locks As New Dictionary(Of String, Integer)
    Private lastLink As Integer

    Private Function UnitsFile() As String
        Dim named As String = Environment.GetEnvironmentVariable("VXI11_UNITS")
        If String.IsNullOrEmpty(named) Then Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vxi11-units.txt")
        Return IO.Path.GetFullPath(named)
    End Function

    Private Function ReadUnits() As Boolean
        units.Clear()
        Dim lines As String()
        Try
            lines = IO.File.ReadAllLines(UnitsFile())
        Catch ex As Exception
            Return False
        End Try
        For Each line As String In lines
            Dim fields As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(line.Split("#"c)(0), "^\s*(\S+)\s+(\S+)\s+(\S+)\s+(\d+)\s*(.*)$")
            If fields.Success Then
                units.Add(New Unit With {.Name = fields.Groups(1).Value, .Intfc = fields.Groups(2).Value, .Addresses = fields.Groups(3).Value.Split(","c),
                                         .State = CInt(fields.Groups(4).Value), .Reply = fields.Groups(5).Value.TrimEnd()})
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' With index 0, returns the number of units and puts the first unit's name in name. Otherwise
    ''' puts the name of unit index in name and returns 0. Returns -1 when the network can't be read
    ''' or past the last unit.
    ''' </summary>
    Function findVXIserver(ByVal index As Integer, ByRef name As String) As Short
        If Not ReadUnits() Then Return -1
        If index = 0 And units.Count = 0 Then Return 0
        If index >= units.Count Then Return -1
        name = units(index).Name
        If index = 0 Then Return units.Count
        Return 0
    End Function

    Function initEth488(ByVal server As String) As Short
        ReadUnits()
        current = units.Find(Function(u) u.Name = server)
        If current Is Nothing Then Return 1
        Return 0
    End Function

    Function disconnectEth488() As Short
        current = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Writes the current unit's interface name, ended by Chr(0), over the caller's preset buffer
    ''' and cuts it at the buffer's length, so a name as long as the buffer comes back with no Chr(0).
    ''' </summary>
    Function interface_name(ByVal index As Integer, ByRef name As String) As Short
        If current Is Nothing Then Return 1
        name = Strings.Left(current.Intfc & Chr(0) & name, Len(name))
        Return 0
    End Function

    ''' <summary>
    ''' Returns 3, device not accessible, when the unit doesn't accept that address.
    ''' </summary>
    Function create_link(ByVal server As String, ByVal pad As Integer, ByVal sad As Integer, ByVal lockDevice As Integer, ByRef link As Integer) As Short
        Dim target As Unit = units.Find(Function(u) u.Name = server)
        If target Is Nothing OrElse Array.IndexOf(target.Addresses, CStr(pad)) < 0 Then Return 3
        lastLink = lastLink + 1
        links.Add(lastLink, target)
        link = lastLink
        Return 0
    End Function

    ''' <summary>
    ''' Returns 4, invalid link, for a link that isn't open, as the other link functions do.
    ''' </summary>
    Function destroy_link(ByVal link As Integer) As Short
        If Not links.ContainsKey(link) Then Return 4
        device_unlock(link)
        links.Remove(link)
        pending.Remove(link)
        Return 0
    End Function

    Function device_write(ByVal link As Integer, ByVal flags As Integer, ByVal message As String) As Short
        If Not links.ContainsKey(link) Then Return 4
        pending(link) = message
        Return 0
    End Function

    ''' <summary>
    ''' Answers a pending "*IDN?" with the unit's reply. Returns 15, I/O timeout, when nothing is
    ''' pending.
    ''' </summary>
    Function device_read(ByVal link As Integer, ByVal flags As Integer, ByRef reply As String, ByRef numbytes As Integer, ByVal timeout As String) As Short
        If Not links.ContainsKey(link) Then Return 4
        Dim message As String = Nothing
        If Not pending.TryGetValue(link, message) OrElse message.TrimEnd(Chr(10)) <> "*IDN?" Then Return 15
        pending.Remove(link)
        reply = links(link).Reply
        numbytes = Len(reply)
        Return 0
    End Function

    ''' <summary>
    ''' Returns 4, unknown instrument, when the current unit has no reply.
    ''' </summary>
    Function idnReply(ByRef reply As String) As Short
        If current Is Nothing OrElse current.Reply = "" Then Return 4
        reply = current.Reply
        Return 0
    End Function

    Function activate8055(ByVal index As Integer, ByRef state As Integer) As Short
        If current Is Nothing Then Return 1
        state = current.State
        Return 0
    End Function

    ''' <summary>
    ''' Returns 11, device locked by another link, while another link holds the unit.
    ''' </summary>
    Function device_lock(ByVal link As Integer, ByVal flags As Integer, ByVal timeout As Integer) As Short
        If Not links.ContainsKey(link) Then Return 4
        Dim holder As Integer
        If locks.TryGetValue(links(link).Name, holder) AndAlso holder <> link Then Return 11
        locks(links(link).Name) = link
        Return 0
    End Function

    ''' <summary>
    ''' Returns 12, no lock held by this link, when the link holds no lock.
    ''' </summary>
    Function device_unlock(ByVal link As Integer) As Short
        If Not links.ContainsKey(link) Then Return 4
        Dim holder As Integer
        If Not locks.TryGetValue(links(link).Name, holder) OrElse holder <> link Then Return 12
        locks.Remove(links(link).Name)
        Return 0
    End Function

    ''' <summary>
    ''' Status 0: the bus is idle.
    ''' </summary>
    Function queryBusStatus(ByVal link As Integer, ByVal request As Integer, ByRef status As Integer) As Short
        If Not links.ContainsKey(link) Then Return 4
        status = 0
        Return 0
    End Function

    Function flash_websvc(ByVal list As String) As Short
        Return SaveInFlash(list)
    End Function

    Function flash_9k_websvc(ByVal list As String) As Short
        Return SaveInFlash(list)
    End Function

    ''' <summary>
    ''' Reads each name of the ":" separated, Chr(0) ended list from the current folder and writes
    ''' the set to flash/unit name/, replacing the previous upload. Nothing is stored when no unit is
    ''' current, the list names no file or a file can't be read.
    ''' </summary>
    Private Function SaveInFlash(ByVal list As String) As Short
        If current Is Nothing Then Return 1
        Dim files As New Dictionary(Of String, Byte())
        Try
            For Each name As String In list.TrimEnd(Chr(0)).Split(":"c)
                If name <> "" Then files(name) = IO.File.ReadAllBytes(name)
            Next
        Catch ex As Exception
            Return 1
        End Try
        If files.Count = 0 Then Return 1
        Dim flash As String = IO.Path.Combine(IO.Path.GetDirectoryName(UnitsFile()), "flash", current.Name)
        If IO.Directory.Exists(flash) Then IO.Directory.Delete(flash, True)
        IO.Directory.CreateDirectory(flash)
        For Each file As KeyValuePair(Of String, Byte()) In files
            IO.File.WriteAllBytes(IO.Path.Combine(flash, file.Key), file.Value)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Closes every link of the current unit and drops it as current.
    ''' </summary>
    Function reboot() As Short
        If current Is Nothing Then Return 1
        For Each link As Integer In links.Keys.ToList()
            If links(link).Name = current.Name Then destroy_link(link)
        Next
        current = Nothing
        Return 0
    End Function

End Module
